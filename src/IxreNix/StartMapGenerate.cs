using System.Collections.Generic;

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
        /// A maze at most width by height tiles: (width-1)/2 by (height-1)/2 cells, each cell and
        /// the walls between them one tile.
        /// </summary>
        public static List<List<int>> StartMap(int width, int height)
        {
            BoardMapGenerator generator = new BoardMapGenerator();
            generator.Generate((width - 1) / 2, (height - 1) / 2);
            currentTileset = generator.maze;
            return currentTileset;
        }
    }
}
