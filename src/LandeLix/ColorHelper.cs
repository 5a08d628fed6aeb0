/*
 * Turns palette colours into XNA colours, and sorts them into the three coloured hero sheets. The
 * base layer's Tint uses SetColor to tint board elements, and PlayerXNA uses GetSpriteIndex to
 * choose which hero sheet to draw.
 */
using Microsoft.Xna.Framework;

namespace LandeLix
{
    /// <summary>
    /// The palette behind eMSXColor, and which coloured hero sheet a colour picks.
    /// </summary>
    public static class ColorHelper
    {
        public static Color SetColor(eMSXColor color)
        {
            switch (color)
            {
                // Transparent has zero alpha, so as a tint it would leave a sprite invisible
                // rather than showing it in its own colours.
                case eMSXColor.transparent:
                    return Color.Transparent;
                case eMSXColor.black:
                    // Every other palette entry is an opaque colour; the three-component Color
                    // constructor sets alpha to 255.
                    return new Color(0, 0, 0);
                case eMSXColor.mediumgreen:
                    return new Color(33, 200, 66);
                case eMSXColor.lightgreen:
                    return new Color(94, 220, 120);
                case eMSXColor.darkblue:
                    return new Color(84, 85, 237);
                case eMSXColor.lightblue:
                    return new Color(125, 118, 252);
                case eMSXColor.darkred:
                    return new Color(212, 82, 77);
                case eMSXColor.cyan:
                    return new Color(66, 235, 245);
                case eMSXColor.mediumred:
                    return new Color(252, 85, 84);
                case eMSXColor.lightred:
                    return new Color(255, 121, 120);
                case eMSXColor.darkyellow:
                    return new Color(212, 193, 84);
                case eMSXColor.lightyellow:
                    return new Color(230, 206, 128);
                case eMSXColor.darkgreen:
                    return new Color(33, 176, 59);
                case eMSXColor.magenta:
                    return new Color(201, 91, 186);
                case eMSXColor.gray:
                    return new Color(204, 204, 204);
                case eMSXColor.darkgray:
                    return new Color(128, 128, 128);
                // Any value without a case, including an int cast to the enum that matches no
                // name, gives white. As a tint, white draws the sheet in its own colours.
                default:
                    return Color.White;
            }
        }

        /// <summary>
        /// Index into the hero sheets, loaded blue, green, red: 0 for the blues, 1 for the greens,
        /// 2 for the reds; any other colour draws the blue sheet.
        /// </summary>
        public static int GetSpriteIndex(eMSXColor color)
        {
            // For example, lightred returns 2, so PlayerXNA draws spritePlayer[2], the third sheet
            // it loaded. Darkblue has no case and returns 0, the same as gray or black.
            switch (color)
            {
                case eMSXColor.mediumgreen:
                case eMSXColor.lightgreen:
                case eMSXColor.darkgreen:
                    return 1;
                case eMSXColor.darkred:
                case eMSXColor.mediumred:
                case eMSXColor.lightred:
                    return 2;
                default:
                    return 0;
            }
        }
    }
}
