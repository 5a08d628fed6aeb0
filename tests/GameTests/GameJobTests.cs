/*
 * End-to-end tests that run the whole game frame by frame through GameDriver and check the
 * screenplay state, menu entries, player fields and saved data that taps lead to. Each
 * GameJobTests test gets its own Dungeon from the GameDriver constructor, reaches a screen with
 * Enter or RunUntil, then taps design-pixel points. Private fields such as the menu, tile engine,
 * lore and music handler are read by reflection through Part. The window test instead starts
 * Activity1 through Instrumentation and steers its game with a Script component run on every
 * update. GameRuleTests drive a GameCore from Engine with no Dungeon, calling Engine.Frame,
 * ThroughTheDoor and Collect directly.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Android.App;
using DungeonMaster;
using IxreNix;
using LandeLix;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Xunit;

namespace GameTests
{
    /// <summary>
    /// The game's jobs as its start joins them: Dungeon is built on the activity's assets as
    /// Activity1 builds it and runs one update and draw at a time, so its UpdateGameCore feeds the
    /// screenplay the screens' flags; a tap is a touch on the touch panel, given in design pixels.
    /// </summary>
    public class GameJobTests : GameDriver
    {
        /// <summary>
        /// Taps an overlay icon by its place in 16-pixel tiles, as OverlayXNA lays the icons out.
        /// </summary>
        private void TapIcon(int tileX, int tileY)
        {
            // The tile place becomes a pixel corner, and TapButton adds 32 to aim at the middle of
            // a 64-pixel icon: TapIcon(2, 4) taps (64, 96) before the aspect scaling.
            TapButton(tileX * 16, tileY * 16);
        }

        /// <summary>
        /// Taps entry index of a Menu2 menu of count entries.
        /// </summary>
        private void TapMenu(int index, int count)
        {
            // Entries start at y 86 when there are three or more and at 120 with two or fewer,
            // each 64 pixels tall, and the tap aims at the entry's middle: TapMenu(2, 3) taps y 86
            // + 128 + 32 = 246, and TapMenu(1, 2) taps y 120 + 64 + 32 = 216.
            Tap(280, (count > 2 ? 86 : 120) + index * 64 + 32);
            // Tap runs one frame while pressed and only queues the release, so this extra frame
            // handles the release before the caller checks Status; several tests assert Status
            // right after TapMenu.
            dungeon.RunOneFrame();
        }

        /// <summary>
        /// The entries of the Dungeon's Menu2, read by reflection; their order is the order the
        /// tests tap with TapMenu and compare by itemName or Active.
        /// </summary>
        private List<MenuItem> MenuEntries()
        {
            return Part<List<MenuItem>>(Part<Menu2>(dungeon, "menu"), "lMenuItem");
        }

        /// <summary>
        /// Taps the tile where the tile engine shows it.
        /// </summary>
        private void TapTile(int x, int y)
        {
            // A bare BoardElement carrying only the world position is enough for
            // AdjustScreenPosition to place it; the source rectangle it also returns is not used.
            BoardElement tile = new BoardElement();
            tile.worldMapPosition = new Pair<int, int>(x, y);
            Vector2 position;
            Rectangle source;
            Part<TileEngineXNA>(dungeon, "tileEngine").AdjustScreenPosition(tile, out position, out source);
            // The offset of 8 aims inside the tile rather than at its top-left corner; the
            // position is passed on as design pixels, which Tap then scales to the screen.
            Tap(position.X + 8, position.Y + 8);
        }

        private void ClearSaves()
        {
            // Every saved player is deleted by its ID and the backup is cleared, so tests that
            // count saves or check Continue and Load start from nothing saved.
            foreach (PlayerData saved in gameCore.db.CarregaListaPlayers())
                gameCore.db.DeletaPlayer(saved.ID);
            new BackupManager(gameCore).ClearBackup();
        }

        /// <summary>
        /// A new hero picked in the class menu, out of the character screen and into map play, on
        /// the inn door where a hero starts; the map's enemies and doors are taken away.
        /// </summary>
        private void HeroOnMap()
        {
            // NewHeroIntoPlay ends on the character screen's play button; RunUntil then taps
            // through any lore met before map play.
            NewHeroIntoPlay();
            RunUntil(GameScreenplayStatus.MapAction);
            // With no enemies nearby nothing can open the combat menu, and with no openables no
            // walk is stopped at a chest, so taps and walks go only where the test sends them.
            gameCore.enemies.Clear();
            gameCore.openables.Clear();
        }

        /// <summary>
        /// Moves the hero off the inn door onto the open floor of map 1.
        /// </summary>
        private void OntoTheFloor()
        {
            // After HeroOnMap the hero stands on the inn door; tile (13, 13) is off it, so what a
            // test puts next to the hero is not mixed up with the door.
            gameCore.player.board.SetWorldAndMapPosition(new Pair<int, int>(13, 13));
            // One frame lets the game take in the new position before the next tap or placement.
            dungeon.RunOneFrame();
        }

        /// <summary>
        /// The first tile that leads to the given map.
        /// </summary>
        private Pair<int, int> Exit(int map)
        {
            // Callers tap one tile below this result and walk, then check TransitionTo before
            // going through with TapDoor.
            return Engine.Exit(gameCore.boardManager.map, map);
        }

        /// <summary>
        /// Taps the door icon shown while the hero stands on an exit.
        /// </summary>
        private void TapDoor()
        {
            // The icon sits two tiles in from the right edge and six up from the bottom, counted
            // in 16-pixel tiles of the design screen.
            TapIcon(GameGraphic.ScreenWidth / 16 - 2, GameGraphic.ScreenHeight / 16 - 6);
        }

        /// <summary>
        /// Runs map play until the hero stands still.
        /// </summary>
        private void Walk()
        {
            // At most 600 frames; the first two always run so a tap just made has started the move
            // before Idle is checked, and the loop stops only once the hero is idle with an empty
            // target queue.
            for (int i = 0; i < 600 && (i < 2 || !gameCore.player.Idle || gameCore.player.board.target.Count > 0); i++)
                dungeon.RunOneFrame();
        }

        /// <summary>
        /// Puts an element of the board just below the hero, facing it.
        /// </summary>
        private void BelowHero(BoardElement element)
        {
            // The element goes on the hero's map, one hero-height below it: a hero at (13, 13)
            // with a Size.Y of 2 puts it at (13, 15).
            BoardElementMobile hero = gameCore.player.board;
            element.Map = hero.Map;
            element.SetWorldAndMapPosition(new Pair<int, int>(hero.worldMapPosition.X, hero.worldMapPosition.Y + hero.graphicMetadata.Size.Y));
            // The chest and combat tests tap nothing after BelowHero; they only run frames while
            // the hero faces what lies below it.
            gameCore.player.SetArrow(Movement.Down);
        }

        [Fact]
        public void StartShowsSplashTitleAndMenuWithContinueAndLoadOffWhileNothingIsSaved()
        {
            // With no saves and no backup, Continue and Load must be off at the end.
            ClearSaves();

            // A tap counts only on the screen it is made on: not on the title after the splash,
            // nor on the start menu after the inn's transition.
            Tap(300, 200);
            RunUntil(GameScreenplayStatus.Start);
            // Reaching Start alone does not show the early tap was dropped; the splash's Done flag
            // and one more frame left on Start do.
            Assert.True(Part<Splash>(dungeon, "splash").Done);
            dungeon.RunOneFrame();
            Assert.Equal(GameScreenplayStatus.Start, Status);
            // This tap, made on the title, moves on to the inn transition.
            Tap(300, 200);
            RunUntil(GameScreenplayStatus.InnTransition);
            // The point of the start menu's third entry, 86 + 2 * 64 + 32 = 246 as TapMenu counts
            // it, is tapped during the transition; the menu must still come up with nothing
            // picked.
            Tap(280, 86 + 2 * 64 + 32);
            RunUntil(GameScreenplayStatus.StartMenu);
            dungeon.RunOneFrame();
            Assert.Equal(GameScreenplayStatus.StartMenu, Status);

            // Entries are Continue, Load and new character, as TapMenu(0, 3), (1, 3) and (2, 3)
            // are used in the other tests; only the last is active.
            Assert.Equal(new[] { false, false, true }, MenuEntries().Select(m => m.Active));
        }

        [Fact]
        public void NewCharacterIsNamedColouredAndClassedThenPlaysOnMap1AndIsSaved()
        {
            // Enter jumps straight to the start menu; its third entry starts naming.
            Enter(GameScreenplayStatus.StartMenu);
            TapMenu(2, 3);
            Assert.Equal(GameScreenplayStatus.SetName, Status);
            // The two taps at (234, 24) and (484, 64) must leave the name A that the save is
            // checked for, and lead on to SetColor.
            TapButton(234, 24);
            TapButton(484, 64);
            RunUntil(GameScreenplayStatus.SetColor);
            // This point must pick the light blue the hero's graphic is checked for.
            Tap(184, 168);
            RunUntil(GameScreenplayStatus.CharacterScreen);
            // The button at (460, 260) takes the hero from the character screen into play, as in
            // NewHeroIntoPlay.
            TapButton(460, 260);
            RunUntil(GameScreenplayStatus.MapAction);

            // GetOrigin(1) gives the start tile of map 1, where a new hero must stand.
            Pair<int, int> inn = gameCore.boardManager.map.GetOrigin(1);
            Assert.Equal((1, inn.X, inn.Y), (gameCore.player.board.Map, gameCore.player.board.worldMapPosition.X, gameCore.player.board.worldMapPosition.Y));
            Assert.Equal((int)eMSXColor.lightblue, gameCore.player.board.graphicMetadata.Color);
            // The hero must be in the save list with its own ID, the typed name and the MaxHP it
            // plays with.
            Assert.Contains(gameCore.db.CarregaListaPlayers(), saved => saved.ID == gameCore.player.ID && saved.Name == "A" && saved.MaxHP == gameCore.player.MaxHP);
        }

        [Fact]
        public void LoadScreenListsTheSavedCharacterAndTheChosenOnePlays()
        {
            ClearSaves();
            // The hero is made and saved outside the driver's game, so it can only come back
            // through the saves; level 2 is set before SavePlayer so the stored record carries it.
            GameCore saved = Engine.NewHero("LOADED");
            saved.player.Level = 2;
            saved.SavePlayer();
            int id = saved.player.ID;

            Enter(GameScreenplayStatus.StartMenu);
            // The second start-menu entry opens the load screen.
            TapMenu(1, 3);
            Assert.Equal(GameScreenplayStatus.LoadScreen, Status);
            // After ClearSaves this is the only saved hero, and the tap at (96, 176) picks its
            // entry, which leads to the character screen.
            Tap(96, 176);
            RunUntil(GameScreenplayStatus.CharacterScreen);

            Assert.Equal((id, "LOADED"), (gameCore.player.ID, gameCore.player.Name));
            // A level-2 hero knows the spells of levels 1 and 2.
            Assert.Equal(new[] { "Cure" }, gameCore.player.magics.Select(m => m.Name));
        }

        [Fact]
        public void DeleteMenuDeletesTheCharacterOrKeepsIt()
        {
            ClearSaves();
            // Two heroes are saved so that deleting one leaves one behind to check.
            Engine.NewHero("FIRST");
            Engine.NewHero("SECOND");
            Enter(GameScreenplayStatus.LoadScreen);

            // The button at (470, 20) on the load screen opens the delete menu.
            TapButton(470, 20);
            RunUntil(GameScreenplayStatus.DeleteMenu);
            // The second entry keeps the player and goes back to the load screen with both saves
            // still listed.
            TapMenu(1, 2);
            RunUntil(GameScreenplayStatus.LoadScreen);
            Assert.Equal(2, gameCore.db.CarregaListaPlayers().Count);

            TapButton(470, 20);
            RunUntil(GameScreenplayStatus.DeleteMenu);
            // The picked ID is kept before confirming so the one save left can be checked against
            // it.
            int picked = gameCore.PickedPlayerID;
            // The first entry deletes and returns to the start menu; the remaining save must be
            // the other hero.
            TapMenu(0, 2);
            RunUntil(GameScreenplayStatus.StartMenu);
            Assert.NotEqual(picked, Assert.Single(gameCore.db.CarregaListaPlayers()).ID);
        }

        [Fact]
        public void ClosingTheWindowBacksTheGameUpAndContinueRestoresIt()
        {
            // As the host starts the game: the window closes once the hero walks the map.
            GameCore played = null;
            // Activity1 is started through Instrumentation, so the backup checked below comes from
            // the activity's own pause and destroy path.
            Activity1 activity = new Activity1();
            Instrumentation android = new Instrumentation();
            // GameViewSet hands over the game the activity builds; the handlers are hooked before
            // OnCreate runs it.
            activity.GameViewSet += game =>
            {
                game.Exiting += (sender, e) =>
                {
                    // Pause then destroy, in the order the host calls them when the window closes.
                    android.CallActivityOnPause(activity);
                    android.CallActivityOnDestroy(activity);
                };
                // The script steers the game through its states on each update instead of taps,
                // since no GameDriver wraps this game.
                game.Components.Add(new Script(game, () =>
                {
                    GameCore core = Part<GameCore>(game, "gameCore");
                    // On the splash it jumps to the class menu with the name KEPT, setting
                    // StatusChange as a transition into the state does.
                    if (core.screenplay.gameStatus == GameScreenplayStatus.Splash)
                    {
                        core.PickedName = "KEPT";
                        core.screenplay.gameStatus = GameScreenplayStatus.ClassMenu;
                        core.screenplay.StatusChange = true;
                    }
                    // The character screen and the lore are passed by setting their flags, so the
                    // game reaches map play unattended.
                    if (core.screenplay.gameStatus == GameScreenplayStatus.CharacterScreen)
                        Part<CharacterScreen>(game, "characterScreen").Done = true;
                    if (core.screenplay.gameStatus == GameScreenplayStatus.Lore)
                        Part<Lore>(game, "lore").Enabled = false;
                    if (core.screenplay.gameStatus == GameScreenplayStatus.MapAction)
                    {
                        // In map play the hero moves to (9, 14) and gold is dropped at (13, 13),
                        // giving the backup a position and a drop to restore; the core is kept for
                        // the comparisons before Exit closes the window.
                        core.player.board.SetWorldAndMapPosition(new Pair<int, int>(9, 14));
                        core.drops.Add(ItemFactory.GenerateGold(false, 14, 20, new Pair<int, int>(13, 13)));
                        played = core;
                        game.Exit();
                    }
                }));
            };
            // Once OnCreate returns, the backup is read through the driver's own game.
            android.CallActivityOnCreate(activity, null);
            Assert.Equal("KEPT", gameCore.db.CarregaPlayerBackup().Name);

            Enter(GameScreenplayStatus.StartMenu);
            // With a backup present, Continue is active.
            Assert.True(MenuEntries()[0].Active);
            TapMenu(0, 3);
            RunUntil(GameScreenplayStatus.MapAction);
            // Continue must put the hero back at (9, 14) on map 1, where the script left it.
            Assert.Equal(("KEPT", 1, 9, 14), (gameCore.player.Name, gameCore.player.board.Map,
                gameCore.player.board.worldMapPosition.X, gameCore.player.board.worldMapPosition.Y));
            // ID, gold and HP must match the core captured when the window closed.
            Assert.Equal((played.player.ID, played.player.Gold, played.player.HP), (gameCore.player.ID, gameCore.player.Gold, gameCore.player.HP));
            // The map comes back as it was left: its enemies, openables, the gold lying on it and the NPCs where their quests put them.
            Assert.Equal(played.enemies.Select(e => (e.Name, e.HP, e.board.worldMapPosition.X, e.board.worldMapPosition.Y)),
                gameCore.enemies.Select(e => (e.Name, e.HP, e.board.worldMapPosition.X, e.board.worldMapPosition.Y)));
            Assert.Equal(played.openables.Count, gameCore.openables.Count);
            Assert.Equal(played.drops.Select(d => (d.ID, d.Value, d.board.worldMapPosition.X, d.board.worldMapPosition.Y)),
                gameCore.drops.Select(d => (d.ID, d.Value, d.board.worldMapPosition.X, d.board.worldMapPosition.Y)));
            Assert.Equal(played.nPCs.Select(n => (n.board.Map, n.board.worldMapPosition.X, n.board.worldMapPosition.Y)),
                gameCore.nPCs.Select(n => (n.board.Map, n.board.worldMapPosition.X, n.board.worldMapPosition.Y)));
        }

        [Fact]
        public void TapMovesTheHeroByPathFindingAndTheExitLeadsIntoTheRoom()
        {
            HeroOnMap();

            // From the inn door, tile (9, 13) must be reached by a walked path.
            TapTile(9, 13);
            Walk();
            Assert.Equal((9, 13), (gameCore.player.board.worldMapPosition.X, gameCore.player.board.worldMapPosition.Y));

            Pair<int, int> door = Exit((int)MapsNome.Room);
            // The tap goes one tile below the room's first exit tile; the walk must end on a tile
            // that TransitionTo maps to the room.
            TapTile(door.X, door.Y + 1);
            Walk();
            Assert.Equal((int)MapsNome.Room, gameCore.boardManager.map.TransitionTo(gameCore.player.board.worldMapPosition));
            // The door icon starts the map-to-room transition, which RunUntil waits out until map
            // play resumes inside the room.
            TapDoor();
            RunUntil(GameScreenplayStatus.Map2RoomTransition);
            RunUntil(GameScreenplayStatus.MapAction);
            Assert.Equal((int)MapsNome.Room, gameCore.player.board.Map);
        }

        [Fact]
        public void CombatMenuCastsMagicThenAttacksTheEnemyToDeathForExperience()
        {
            HeroOnMap();
            OntoTheFloor();
            Player hero = gameCore.player;
            // MaxHP of 1000 with 10 lost leaves room to see a heal and gives a wide margin of HP
            // for the fight.
            hero.HP = hero.MaxHP = 1000;
            hero.HP -= 10;
            // The enemy is built from the metadata of the map's first enemy kind and set just
            // below the hero.
            Enemy enemy = GameContent.dEnemiesMetadata[gameCore.boardManager.map.enemies[0]].Factory();
            BelowHero(enemy.board);
            gameCore.enemies.Add(enemy);

            // Meeting the enemy must open the combat menu with Attack and Magic.
            RunUntil(GameScreenplayStatus.CombatMenu);
            Assert.Equal(new[] { "Attack", "Magic" }, MenuEntries().Select(m => m.itemName));
            int mp = hero.MP;
            // Magic casts hero.magics[0]; MP must fall by its cost and HP must rise above the 990
            // it was left at.
            TapMenu(1, 2);
            RunUntil(GameScreenplayStatus.CombatMenu);
            Assert.Equal(mp - hero.magics[0].Cost, hero.MP);
            Assert.True(hero.HP > 990);

            // Each attack waits for its sound to end, so the attacks are bounded in time, not frames.
            int xpScored = 0;
            // Only XP scores are summed, so the score shown can be matched against the XP gained.
            gameCore.ScoreLabel += e => xpScored += e.type == eScoreType.XP ? e.score : 0;
            // Attack is tapped only while the combat menu is up with entries, since between
            // attacks the state or menu differ; RunWhile's 30 seconds bound the fight.
            RunWhile(() => gameCore.enemies.Contains(enemy), () =>
            {
                if (Status == GameScreenplayStatus.CombatMenu && MenuEntries().Count > 0)
                    TapMenu(0, 2);
            });
            Assert.DoesNotContain(enemy, gameCore.enemies);
            // The hero's XP and the summed score must both be ten times the enemy's MaxHP: an
            // enemy with MaxHP 8 gives 80.
            Assert.Equal((enemy.MaxHP * 10, enemy.MaxHP * 10), (hero.XP, xpScored));
        }

        [Fact]
        public void ChestBreaksIntoGoldThatIsPickedUpAndTheLockOpensOnlyWithItsKey()
        {
            HeroOnMap();
            OntoTheFloor();
            // A chest with one hit left, drawn with the board metadata of the third openables
            // entry and typed as an openable.
            Openable chest = new Openable(OpenableType.Chest);
            chest.hits = 1;
            chest.board.graphicMetadata = GameContent.openablesMetadata[2].boardMetadata;
            chest.board.Type = BoardElementType.Openable;
            BelowHero(chest.board);
            gameCore.openables.Add(chest);
            int gold = gameCore.player.Gold;

            // Up to 2000 frames with no tap: the hero, facing the chest, must break it.
            for (int i = 0; i < 2000 && gameCore.openables.Contains(chest); i++)
                dungeon.RunOneFrame();
            Assert.DoesNotContain(chest, gameCore.openables);
            // Breaking leaves exactly one drop, which a tap on its tile and a walk pick up.
            Item drop = Assert.Single(gameCore.drops);
            TapTile(drop.board.worldMapPosition.X, drop.board.worldMapPosition.Y);
            Walk();
            Assert.Empty(gameCore.drops);
            // The drop counts either as gold added or as an item in the inventory.
            Assert.True(gameCore.player.Gold == gold + drop.Value || gameCore.player.inventory.Contains(drop));

            // A key lock from the map's openables; with hits at 1, no hit may open it in 500 tries
            // while the key is missing.
            Openable gate = OpenablesFactory.GenerateOpenables(gameCore).Find(o => o.type == OpenableType.KeyLock);
            gate.hits = 1;
            for (int i = 0; i < 500; i++)
                Assert.False(gameCore.player.Hit(gate));
            // With an item of the lock's ID in the inventory, some hit within 500 tries must open
            // it.
            gameCore.player.inventory.Add(ItemFactory.GenerateItemBase(gate.LockID, new Pair<int, int>()));
            bool opened = false;
            for (int i = 0; i < 500 && !opened; i++)
                opened = gameCore.player.Hit(gate);
            Assert.True(opened);
        }

        [Fact]
        public void TalkingToTheNpcShowsItsLoreAndMovesTheQuestOn()
        {
            HeroOnMap();
            OntoTheFloor();
            // The first quest is at step 1 once map play starts; talking must move it to 2.
            Quest quest = gameCore.quests[0];
            Assert.Equal(1, quest.Status);
            // The NPC on map 1 is moved one hero-height below the hero before its tile is tapped.
            NPC npc = gameCore.nPCs.Find(n => n.board.Map == 1);
            npc.board.SetWorldAndMapPosition(new Pair<int, int>(gameCore.player.board.worldMapPosition.X,
                gameCore.player.board.worldMapPosition.Y + gameCore.player.board.graphicMetadata.Size.Y));

            // A tap on the NPC's tile must start its lore.
            TapTile(npc.board.worldMapPosition.X, npc.board.worldMapPosition.Y);
            RunUntil(GameScreenplayStatus.Lore);

            Lore lore = Part<Lore>(dungeon, "lore");
            Assert.True(lore.Visible);
            // Each row of the lore fits in the panel's columns.
            Assert.All(gameCore.screenplay.currentLore.pages.SelectMany(p => p.outputPages).SelectMany(rows => rows),
                row => Assert.InRange(row.Trim().Length, 1, Part<int>(lore, "cols")));
            // The quest step moves on while the lore is shown; RunUntil then taps through the lore
            // back to map play.
            Assert.Equal(2, quest.Status);
            RunUntil(GameScreenplayStatus.MapAction);
        }

        [Fact]
        public void TheInnLevelsUpAndHealsFinishesTheGameAndTheShopSellsForGold()
        {
            HeroOnMap();
            Player hero = gameCore.player;
            // One XP past NextLevelXP is enough for one level, so the hero reaches level 2 at the
            // inn.
            hero.XP = hero.NextLevelXP + 1;
            hero.HP = 1;
            // HP 1, 3 gold and item 13 are set before the door icon takes the hero, still on the
            // inn door, into the inn.
            hero.Gold = 3;
            hero.inventory.Add(ItemFactory.GenerateItemBase(13, new Pair<int, int>()));
            TapDoor();
            RunUntil(GameScreenplayStatus.InnTransition);
            RunUntil(GameScreenplayStatus.CharacterScreen);
            // Item 13 finishes the game: the finish song plays, then the screen takes taps again.
            Assert.True(hero.DungeonMaster && gameCore.Finish);
            RunWhile(() => gameCore.Finish);
            Assert.False(gameCore.Finish);
            Assert.Equal(2, hero.Level);
            // Arrival heals to full.
            Assert.Equal(hero.MaxHP, hero.HP);
            hero.HP -= 5;
            // The button at (380, 260) spends all 3 gold: HP goes from MaxHP - 5 to MaxHP - 2, one
            // HP per gold here.
            TapButton(380, 260);
            Assert.Equal((0, hero.MaxHP - 2), (hero.Gold, hero.HP));

            TapButton(460, 260);
            RunUntil(GameScreenplayStatus.MapAction);
            // Map play starts again with enemies and openables, so they are cleared as in
            // HeroOnMap before walking to the shop.
            gameCore.enemies.Clear();
            gameCore.openables.Clear();
            Pair<int, int> door = Exit((int)MapsNome.Shop);
            TapTile(door.X, door.Y + 1);
            Walk();
            TapDoor();
            RunUntil(GameScreenplayStatus.Map2ShopTransition);
            RunUntil(GameScreenplayStatus.MapAction);
            hero.Gold = 1000;
            // The icon at tile (2, 4) buys the shop's first item, which must appear as the only
            // drop while gold falls by its value.
            TapIcon(2, 4);
            dungeon.RunOneFrame();
            Item bought = Assert.Single(gameCore.drops);
            Assert.Equal((1000 - gameCore.shop.inventory[0].Value, gameCore.shop.GetItemID(0)), (hero.Gold, bought.ID));
            // The bought item lies where a tap on it walks the hero there, and he picks it up.
            TapTile(bought.board.worldMapPosition.X, bought.board.worldMapPosition.Y);
            Walk();
            Assert.Contains(bought, hero.inventory);
        }

        [Fact]
        public void WorldMenuOpensFromTheSettingsIconAndUsesThePotion()
        {
            HeroOnMap();
            OntoTheFloor();
            Player hero = gameCore.player;
            // A white life potion is the only usable item, and using it must raise MaxHP.
            hero.inventory.Add(ItemFactory.GeneratePotion((int)eItem.WhiteLifePotion, new Pair<int, int>()));
            int maxHP = hero.MaxHP;

            // After walking two tiles right, the settings overlay must be shown.
            TapTile(hero.board.worldMapPosition.X + 2, hero.board.worldMapPosition.Y);
            Walk();
            Assert.Contains(gameCore.overlayManager.overlays, o => o.type == OverlayType.settings);
            // The settings icon sits two tiles in from the left and six up from the bottom.
            TapIcon(2, GameGraphic.ScreenHeight / 16 - 6);
            RunUntil(GameScreenplayStatus.WorldMenu);
            Assert.Equal(new[] { "Use Item", "Equipament", "Pick Up", "Drop", "Save" }, MenuEntries().Select(m => m.itemName));
            // Use Item with a single usable item uses it and returns to map play.
            TapMenu(0, 5);
            RunUntil(GameScreenplayStatus.MapAction);

            Assert.Empty(hero.usableItems);
            Assert.True(hero.MaxHP > maxHP);
        }

        [Fact]
        public void MusicFollowsTheStateAndPausesOnlyInMapPlay()
        {
            // The music handler's private fields are compared by reference to tell which song is
            // current.
            object music = Part<MusicHandler>(dungeon, "musicHandler");
            Func<string> song = () => Part<SoundEffect>(music, "currentSong") == Part<SoundEffect>(music, "songTitle") ? "title"
                : Part<SoundEffect>(music, "currentSong") == Part<SoundEffect>(music, "songMap") ? "map" : "other";
            Func<SoundState> state = () => Part<SoundEffectInstance>(music, "current").State;

            Enter(GameScreenplayStatus.StartMenu);
            Assert.Equal("title", song());
            // On the start menu PauseMusic must leave the title song playing.
            dungeon.PauseMusic();
            Assert.Equal(SoundState.Playing, state());

            HeroOnMap();
            Assert.Equal("map", song());
            // In map play PauseMusic pauses it and ResumeMusic plays it again.
            dungeon.PauseMusic();
            Assert.Equal(SoundState.Paused, state());
            dungeon.ResumeMusic();
            Assert.Equal(SoundState.Playing, state());
        }

        [Fact]
        public void CombatMenuOffersMagicOnlyWhileASpellIsAffordable()
        {
            HeroOnMap();
            Player hero = gameCore.player;

            // One MP short of the cheapest spell, so no spell is affordable.
            hero.MP = hero.magics.Min(m => m.Cost) - 1;
            Enter(GameScreenplayStatus.CombatMenu);
            Assert.Equal(new[] { "Attack" }, MenuEntries().Select(m => m.itemName));

            // With no spells at all the menu must also lack Magic; Enter passes through map play
            // first so the combat menu is set up afresh.
            hero.magics.Clear();
            Enter(GameScreenplayStatus.MapAction);
            Enter(GameScreenplayStatus.CombatMenu);
            Assert.Equal(new[] { "Attack" }, MenuEntries().Select(m => m.itemName));
        }

        [Fact]
        public void WorldMenuSavesPicksUpTheChosenDropLeavesSaveOutOfRoomsAndShopsAndGoesBackToTheMapFromAnEmptyList()
        {
            HeroOnMap();
            OntoTheFloor();
            Player hero = gameCore.player;

            // Gold 77 is set just before the fifth entry, Save, so the stored record can be
            // checked to carry it.
            hero.Gold = 77;
            Enter(GameScreenplayStatus.WorldMenu);
            TapMenu(4, 5);
            RunUntil(GameScreenplayStatus.MapAction);
            Assert.Equal(77, gameCore.db.CarregaPlayer(hero.ID).Item1.Gold);

            Enter(GameScreenplayStatus.WorldMenu);
            // With nothing usable, Use Item returns to map play within TapMenu's frames.
            TapMenu(0, 5);
            Assert.Equal(GameScreenplayStatus.MapAction, Status);

            // Keys are not dropped, so with only a key there is nothing to drop.
            hero.inventory.Add(ItemFactory.GenerateItemBase(1, new Pair<int, int>()));
            // Drop is the fourth entry; the key stays with the hero.
            Enter(GameScreenplayStatus.WorldMenu);
            TapMenu(3, 5);
            Assert.Equal(GameScreenplayStatus.MapAction, Status);
            Assert.Single(hero.keys);

            // Pick Up takes the chosen drop, wherever it lies.
            Item gold = ItemFactory.GenerateGold(false, 14, 1, new Pair<int, int>(2, 2));
            // The gold and the potion lie at (2, 2) and (2, 6), away from the hero on (13, 13).
            Item potion = ItemFactory.GeneratePotion((int)eItem.GreenLifePotion, new Pair<int, int>(2, 6));
            gameCore.drops.AddRange(new[] { gold, potion });
            Enter(GameScreenplayStatus.WorldMenu);
            // Pick Up opens a two-entry list of the drops; its second entry must be the potion.
            TapMenu(2, 5);
            TapMenu(1, 2);
            RunUntil(GameScreenplayStatus.MapAction);
            Assert.Contains(potion, hero.inventory);
            Assert.Equal(new[] { gold }, gameCore.drops);

            // Moving the hero's map into a room is enough for the menu to drop Save.
            hero.board.Map = (int)MapsNome.Room;
            Enter(GameScreenplayStatus.WorldMenu);
            Assert.Equal(new[] { "Use Item", "Equipament", "Pick Up", "Drop" }, MenuEntries().Select(m => m.itemName));
        }

        [Fact]
        public void NarratorLoreShowsOnceForItsQuestStepAndOtherwiseMapPlayGoesOn()
        {
            HeroOnMap();
            Quest quest = gameCore.quests[0];
            Lore lore = Part<Lore>(dungeon, "lore");

            // At step 0, QuestCheckMap must show the narrator's lore at once and move the quest to
            // step 1.
            quest.Status = 0;
            Enter(GameScreenplayStatus.QuestCheckMap);
            Assert.Equal(GameScreenplayStatus.TalkNarrator, Status);
            Assert.True(lore.Enabled);
            Assert.Equal(1, quest.Status);
            // RunUntil taps the lore to its end.
            RunUntil(GameScreenplayStatus.MapAction);

            // A second check at step 1 has no lore to show, so one frame returns to map play.
            Enter(GameScreenplayStatus.QuestCheckMap);
            Assert.Null(gameCore.screenplay.currentLore);
            Assert.False(lore.Enabled);
            dungeon.RunOneFrame();
            Assert.Equal(GameScreenplayStatus.MapAction, Status);
        }

        [Fact]
        public void APauseBacksUpOnlyDuringPlay()
        {
            // BackupGame is private and is called by reflection.
            MethodInfo backupGame = typeof(Dungeon).GetMethod("BackupGame", BindingFlags.NonPublic | BindingFlags.Instance);
            HeroOnMap();
            // The backup is cleared so any backup found below comes from these calls.
            new BackupManager(gameCore).ClearBackup();

            Enter(GameScreenplayStatus.StartMenu);
            // On the start menu no backup is written.
            backupGame.Invoke(dungeon, null);
            Assert.Null(gameCore.db.CarregaPlayerBackup());

            // Status is set with no frame run, so the backup sees MapAction together with the
            // extra potion drop.
            gameCore.screenplay.gameStatus = GameScreenplayStatus.MapAction;
            gameCore.drops.Add(ItemFactory.GeneratePotion((int)eItem.GreenLifePotion, new Pair<int, int>(2, 6)));
            backupGame.Invoke(dungeon, null);
            // In play the backup holds the player.
            Assert.Equal(gameCore.player.ID, gameCore.db.CarregaPlayerBackup().ID);
            // A potion is usable and not worn.
            ItemBackupData potion = gameCore.db.CarregaItemBackup().Single(i => i.ItemID == (int)eItem.GreenLifePotion);
            Assert.Equal((true, false), (potion.TypeIsUsable, potion.TypeIsEquip));
        }

        /// <summary>
        /// Runs an action on every frame of a running game.
        /// </summary>
        private class Script : GameComponent
        {
            private readonly Action action;

            public Script(Game game, Action action) : base(game)
            {
                this.action = action;
            }

            /// <summary>
            /// Added to the game's Components, so this runs on every update of the game.
            /// </summary>
            public override void Update(GameTime gameTime)
            {
                action();
            }
        }
    }
    /// <summary>
    /// The rules the inn and the pick-up rest on, through GameCore and its screenplay.
    /// </summary>
    public class GameRuleTests
    {
        [Fact]
        public void InnArrivalRevivesTheDeadFromTheSaveAndLevelsTheLivingUpToTheTop()
        {
            // A hero on map play with no Dungeon; Engine.Frame advances it one step.
            GameCore gameCore = Engine.NewHeroOnMap("INNKEPT");
            Player hero = gameCore.player;
            // Gold 12 and the huge XP are saved; Gold 99 is not, so a reload shows up as gold 12.
            hero.Gold = 12;
            hero.XP = 1000000;
            gameCore.SavePlayer();
            hero.Gold = 99;

            // Losing all HP during Attack sends the next frame to InnArrival with the saved gold,
            // HP 1, level 1 and the death sound flag.
            hero.InflictedDamage(hero.HP);
            gameCore.screenplay.gameStatus = GameScreenplayStatus.Attack;
            Engine.Frame(gameCore);
            Assert.Equal(GameScreenplayStatus.InnArrival, gameCore.screenplay.gameStatus);
            Assert.Equal((1, 12, 1), (hero.HP, hero.Gold, hero.Level));
            Assert.True(gameCore.playDeath);
            Assert.Equal(new[] { "Cure" }, hero.magics.Select(m => m.Name));

            // A second arrival from Attack with Alive cleared raises the hero to the class's top
            // level, its largest LevelMetadataID, both in memory and in the save.
            gameCore.screenplay.gameStatus = GameScreenplayStatus.Attack;
            hero.Alive = false;
            Engine.Frame(gameCore);
            int top = GameContent.classes[hero.ClassID].levels.Max(l => l.LevelMetadataID);
            Assert.Equal(top, hero.Level);
            Assert.Equal(top, gameCore.db.CarregaPlayer(hero.ID).Item1.Level);
            Assert.False(hero.DungeonMaster);

            // With item 13 in the inventory, the next arrival sets DungeonMaster and Finish.
            hero.inventory.Add(ItemFactory.GenerateItemBase(13, new Pair<int, int>()));
            gameCore.screenplay.gameStatus = GameScreenplayStatus.Attack;
            Engine.Frame(gameCore);
            Assert.True(hero.DungeonMaster && gameCore.Finish);
        }

        [Fact]
        public void RoomAndShopDoorsSoundTheWayInAndOut()
        {
            GameCore gameCore = Engine.NewHeroOnMap("DOORMAN");
            // Each inside map is entered from its exit on map 1 and left again, each way raising
            // its own sound flag.
            foreach (MapsNome inside in new[] { MapsNome.Room, MapsNome.Shop })
            {
                gameCore.player.board.SetWorldAndMapPosition(Engine.Exit(gameCore.boardManager.map, (int)inside));
                Engine.ThroughTheDoor(gameCore);
                Assert.Equal(((int)inside, true, false), (gameCore.player.board.Map, gameCore.playEnter, gameCore.playExit));
                // The test clears each flag and runs a frame between crossings, so each assert
                // sees only the flag of its own crossing.
                gameCore.playEnter = false;
                Engine.Frame(gameCore);
                Engine.ThroughTheDoor(gameCore);
                Assert.Equal((1, false, true), (gameCore.player.board.Map, gameCore.playEnter, gameCore.playExit));
                gameCore.playExit = false;
                Engine.Frame(gameCore);
            }
        }

        [Fact]
        public void PickingUpTakesGoldAsScoreAKeyOnceAndNoTenthItem()
        {
            GameCore gameCore = Engine.NewHeroOnMap("PICKER");
            Player hero = gameCore.player;
            Pair<int, int> here = hero.board.worldMapPosition;
            int scored = 0;
            // Only gold scores are summed.
            gameCore.ScoreLabel += e => scored += e.type == eScoreType.Gold ? e.score : 0;
            // Each pick-up starts from a single drop under the hero, and its surroundings are
            // updated before Collect.
            Action<Item> pickUp = item =>
            {
                gameCore.drops.Clear();
                gameCore.drops.Add(item);
                gameCore.UpdatePlayerSurroundings();
                gameCore.Collect();
            };

            int gold = hero.Gold;
            Item coins = ItemFactory.GenerateGold(false, 14, 1, here);
            pickUp(coins);
            // Gold goes to Gold and the score, not to the inventory.
            Assert.Equal((gold + coins.Value, coins.Value), (hero.Gold, scored));
            Assert.Empty(hero.inventory);

            // A second copy of key 1 is refused and stays as the only drop.
            pickUp(ItemFactory.GenerateItemBase(1, here));
            pickUp(ItemFactory.GenerateItemBase(1, here));
            Assert.Single(hero.keys);
            Assert.Single(gameCore.drops);

            // Potions fill items up to MAXITEMS; one more is left lying.
            while (hero.items.Count < Player.MAXITEMS)
                pickUp(ItemFactory.GeneratePotion((int)eItem.GreenLifePotion, here));
            pickUp(ItemFactory.GeneratePotion((int)eItem.GreenLifePotion, here));
            Assert.Equal(Player.MAXITEMS, hero.items.Count);
            Assert.Single(gameCore.drops);
        }
    }
}
