namespace LandeLix
{
    using Microsoft.Xna.Framework;
    using Microsoft.Xna.Framework.Graphics;

    /// <summary>
    /// This class is a color control blinker for random flash in game text.
    /// </summary>
    class Blinker
    {
        /// <summary>
        /// Tick for current blink frame.
        /// </summary>
        int counter;

        /// <summary>
        /// Constructor.
        /// </summary>
        public Blinker()
        {

        }

        /// <summary>
        /// Gets the next frame for blinking at another color.
        /// </summary>
        /// <returns>Color for text.</returns>
        public eMSXColor Blink()
        {
            // counter is reset before it is read, so it only ever returns values 0 to 5. This
            // gives a six-colour loop where the white fallback never appears.
            if (counter > 5)
            {
                counter = 0;
            }

            // The post-increment returns the colour for the current tick and moves on to the next
            // one.
            switch (counter++)
            {
                case 0:
                    return eMSXColor.darkred;

                case 1:
                    return eMSXColor.mediumred;

                case 2:
                    return eMSXColor.lightred;

                case 3:
                    return eMSXColor.magenta;

                case 4:
                    return eMSXColor.lightyellow;

                case 5:
                    return eMSXColor.darkyellow;

                default:
                    return eMSXColor.white;
            }
        }
    }
}
