namespace IxreNix
{
    /// <summary>
    /// An item kept in the room behind a door of a map; Position is that door's compact cell.
    /// </summary>
    public class ItemSpot
    {
        public int ItemID { get; set; }
        public int Map { get; set; }
        public Pair<int, int> Position { get; set; }
    }
}
