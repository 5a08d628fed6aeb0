using System.Collections.Generic;

namespace IxreNix
{
    /// <summary>
    /// Builds the rooms behind map doors and the shop: 32 by 22 tiles, 0 floor and 1 wall, walled
    /// round, with the way out on the floor at BoardMap.entry (15,18). The map's BLOCK codes must
    /// include 1.
    /// </summary>
    public class RoomGenerator
    {
        public const int Width = 32, Height = 22;
        private const int Floor = 0, Wall = 1;

        /// <summary>
        /// Each of the four bits of a room format (0 to 15) sets a 2x2 pillar in one quarter of the
        /// room; format -3 is the shop, with its counter across the room. Rooms look the same at
        /// every level.
        /// </summary>
        public List<List<int>> GenerateRoom(int format, int level)
        {
            List<List<int>> tiles = new List<List<int>>();
            for (int y = 0; y < Height; y++)
            {
                List<int> row = new List<int>();
                for (int x = 0; x < Width; x++)
                    row.Add(x == 0 || y == 0 || x == Width - 1 || y == Height - 1 ? Wall : Floor);
                tiles.Add(row);
            }

            if (format == (int)MapsNome.Shop)
            {
                for (int x = 8; x < Width - 8; x++)
                    tiles[8][x] = Wall;
                return tiles;
            }

            Pair<int, int>[] pillars = { new Pair<int, int>(7, 5), new Pair<int, int>(23, 5),
                                         new Pair<int, int>(7, 12), new Pair<int, int>(23, 12) };
            for (int bit = 0; bit < pillars.Length; bit++)
            {
                if ((format & (1 << bit)) == 0)
                    continue;
                for (int y = 0; y < 2; y++)
                    for (int x = 0; x < 2; x++)
                        tiles[pillars[bit].Y + y][pillars[bit].X + x] = Wall;
            }
            return tiles;
        }
    }
}
