namespace LandeLix
{
    using IxreNix;
    using Microsoft.Xna.Framework;
    using Microsoft.Xna.Framework.Graphics;
    using Microsoft.Xna.Framework.Input;

    /// <summary>
    /// Bordertype is a function where you can print
    /// borders on your screen below text.
    /// </summary>
    public class Bordertype
    {
        /// <summary>
        /// Enum helper.
        /// </summary>
        private enum patch9position
        {
            /// <summary>
            /// Corner top left.
            /// </summary>
            upperLeft,

            /// <summary>
            /// Middle top.
            /// </summary>
            upperCenter,

            /// <summary>
            /// Corner top right.
            /// </summary>
            upperRight,

            /// <summary>
            /// Middle left.
            /// </summary>
            middleLeft,

            /// <summary>
            /// Center.
            /// </summary>
            middleCenter,

            /// <summary>
            /// Middle right.
            /// </summary>
            middleRight,

            /// <summary>
            /// Corner bottom left.
            /// </summary>
            bottomLeft,

            /// <summary>
            /// Middle bottom.
            /// </summary>
            bottomCenter,

            /// <summary>
            /// Corner bottom right.
            /// </summary>
            bottomRight
        }

        /// <summary>
        /// Sprite Batch.
        /// </summary>
        private SpriteBatch spriteBatch;

        /// <summary>
        /// Game instance.
        /// </summary>
        private Game game;

        /// <summary>
        /// Sprite Large.
        /// </summary>
        private Texture2D spriteLarge;

        /// <summary>
        /// Sprite Small.
        /// </summary>
        private Texture2D spriteSmall;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="game">Game instance.</param>
        /// <param name="spriteBatch">Sprite Batch.</param>
        public Bordertype(Game game, SpriteBatch spriteBatch)
        {
            this.game = game;
            this.spriteBatch = spriteBatch;

            spriteLarge = TextureHelper.GeraTextura(@"Content/Interface/border.png");
            spriteSmall = TextureHelper.GeraTextura(@"Content/Interface/border2.png");
        }

        /// <summary>
        /// This draw the borders.
        /// </summary>
        /// <param name="position">Position.</param>
        /// <param name="size">Size.</param>
        /// <param name="fill">Flag for filling middle.</param>
        /// <param name="color">Color for the borders.</param>
        /// <param name="small">Flag that decides which sprite to use.</param>
        public void Draw(Pair<int, int> position, Pair<int, int> size, bool fill = true, eMSXColor color = eMSXColor.white, bool small = false)
        {
            // Grid cells become pixels with 16 pixels per cell vertically. Pieces then step 14
            // pixels horizontally and 16 vertically, so frames are narrower than text cells.
            position = new Pair<int, int>(position.X * 16, position.Y * 16);

            // Top Line
            Pair<int, int> border = GetBorder(patch9position.upperLeft);
            DrawSprite(position, border, color, small);

            border = GetBorder(patch9position.upperCenter);

            // A size of N gives N-1 middle pieces between the corners, so the frame spans N+1
            // pieces. With size 0 or 1 only the corners and edges at the ends are drawn.
            for (int i = 1; i < size.X; i++)
            {
                DrawSprite(new Pair<int, int>(position.X + (i * 14), position.Y), border, color, small);
            }

            border = GetBorder(patch9position.upperRight);
            // The right corner sits at size.X times 14. Example: size.X 10 puts it 140 pixels
            // right of the left corner.
            DrawSprite(new Pair<int, int>(position.X + (size.X * 14), position.Y), border, color, small);

            // Left
            border = GetBorder(patch9position.middleLeft);

            for (int i = 1; i < size.Y; i++)
            {
                DrawSprite(new Pair<int, int>(position.X, position.Y + (16 * i)), border, color, small);
            }

            // Fill
            if (fill)
            {
                border = GetBorder(patch9position.middleCenter);

                for (int i = 1; i < size.X; i++)
                {
                    for (int j = 1; j < size.Y; j++)
                    {
                        DrawSprite(new Pair<int, int>(position.X + (i * 14), position.Y + (16 * j)), border, color, small);
                    }
                }
            }

            // Right
            border = GetBorder(patch9position.middleRight);

            for (int i = 1; i < size.Y; i++)
            {
                DrawSprite(new Pair<int, int>(position.X + (size.X * 14), position.Y + (16 * i)), border, color, small);
            }

            // Bottom Line  
            border = GetBorder(patch9position.bottomLeft);
            // The bottom row sits size.Y times 16 below the top. Example: size.Y 2 puts it 32
            // pixels down.
            DrawSprite(new Pair<int, int>(position.X, position.Y + (size.Y * 16)), border, color, small);

            border = GetBorder(patch9position.bottomCenter);

            for (int i = 1; i < size.X; i++)
            {
                DrawSprite(new Pair<int, int>(position.X + (i * 14), position.Y + (size.Y * 16)), border, color, small);
            }

            border = GetBorder(patch9position.bottomRight);
            DrawSprite(new Pair<int, int>(position.X + (size.X * 14), position.Y + (size.Y * 16)), border, color, small);
        }

        /// <summary>
        /// Draw each individual piece of the patch.
        /// </summary>
        /// <param name="position">Position.</param>
        /// <param name="pBorder">Border number.</param>
        /// <param name="color">Color.</param>
        /// <param name="small">Small flag.</param>
        private void DrawSprite(Pair<int, int> position, Pair<int, int> pBorder, eMSXColor color, bool small)
        {
            Texture2D tempSprite = small ? spriteSmall : spriteLarge;
            // Atlas cells are 16x18 while the destination is 14x16, so each piece is drawn
            // slightly shrunk. The colour tints the whole piece.
            spriteBatch.Draw(tempSprite, ResolutionHelper.virtualRectTile(new Rectangle(position.X, position.Y, 14, 16)), new Rectangle(pBorder.X * 16, pBorder.Y * 18, 16, 18), ColorHelper.SetColor(color));
        }

        /// <summary>
        /// Gets the border parts.
        /// </summary>
        /// <param name="patch9">Enum for translation.</param>
        /// <returns>Pair.</returns>
        private Pair<int, int> GetBorder(patch9position patch9)
        {
            // Maps each patch to its column and row in a 3x3 atlas. An unknown value falls back to
            // the centre fill piece.
            switch (patch9)
            {
                case patch9position.upperLeft:
                    return new Pair<int, int>(0, 0);
                case patch9position.upperCenter:
                    return new Pair<int, int>(1, 0);
                case patch9position.upperRight:
                    return new Pair<int, int>(2, 0);
                case patch9position.middleLeft:
                    return new Pair<int, int>(0, 1);
                case patch9position.middleCenter:
                    return new Pair<int, int>(1, 1);
                case patch9position.middleRight:
                    return new Pair<int, int>(2, 1);
                case patch9position.bottomLeft:
                    return new Pair<int, int>(0, 2);
                case patch9position.bottomCenter:
                    return new Pair<int, int>(1, 2);
                case patch9position.bottomRight:
                    return new Pair<int, int>(2, 2);
                default:
                    return new Pair<int, int>(1, 1);
            }
        }
    }
}
