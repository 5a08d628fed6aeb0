namespace IxreNix
{
    /// <summary>
    /// A room door on the current map and whether its room has been entered, which decides if the
    /// room gets new chests.
    /// </summary>
    public class RoomInfo
    {
        public Pair<int, int> position;
        public bool Visited;

        public RoomInfo(Pair<int, int> position)
        {
            this.position = position;
        }
    }
}
