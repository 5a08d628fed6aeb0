namespace IxreNix
{
    /// <summary>
    /// Begins play from a map file: loads the hero's map and stands the hero on its transition to
    /// the previous map. StartGame sets both to map 1, whose transition to itself is the inn door.
    /// </summary>
    public class StartMapFile : IStartMap
    {
        private readonly GameCore gameCore;

        public StartMapFile(GameCore gameCore)
        {
            this.gameCore = gameCore;
        }

        public void StartMap()
        {
            BoardMap map = gameCore.boardManager.map;
            map.LoadMapFile("MAP" + gameCore.player.board.Map + ".txt");
            gameCore.player.board.SetWorldAndMapPosition(map.GetOrigin(gameCore.player.board.PreviousMap));
        }
    }
}
