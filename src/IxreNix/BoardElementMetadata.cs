namespace IxreNix
{
    /// <summary>
    /// How an element is drawn and how big it is on the board: Size is in tiles, BitmapPosition in
    /// sheet pixels, and Speed is the number of updates a mobile element takes to walk one tile.
    /// </summary>
    public class BoardElementMetadata
    {
        public int ID { get; set; }
        public Pair<int, int> BitmapPosition { get; set; }
        public Pair<int, int> Size { get; set; }
        public bool Animated { get; set; }
        public bool Directional { get; set; }
        public int Frames { get; set; }
        public int Speed { get; set; }
        public int Color { get; set; }

        public BoardElementMetadata()
        {
            BitmapPosition = new Pair<int, int>(0, 0);
            Size = new Pair<int, int>(1, 1);
        }
    }
}
