using System.Collections.Generic;

namespace IxreNix
{
    /// <summary>
    /// Expands a compact map: each compact code stands for a block of tiles, translateDimensions.X
    /// rows high, read from the map file's TRANSLATE section.
    /// </summary>
    public class TranslateMap
    {
        public Pair<int, int> translateDimensions = new Pair<int, int>();
        public Dictionary<int, List<List<int>>> blocks = new Dictionary<int, List<List<int>>>();

        public List<List<int>> Translate(List<List<int>> compact)
        {
            List<List<int>> tiles = new List<List<int>>();
            foreach (List<int> compactRow in compact)
            {
                for (int r = 0; r < translateDimensions.X; r++)
                {
                    List<int> row = new List<int>();
                    foreach (int code in compactRow)
                        row.AddRange(blocks[code][r]);
                    tiles.Add(row);
                }
            }
            return tiles;
        }
    }
}
