using System;
using Microsoft.Xna.Framework;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Maps the fixed design screen (GameGraphic.ScreenWidth by ScreenHeight) to the real viewport.
    /// The "virtual" rectangles and positions are in viewport pixels; Arrow keeps design pixels.
    /// </summary>
    public static class ResolutionHelper
    {
        /// <summary>
        /// Viewport size divided by design size, per axis; Dungeon sets both before the components
        /// initialise.
        /// </summary>
        public static double ScreenWidthFactor = 1;
        public static double ScreenHeightFactor = 1;

        /// <summary>
        /// The one factor that keeps shapes square: the smaller of the two.
        /// </summary>
        private static double AspectFactor
        {
            get { return Math.Min(ScreenWidthFactor, ScreenHeightFactor); }
        }

        public static Rectangle virtualRect(Rectangle rect)
        {
            return new Rectangle(
                (int)(rect.X * ScreenWidthFactor), (int)(rect.Y * ScreenHeightFactor),
                (int)(rect.Width * ScreenWidthFactor), (int)(rect.Height * ScreenHeightFactor));
        }

        public static Rectangle virtualRect(Vector2 position, int width, int height)
        {
            return virtualRect(new Rectangle((int)position.X, (int)position.Y, width, height));
        }

        /// <summary>
        /// Scales both edges and takes the width between them, so tiles laid side by side leave no
        /// gap when the factor is not whole.
        /// </summary>
        public static Rectangle virtualRectTile(Rectangle rect)
        {
            int left = (int)(rect.Left * ScreenWidthFactor);
            int top = (int)(rect.Top * ScreenHeightFactor);
            return new Rectangle(left, top,
                (int)(rect.Right * ScreenWidthFactor) - left, (int)(rect.Bottom * ScreenHeightFactor) - top);
        }

        /// <summary>
        /// One tile of GameGraphic.TileSize at a design position.
        /// </summary>
        public static Rectangle virtualRectTile(Vector2 position)
        {
            return virtualRectTile(new Rectangle((int)position.X, (int)position.Y, GameGraphic.TileSize, GameGraphic.TileSize));
        }

        /// <summary>
        /// Position and size scaled by the one aspect factor, so buttons keep their shape.
        /// </summary>
        public static Rectangle virtualRectAspectRatio(Pair<int, int> position, int width, int height)
        {
            return new Rectangle(
                (int)(position.X * AspectFactor), (int)(position.Y * AspectFactor),
                (int)(width * AspectFactor), (int)(height * AspectFactor));
        }

        /// <summary>
        /// A design position (Arrow.Position) in viewport pixels, to test against the virtual
        /// rectangles.
        /// </summary>
        public static Vector2 virtualPosition(Vector2 position)
        {
            return new Vector2((float)(position.X * ScreenWidthFactor), (float)(position.Y * ScreenHeightFactor));
        }

        /// <summary>
        /// A design position (Arrow.TilePosition) moved into the layout that virtualRectAspectRatio
        /// draws, in the same units.
        /// </summary>
        public static Point virtualPositionAspectRatio(Point position)
        {
            return new Point(
                (int)(position.X * ScreenWidthFactor / AspectFactor), (int)(position.Y * ScreenHeightFactor / AspectFactor));
        }

        /// <summary>
        /// Tile units to design pixels.
        /// </summary>
        public static Pair<int, int> Transform(Pair<int, int> position, int tileSize)
        {
            return new Pair<int, int>(position.X * tileSize, position.Y * tileSize);
        }
    }
}
