using System.Collections.Generic;
using System.Linq;

namespace IxreNix
{
    /// <summary>
    /// Random maps: a maze from BoardMapGenerator, 0 floor and 1 wall. The last maze and its
    /// entry and exit are kept, so a RANDOM map loaded again comes back the same.
    /// </summary>
    public static class StartMapGenerate
    {
        public static List<List<int>> currentTileset = new List<List<int>>();
        public static List<MapTransition> currentTransitions = new List<MapTransition>();

        /// <summary>
        /// A maze of width by height tiles: the maze of width/2 by height/2 cells, each cell and
        /// each wall between cells one tile, cut to that size.
        /// </summary>
        public static List<List<int>> StartMap(int width, int height)
        {
            BoardMapGenerator generator = new BoardMapGenerator();
            generator.Generate(width / 2, height / 2);
            currentTileset = generator.maze.Take(height).Select(row => row.Take(width).ToList()).ToList();
            return currentTileset;
        }
    }
}
