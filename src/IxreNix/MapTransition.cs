namespace IxreNix
{
    /// <summary>
    /// A tile of a map that leads to another map.
    /// </summary>
    public class MapTransition
    {
        public Pair<int, int> location;
        public int map;

        public MapTransition()
        {
        }

        public MapTransition(int map, Pair<int, int> location)
        {
            this.map = map;
            this.location = location;
        }
    }
}
