using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Draws the doors, walls and chests of the map. An animated openable shows one frame per hit
    /// it has taken, up to its last frame.
    /// </summary>
    public class OpenablesXNA : BoardElementsXNA
    {
        private string sheet;
        private Texture2D spriteOpenable;

        public OpenablesXNA(Game game, TileEngineXNA tileEngine, GameCore gameCore, string sheet)
            : base(game, tileEngine, gameCore)
        {
            this.sheet = sheet;
        }

        public override void Initialize()
        {
            spriteOpenable = LoadSheet(sheet);
            base.Initialize();
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            foreach (Openable openable in gameCore.openables)
            {
                BoardElementMetadata metadata = openable.board.graphicMetadata;
                int frame = metadata.Animated ? Math.Min(openable.hits, Math.Max(0, metadata.Frames - 1)) : 0;
                DrawElement(spriteOpenable, openable.board, frame, 0, Tint(metadata));
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
