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
            int items = GameContent.itemsMetadata.Count;

            Assert.Equal(Enumerable.Range(0, GameContent.classes.Count), GameContent.classes.Select(c => c.ClassMetadataID));
            Assert.All(GameContent.classes, c => Assert.NotEmpty(c.levels));
            Assert.All(GameContent.classes, c => Assert.True(c.boardMetadata.Size.X > 0 && c.boardMetadata.Size.Y > 0));
            Assert.Equal(new[] { 0, 1, 2 }, GameContent.openablesMetadata.Take(3).Select(o => o.OpenableMetadataID));
            Assert.True(GameGraphic.TileSize > 0);
            Assert.NotEmpty(gameCore.quests);
            Assert.Equal(GameContent.nPCsMetadata.Count, gameCore.nPCs.Count);

            Engine.NewGameCore();
            Assert.Equal(items, GameContent.itemsMetadata.Count);
        }

        [Fact]
        public void NewCharacterStartsOnMap1AndIsSaved()
        {
            GameCore gameCore = Engine.NewHero("Starter");

            Assert.Equal(GameScreenplayStatus.Class, gameCore.screenplay.gameStatus);
            Assert.Equal(1, gameCore.player.board.Map);
            Assert.Equal(1, gameCore.boardManager.map.CurrentMap);
            Pair<int, int> inn = gameCore.boardManager.map.GetOrigin(1);
            Assert.Equal((inn.X, inn.Y), (gameCore.player.board.worldMapPosition.X, gameCore.player.board.worldMapPosition.Y));
            PlayerData saved = gameCore.db.CarregaPlayer(gameCore.player.ID).Item1;
            Assert.Equal("Starter", saved.Name);
            Assert.Equal(gameCore.player.MaxHP, saved.MaxHP);
        }

        [Fact]
        public void SavedListLoadsAndACharacterIsDeleted()
        {
            int id = Engine.NewHero("Doomed").player.ID;
            GameCore gameCore = Engine.NewGameCore();
            Assert.Contains(gameCore.CarregaListaPlayers(), p => p.ID == id && p.Name == "Doomed");

            gameCore.PickedPlayerID = id;
            gameCore.screenplay.gameStatus = GameScreenplayStatus.LoadScreen;
            Engine.Frame(gameCore, loadDone: true);
            Assert.Equal("Doomed", gameCore.player.Name);

            gameCore.screenplay.gameStatus = GameScreenplayStatus.DeleteMenu;
            Engine.Frame(gameCore, menu: (int)GameMenuStatus.No);
            Assert.Equal(GameScreenplayStatus.DeleteConfirm, gameCore.screenplay.gameStatus);
            Assert.DoesNotContain(gameCore.CarregaListaPlayers(), p => p.ID == id);
        }

        [Fact]
        public void PathFindingMoveReachesTheTappedTile()
        {
            GameCore gameCore = Engine.NewHeroOnMap("Walker");
            gameCore.enemies.Clear();
            BoardElementMobile hero = gameCore.player.board;
            BoardMap map = gameCore.boardManager.map;
            BoardElementMobile spot = new BoardElementMobile { graphicMetadata = hero.graphicMetadata };
            spot.worldMapPosition = new Pair<int, int>(map.mapWidth / 2, map.mapHeight - 2);
            while (map.BlockedSquare(spot))
                spot.worldMapPosition.Y--;
            hero.target.Enqueue(spot.worldMapPosition);

            for (int frame = 0; frame < 2000 && !hero.SamePosition(spot); frame++)
            {
                gameCore.UpdateMove();
                gameCore.UpdatePlayerSurroundings();
                if (hero.moveStatus == Movement.Idle)
                    gameCore.player.SetArrow(BoardPathFinder.Wise(hero));
            }

            Assert.True(hero.SamePosition(spot));
        }

        [Fact]
        public void AttackResolvesWithDamageAndXP()
        {
            GameCore gameCore = Engine.NewHeroOnMap("Fighter");
            Player hero = gameCore.player;
            hero.MaxHP = 100;
            hero.HP = 100;
            Pair<int, int> origin = hero.board.worldMapPosition;
            hero.board.SetWorldAndMapPosition(new Pair<int, int>(origin.X, origin.Y + 2));
            Enemy enemy = GameContent.dEnemiesMetadata[gameCore.boardManager.map.enemies[0]].Factory();
            enemy.board.Map = hero.board.Map;
            enemy.board.SetWorldAndMapPosition(new Pair<int, int>(origin.X, origin.Y + 2 + hero.board.graphicMetadata.Size.Y));
            gameCore.enemies.Clear();
            gameCore.enemies.Add(enemy);
            int xpScored = 0;
            gameCore.ScoreLabel += e => { if (e.type == eScoreType.XP) xpScored += e.score; };

            for (int frame = 0; frame < 1000 && gameCore.enemies.Contains(enemy); frame++)
            {
                gameCore.UpdatePlayerSurroundings();
                bool combatMenu = gameCore.screenplay.gameStatus == GameScreenplayStatus.CombatMenu;
                Engine.Frame(gameCore, menu: combatMenu ? (int)GameMenuStatus.No : -1);
            }

            Assert.DoesNotContain(enemy, gameCore.enemies);
            Assert.Equal(0, enemy.HP);
            Assert.Equal(enemy.MaxHP * 10, hero.XP);
            Assert.Equal(hero.XP, xpScored);
        }

        [Fact]
        public void BackupIsWrittenAndRestoredOnContinue()
        {
            GameCore played = Engine.NewHeroOnMap("Keeper");
            Player hero = played.player;

            GameCore gameCore = Engine.NewGameCore();
            Assert.True(gameCore.db.CheckBackupIntegrity());
            gameCore.screenplay.gameStatus = GameScreenplayStatus.StartMenu;
            Engine.Frame(gameCore, menu: (int)GameMenuStatus.No);

            Assert.Equal(GameScreenplayStatus.ContinueGame, gameCore.screenplay.gameStatus);
            Player restored = gameCore.player;
            Assert.Equal((hero.ID, hero.Name, hero.Gold, hero.HP), (restored.ID, restored.Name, restored.Gold, restored.HP));
            Assert.Equal(hero.board.Map, gameCore.boardManager.map.CurrentMap);
            Assert.True(restored.board.SamePosition(hero.board));
            Assert.Equal(played.enemies.Select(e => (e.Name, e.HP, e.board.worldMapPosition.X, e.board.worldMapPosition.Y)),
                gameCore.enemies.Select(e => (e.Name, e.HP, e.board.worldMapPosition.X, e.board.worldMapPosition.Y)));
            Assert.Equal(played.openables.Count, gameCore.openables.Count);
            Assert.Equal(played.nPCs.Select(n => (n.board.Map, n.board.worldMapPosition.X, n.board.worldMapPosition.Y)),
                gameCore.nPCs.Select(n => (n.board.Map, n.board.worldMapPosition.X, n.board.worldMapPosition.Y)));
        }

        [Fact]
        public void MapTransitionLoadsTheNextMap()
        {
            GameCore gameCore = Engine.NewHeroOnMap("Traveller");
            MapTransition exit = gameCore.boardManager.map.transitions.Find(t => t.map > 1);
            gameCore.player.board.SetWorldAndMapPosition(exit.location);
            gameCore.UpdatePlayerSurroundings();
            gameCore.overlayManager.UpdateOverlayDoor();
            gameCore.overlayManager.overlays.Find(o => o.type == OverlayType.door).Active = false;

            Engine.Frame(gameCore);

            Assert.Equal(GameScreenplayStatus.MapTransition, gameCore.screenplay.gameStatus);
            Assert.Equal(exit.map, gameCore.player.board.Map);
            Assert.Equal(exit.map, gameCore.boardManager.map.CurrentMap);
            Pair<int, int> arrival = gameCore.boardManager.map.GetOrigin(1);
            Assert.Equal((arrival.X, arrival.Y), (gameCore.player.board.worldMapPosition.X, gameCore.player.board.worldMapPosition.Y));
        }
    }
}
