namespace IxreNix
{
    /// <summary>
    /// Where the amulet with ItemID takes the hero: a compact cell of a map. bem holds the colour
    /// the amulet is drawn in.
    /// </summary>
    public class Spawn
    {
        public int ItemID { get; set; }
        public int Map { get; set; }
        public Pair<int, int> Position { get; set; }
        public BoardElementMetadata bem = new BoardElementMetadata();

        /// <summary>
        /// The tile the hero stands on in that cell, placed as doors are: cell (2,3) gives (9,14).
        /// </summary>
        public Pair<int, int> PositionTranslate()
        {
            return new Pair<int, int>(Position.X * 4 + 1, Position.Y * 4 + 2);
        }
    }
}
