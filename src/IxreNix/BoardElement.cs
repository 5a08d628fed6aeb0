using Microsoft.Xna.Framework;

namespace IxreNix
{
    /// <summary>
    /// Anything placed on the board at a tile position; Index is its position in its own list in
    /// GameCore.
    /// </summary>
    public class BoardElement
    {
        public Pair<int, int> worldMapPosition = new Pair<int, int>(0, 0);
        public BoardElementMetadata graphicMetadata = new BoardElementMetadata();
        public int Index;
        public int Map { get; set; }

        /// <summary>
        /// The tiles the element covers.
        /// </summary>
        public virtual Rectangle Square()
        {
            return new Rectangle(worldMapPosition.X, worldMapPosition.Y, graphicMetadata.Size.X, graphicMetadata.Size.Y);
        }

        /// <summary>
        /// Places the element on a copy of p, so later changes to p do not move it.
        /// </summary>
        public void SetWorldAndMapPosition(Pair<int, int> p)
        {
            worldMapPosition = new Pair<int, int>(p);
        }
    }
}
