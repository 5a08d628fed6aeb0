using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Draws the board map from its tile sheet and scrolls it so the player stays in view. The
    /// sheet holds tiles of tileSize with a 1-pixel border and a 2-pixel gap, numbered by row:
    /// tile n sits at 1 + column * (tileSize + 2), 1 + row * (tileSize + 2).
    /// </summary>
    public class TileEngineXNA : DrawableGameComponent
    {
        /// <summary>
        /// The map tile at the top-left corner of the screen.
        /// </summary>
        public static Pair<int, int> worldMapPosition = new Pair<int, int>(0, 0);

        /// <summary>
        /// The part of the screen the map is drawn on, in design pixels.
        /// </summary>
        public static Rectangle ScreenPosition;

        /// <summary>
        /// How far, in pixels, the view is scrolled past worldMapPosition.
        /// </summary>
        public static Point Offset;

        private GameCore gameCore;
        private string sheet;
        private int tileSize;
        private Texture2D spriteTileset;
        private SpriteBatch spriteBatch;
        private BoardMap map;

        public TileEngineXNA(Game game, GameCore gameCore, string sheet, int tileSize, Rectangle screenPosition)
            : base(game)
        {
            this.gameCore = gameCore;
            this.sheet = sheet;
            this.tileSize = tileSize;
            ScreenPosition = screenPosition;
        }

        public override void Initialize()
        {
            spriteTileset = TextureHelper.GeraTextura("Content/bitmaps/" + sheet + ".png");
            base.Initialize();
        }

        protected override void LoadContent()
        {
            spriteBatch = new SpriteBatch(GraphicsDevice);
            base.LoadContent();
        }

        /// <summary>
        /// Takes the map to draw and puts the view on the player at once.
        /// </summary>
        public void ResetTileEngine(BoardMap map)
        {
            this.map = map;
            FollowPlayer();
        }

        /// <summary>
        /// The map tile under the last tap.
        /// </summary>
        public Pair<int, int> ScreenMapPosition()
        {
            return new Pair<int, int>(
                worldMapPosition.X + ((int)Arrow.Position.X - ScreenPosition.X + Offset.X) / tileSize,
                worldMapPosition.Y + ((int)Arrow.Position.Y - ScreenPosition.Y + Offset.Y) / tileSize);
        }

        /// <summary>
        /// Where a board element shows on the screen, in design pixels, and its cell in its sheet
        /// (BitmapPosition, Size tiles wide and high).
        /// </summary>
        public void AdjustScreenPosition(BoardElement board, out Vector2 position, out Rectangle source)
        {
            position = new Vector2(
                ScreenPosition.X + (board.worldMapPosition.X - worldMapPosition.X) * tileSize - Offset.X,
                ScreenPosition.Y + (board.worldMapPosition.Y - worldMapPosition.Y) * tileSize - Offset.Y);
            source = new Rectangle(
                board.graphicMetadata.BitmapPosition.X, board.graphicMetadata.BitmapPosition.Y,
                board.graphicMetadata.Size.X * tileSize, board.graphicMetadata.Size.Y * tileSize);
        }

        public override void Update(GameTime gameTime)
        {
            FollowPlayer();
            base.Update(gameTime);
        }

        /// <summary>
        /// Centres the view on the player, held inside the map, so the edges never show past it.
        /// </summary>
        private void FollowPlayer()
        {
            if (map == null)
            {
                return;
            }
            BoardElement player = gameCore.player.board;
            int x = Scroll((player.worldMapPosition.X * 2 + player.graphicMetadata.Size.X) * tileSize / 2 - ScreenPosition.Width / 2,
                map.mapWidth * tileSize - ScreenPosition.Width);
            int y = Scroll((player.worldMapPosition.Y * 2 + player.graphicMetadata.Size.Y) * tileSize / 2 - ScreenPosition.Height / 2,
                map.mapHeight * tileSize - ScreenPosition.Height);

            worldMapPosition = new Pair<int, int>(x / tileSize, y / tileSize);
            Offset = new Point(x % tileSize, y % tileSize);
        }

        private static int Scroll(int wanted, int most)
        {
            return Math.Max(0, Math.Min(wanted, most));
        }

        public override void Draw(GameTime gameTime)
        {
            if (map == null)
            {
                return;
            }
            int columns = Math.Max(1, spriteTileset.Width / (tileSize + 2));

            spriteBatch.Begin();
            for (int y = worldMapPosition.Y; y <= worldMapPosition.Y + ScreenPosition.Height / tileSize && y < map.mapHeight; y++)
            {
                for (int x = worldMapPosition.X; x <= worldMapPosition.X + ScreenPosition.Width / tileSize && x < map.mapWidth; x++)
                {
                    int tile = map.tiles[y][x];
                    Rectangle source = new Rectangle(1 + tile % columns * (tileSize + 2), 1 + tile / columns * (tileSize + 2), tileSize, tileSize);
                    spriteBatch.Draw(spriteTileset,
                        ResolutionHelper.virtualRectTile(new Vector2(
                            ScreenPosition.X + (x - worldMapPosition.X) * tileSize - Offset.X,
                            ScreenPosition.Y + (y - worldMapPosition.Y) * tileSize - Offset.Y)),
                        source, Color.White);
                }
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
