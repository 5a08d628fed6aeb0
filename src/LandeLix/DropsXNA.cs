using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Draws the items lying on the map, from the item sheet as the overlay draws them.
    /// </summary>
    public class DropsXNA : BoardElementsXNA
    {
        private string sheet;
        private Texture2D spriteItem;

        public DropsXNA(Game game, TileEngineXNA tileEngine, GameCore gameCore, string sheet)
            : base(game, tileEngine, gameCore)
        {
            this.sheet = sheet;
        }

        public override void Initialize()
        {
            spriteItem = LoadSheet(sheet);
            base.Initialize();
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            foreach (Item item in gameCore.drops)
            {
                Vector2 position;
                Rectangle source;
                tileEngine.AdjustScreenPosition(item.board, out position, out source);

                // The item sheet has cells two tiles square, found as OverlayXNA.DrawItem finds
                // them.
                int size = GameGraphic.TileSize * 2;
                int x = source.X + (source.X > 0 ? 2 * (1 + source.X / size) : 1);
                int y = source.Y + (source.Y > 0 ? 2 * (1 + source.Y / size) : 1);

                spriteBatch.Draw(spriteItem, ResolutionHelper.virtualRect(position, size, size), new Rectangle(x, y, size, size), Tint(item.board.graphicMetadata));
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
