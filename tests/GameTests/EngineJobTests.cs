using System;
using System.Linq;
using Android.Content.Res;
using IxreNix;
using Xunit;

// The engine keeps its content, its board and its database connection in statics.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GameTests
{
    /// <summary>
    /// Builds the engine as Dungeon does and feeds its screenplay the screen flags, one frame a
    /// call.
    /// </summary>
    static class Engine
    {
        public static GameCore NewGameCore()
        {
            AssetManager assets = new AssetManager();
            GameCore.Assets = assets;
            GameCore gameCore = new GameCore(assets);
            gameCore.startMap = new StartMapFile(gameCore);
            gameCore.screenplay = new GameScreenplayDungeonMaster(gameCore);
            return gameCore;
        }

        /// <summary>
        /// One call of FSMTransitions with the flags in the order Dungeon.UpdateGameCore passes them.
        /// </summary>
        public static void Frame(GameCore gameCore, int menu = -1, bool characterDone = false, bool loadDone = false, bool delete = false)
        {
            gameCore.screenplay.FSMTransitions(menu, false, false, false, false, false, characterDone, false,
                gameCore.PickedColor, loadDone, delete);
        }

        /// <summary>
        /// A new hero of class 0 picked in the class menu.
        /// </summary>
        public static GameCore NewHero(string name)
        {
            GameCore gameCore = NewGameCore();
            gameCore.PickedName = name;
            gameCore.PickedColor = 1;
            gameCore.screenplay.gameStatus = GameScreenplayStatus.ClassMenu;
            Frame(gameCore, menu: 0);
            return gameCore;
        }

        /// <summary>
        /// The first tile of the board that leads to the given map.
        /// </summary>
        public static Pair<int, int> Exit(BoardMap board, int map)
        {
            return Enumerable.Range(0, board.mapWidth * board.mapHeight)
                .Select(i => new Pair<int, int>(i % board.mapWidth, i / board.mapWidth))
                .First(tile => board.TransitionTo(tile) == map);
        }

        /// <summary>
        /// The door icon shown on an exit, tapped (released), and one frame.
        /// </summary>
        public static void ThroughTheDoor(GameCore gameCore)
        {
            gameCore.overlayManager.UpdateOverlayDoor();
            gameCore.overlayManager.overlays.Find(o => o.type == OverlayType.door).Active = false;
            Frame(gameCore);
        }

        /// <summary>
        /// A new hero who leaves the character screen and walks the first map.
        /// </summary>
        public static GameCore NewHeroOnMap(string name)
        {
            GameCore gameCore = NewHero(name);
            Frame(gameCore);
            Frame(gameCore, characterDone: true);
            for (int i = 0; i < 20 && gameCore.screenplay.gameStatus != GameScreenplayStatus.MapAction; i++)
                Frame(gameCore);
            Assert.Equal(GameScreenplayStatus.MapAction, gameCore.screenplay.gameStatus);
            return gameCore;
        }
    }

    public class EngineJobTests
    {
        [Fact]
        public void ContentLoads()
        {
            GameCore gameCore = Engine.NewGameCore();
            int itemTypes = GameContent.itemTypes.Count;

            Assert.Equal(Enumerable.Range(0, GameContent.classes.Count), GameContent.classes.Select(c => c.ClassMetadataID));
            Assert.All(GameContent.classes, c => Assert.NotEmpty(c.levels));
            Assert.All(GameContent.classes, c => Assert.True(c.boardMetadata.Size.X > 0 && c.boardMetadata.Size.Y > 0));
            Assert.Equal(new[] { 0, 1, 2 }, GameContent.openablesMetadata.Take(3).Select(o => o.OpenableMetadataID));
            Assert.True(GameGraphic.TileSize > 0);
            Assert.NotEmpty(gameCore.quests);
            Assert.Equal(GameContent.nPCsMetadata.Count, gameCore.nPCs.Count);

            // A second load finds each item type by its id and adds none again.
            Engine.NewGameCore();
            Assert.Equal(itemTypes, GameContent.itemTypes.Count);
        }

        [Fact]
        public void MapTransitionLoadsTheNextMap()
        {
            GameCore gameCore = Engine.NewHeroOnMap("Traveller");
            MapTransition exit = gameCore.boardManager.map.transitions.Find(t => t.map > 1);
            gameCore.player.board.SetWorldAndMapPosition(exit.location);
            gameCore.UpdatePlayerSurroundings();

            Engine.ThroughTheDoor(gameCore);

            Assert.Equal(GameScreenplayStatus.MapTransition, gameCore.screenplay.gameStatus);
            Assert.Equal(exit.map, gameCore.player.board.Map);
            Assert.Equal(exit.map, gameCore.boardManager.map.CurrentMap);
            Pair<int, int> arrival = gameCore.boardManager.map.GetOrigin(1);
            Assert.Equal((arrival.X, arrival.Y), (gameCore.player.board.worldMapPosition.X, gameCore.player.board.worldMapPosition.Y));
        }
    }
}
