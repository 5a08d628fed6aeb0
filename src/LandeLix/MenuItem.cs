using Microsoft.Xna.Framework;

namespace LandeLix
{
    /// <summary>
    /// One entry of Menu2: its label, whether it takes taps, its place in the list and its box.
    /// </summary>
    public class MenuItem
    {
        public string itemName;

        public int index;

        /// <summary>
        /// The box in design pixels, which taps are tested against.
        /// </summary>
        public Rectangle rectangle;

        /// <summary>
        /// Inactive entries are drawn grey and ignore taps.
        /// </summary>
        public bool Active = true;

        public MenuItem()
        {
        }

        public MenuItem(string itemName, bool active)
        {
            this.itemName = itemName;
            this.Active = active;
        }

        /// <summary>
        /// The box in the 16-pixel grid that Teletype and Bordertype place text and frames on.
        /// </summary>
        public Rectangle rectangleType
        {
            get { return new Rectangle(rectangle.X / 16, rectangle.Y / 16, rectangle.Width / 16, rectangle.Height / 16); }
        }
    }
}
