using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// What the board element layers share: each element is drawn where the tile engine puts it,
    /// from its cell in a sheet. Animated elements step through Frames cells to the right, one
    /// every Speed updates; directional ones take the row of their facing (the Movement value)
    /// below the cell.
    /// </summary>
    public abstract class BoardElementsXNA : DrawableGameComponent
    {
        protected GameCore gameCore;
        protected TileEngineXNA tileEngine;
        protected SpriteBatch spriteBatch;

        /// <summary>
        /// Counts updates; the animation frames are read from it.
        /// </summary>
        protected int ticks;

        protected BoardElementsXNA(Game game, TileEngineXNA tileEngine, GameCore gameCore)
            : base(game)
        {
            this.tileEngine = tileEngine;
            this.gameCore = gameCore;
        }

        protected Texture2D LoadSheet(string sheet)
        {
            return TextureHelper.GeraTextura("Content/bitmaps/" + sheet + ".png");
        }

        protected override void LoadContent()
        {
            spriteBatch = new SpriteBatch(GraphicsDevice);
            base.LoadContent();
        }

        public override void Update(GameTime gameTime)
        {
            ticks++;
            base.Update(gameTime);
        }

        protected int Frame(BoardElementMetadata metadata)
        {
            if (!metadata.Animated || metadata.Frames < 2)
            {
                return 0;
            }
            return ticks / Math.Max(1, metadata.Speed) % metadata.Frames;
        }

        protected static int Row(BoardElement board)
        {
            BoardElementMobile mobile = board as BoardElementMobile;
            return mobile != null && board.graphicMetadata.Directional ? (int)mobile.frameMoveStatus : 0;
        }

        /// <summary>
        /// A colour of 0 (transparent) means the sheet's own colours.
        /// </summary>
        protected static Color Tint(BoardElementMetadata metadata)
        {
            return metadata.Color == 0 ? Color.White : ColorHelper.SetColor((eMSXColor)metadata.Color);
        }

        protected void DrawElement(Texture2D sheet, BoardElement board, int frame, int row, Color tint)
        {
            Vector2 position;
            Rectangle source;
            tileEngine.AdjustScreenPosition(board, out position, out source);
            source.Offset(frame * source.Width, row * source.Height);

            spriteBatch.Draw(sheet, ResolutionHelper.virtualRect(position, source.Width, source.Height), source, tint);
        }
    }
}
