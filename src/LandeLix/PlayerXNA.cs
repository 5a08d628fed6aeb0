using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Draws the hero on the map from the sheet of its colour, laid out as CharacterScreen reads
    /// it: two 68-pixel frame columns per class, one row per facing (the Movement value). The
    /// human player's layer also takes the taps on the map.
    /// </summary>
    public class PlayerXNA : BoardElementsXNA
    {
        /// <summary>
        /// True in the frame after a tap on the map, which Dungeon reads as the player's press.
        /// </summary>
        public bool Pressed;

        private string[] sheets;
        private bool human;
        private List<Texture2D> spritePlayer = new List<Texture2D>();

        public PlayerXNA(Game game, TileEngineXNA tileEngine, string[] sheets, GameCore gameCore, bool human)
            : base(game, tileEngine, gameCore)
        {
            this.sheets = sheets;
            this.human = human;
        }

        public override void Initialize()
        {
            // In the order blue, green, red that ColorHelper.GetSpriteIndex counts.
            foreach (string sheet in sheets)
            {
                spritePlayer.Add(LoadSheet(sheet));
            }
            base.Initialize();
        }

        public override void Update(GameTime gameTime)
        {
            Pressed = human && Arrow.LeftClick;
            if (Pressed)
            {
                Arrow.LeftClick = false;
            }
            base.Update(gameTime);
        }

        /// <summary>
        /// A press must not outlive map play, or a menu would still see it.
        /// </summary>
        protected override void OnEnabledChanged(object sender, EventArgs args)
        {
            Pressed = false;
            base.OnEnabledChanged(sender, args);
        }

        public override void Draw(GameTime gameTime)
        {
            Player player = gameCore.player;
            Vector2 position;
            Rectangle source;
            tileEngine.AdjustScreenPosition(player.board, out position, out source);

            // The frames alternate every 8 updates while the hero walks.
            int frame = player.board.moveStatus != Movement.Idle ? ticks / 8 % 2 : 0;
            Rectangle cell = new Rectangle(player.ClassID * 68 * 2 + frame * 68, (int)player.board.frameMoveStatus * 68, 66, 66);
            int colorId = ColorHelper.GetSpriteIndex((eMSXColor)player.board.graphicMetadata.Color);

            spriteBatch.Begin();
            spriteBatch.Draw(spritePlayer[colorId], ResolutionHelper.virtualRect(position, source.Width, source.Height), cell, Color.White);
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
