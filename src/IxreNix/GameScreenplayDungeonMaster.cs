/*
 * Drives the main game as a state machine. FSMTransitions takes eleven positional inputs, lets the
 * current gameStatus pick at most one next state, and on a change runs FSMStateActions, which does
 * that state's entry work on GameCore. Map play centres on MapAction, where TransitionMapAction
 * turns released overlay buttons, the cell in front of the player and map exits into combat, talk,
 * menus, shop actions or map transitions. A one-shot timer runs beside the machine and, while
 * gameStatus is MapAction, lets rings restore HP and MP; entering Attack pushes its next tick
 * back.
 */
namespace IxreNix
{
	public class GameScreenplayDungeonMaster : GameScreenplay
	{
		/// <summary>
		/// One-shot timer (AutoReset false) that the tick handler restarts at its end, so ticks
		/// never overlap; Elapsed runs on a thread-pool thread, not on the caller of
		/// FSMTransitions.
		/// </summary>
		System.Timers.Timer ringTimer;
		/// <summary>
		/// Milliseconds between ring ticks outside combat; the combat value delays the first tick
		/// after an attack.
		/// </summary>
		private const int RINGINTERVALNONCOMBAT = 750;
		private const int RINGINTERVALCOMBAT = 5000;

		public GameScreenplayDungeonMaster(GameCore gameCore) : base(gameCore)
		{       
			ringTimer = new System.Timers.Timer();
			ringTimer.Interval = RINGINTERVALNONCOMBAT;
			ringTimer.Elapsed += new System.Timers.ElapsedEventHandler(timer_Elapsed);
			ringTimer.AutoReset = false;

			// Start sets Enabled back to true, so the first tick comes 750 ms after construction.
			ringTimer.Enabled = false;
			ringTimer.Start();
		}

		/// <summary>
		/// Regeneration tick: with the RedRing or ElisRing a hurt player regains some HP, and with
		/// the PurpleRing or ElisRing some MP. In any state other than MapAction, combat states
		/// included, it only reschedules itself.
		/// </summary>
		void timer_Elapsed(object source, System.Timers.ElapsedEventArgs e)
		{
			ringTimer.Stop();
			if (gameStatus == GameScreenplayStatus.MapAction)
			{
				if (gameCore.player.HP < gameCore.player.MaxHP)
				{ 
					if (gameCore.player.items.Exists(l => l.ID == (int)eItem.RedRing || l.ID == (int)eItem.ElisRing))
					{ 
						// Dice.d4()-1 gives 0 to 3 per tick; the HP setter keeps HP at or below
						// MaxHP.
						gameCore.player.HP += Dice.d4()-1;
					}
				}
				if (gameCore.player.MP < gameCore.player.MaxMP)
				{
					if (gameCore.player.items.Exists(l => l.ID == (int)eItem.PurpleRing || l.ID == (int)eItem.ElisRing))
					{
						gameCore.player.MP += Dice.d4()-1;
					}

				}
			}
			// The next tick is always put back to 750 ms, so the 5000 ms set on entering Attack
			// lasts a single tick.
			ringTimer.Interval = RINGINTERVALNONCOMBAT;
			ringTimer.Start();

		}

		/// <summary>
		/// Parameters are read by position and unboxed: ints at 0 and 8, bools elsewhere. All
		/// eleven must be present with exactly these types, or the index or cast throws before any
		/// state changes.
		/// </summary>
		public override void FSMTransitions(params object[] parameters)
		{
			int itemMenu = (int)parameters[0];
			bool lore = (bool)parameters[1];
			bool transitionStarted = (bool)parameters[2];
			bool splashDone = (bool)parameters[3];
			bool skip = (bool)parameters[4];
			bool nameDone = (bool)parameters[5];
			bool continueGame = (bool)parameters[6];
			bool quit = (bool)parameters[7];
			int pickedColor = (int)parameters[8];
			bool loadDone = (bool)parameters[9];
			bool loadDelete = (bool)parameters[10];

			// Stored before the switch because TransitionWorldMenu and the entry actions read the
			// menu choice from menuStatus.
			menuStatus = itemMenu;
			GameScreenplayStatus status = gameStatus;
			switch (gameStatus)
			{

				case GameScreenplayStatus.Splash:
					if (splashDone)
					{
						gameStatus = GameScreenplayStatus.Start;
					}
					break;
				case GameScreenplayStatus.Init:
					gameStatus = GameScreenplayStatus.Splash;
					break;
				case GameScreenplayStatus.Start:
					if (skip)
					{
						gameStatus = GameScreenplayStatus.InnArrival;
					}
					break;
				case GameScreenplayStatus.InnArrival:
					gameStatus = GameScreenplayStatus.InnTransition;
					break;
				case GameScreenplayStatus.InnTransition:
					if (!transitionStarted)
					{
						gameStatus = GameScreenplayStatus.InnTransitionEnd;
					}
					break;
				case GameScreenplayStatus.InnTransitionEnd:
					// The Init action sets the name to null, so a fresh start goes to the start
					// menu, while a player who already has a name returns to the character screen.
					if (gameCore.player.Name == null)
					{
						gameStatus = GameScreenplayStatus.StartMenu;
					}
					else
					{
						gameStatus = GameScreenplayStatus.CharacterScreen;
					}

					break;
				case GameScreenplayStatus.StartMenu:
					// No continues from the backup, Yes opens the load screen and Two starts a new
					// character; any other choice leaves the state unchanged.
					switch (itemMenu)
					{
						case (int)GameMenuStatus.No:
							gameStatus = GameScreenplayStatus.ContinueGame;
							break;
						case (int)GameMenuStatus.Yes:
							gameStatus = GameScreenplayStatus.LoadScreen;
							break;
						case (int)GameMenuStatus.Two:
							gameStatus = GameScreenplayStatus.SetName;
							break;
					}
					break;
				case GameScreenplayStatus.ContinueGame:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.SetName:
					if (nameDone)
					{
						gameStatus = GameScreenplayStatus.SetColor;
					}
					break;
				case GameScreenplayStatus.SetColor:
					// A nonzero colour is the signal that a colour has been picked.
					if (pickedColor != 0)
					{
						gameStatus = GameScreenplayStatus.ClassMenu;
					}
					break;
				case GameScreenplayStatus.ClassMenu:
					if (itemMenu != (int)GameMenuStatus.Cancel)
					{
						gameStatus = GameScreenplayStatus.Class;
					}
					break;
				case GameScreenplayStatus.Class:
					gameStatus = GameScreenplayStatus.CharacterScreen;
					break;
				case GameScreenplayStatus.LoadScreen:
					// The load screen is done: with its delete button it opens delete, else it loads.
					if (loadDone)
					{
						if (loadDelete)
						{
							gameStatus = GameScreenplayStatus.DeleteMenu;
						}
						else
						{
							gameStatus = GameScreenplayStatus.LoadGame;
						}
					}
					break;
				// No confirms the delete and Yes goes back to the load screen; at most one of the
				// two checks can match.
				case GameScreenplayStatus.DeleteMenu:
					if (itemMenu == (int)GameMenuStatus.No)
					{
						gameStatus = GameScreenplayStatus.DeleteConfirm;
					}
					if (itemMenu == (int)GameMenuStatus.Yes)
					{
						gameStatus = GameScreenplayStatus.LoadScreen;
					}
					break;
				case GameScreenplayStatus.DeleteConfirm:
					gameStatus = GameScreenplayStatus.StartMenu;
					break;
				// Quit saves and returns to Init, whose action clears the picks. Continue saves,
				// revives the player, puts it on map 1 and starts that map before the map
				// transition begins.
				case GameScreenplayStatus.CharacterScreen:
					if (quit)
					{
						gameCore.SavePlayer();
						gameStatus = GameScreenplayStatus.Init;
					}
					else if (continueGame)
					{
						gameCore.SavePlayer();
						gameCore.player.Alive = true;
						gameCore.player.board.PreviousMap = 1;
						gameCore.player.board.Map = 1;
						gameCore.startMap.StartMap();
						gameStatus = GameScreenplayStatus.MapTransition;
					}
					break;
				case GameScreenplayStatus.LoadGame:
					gameStatus = GameScreenplayStatus.CharacterScreen;
					break;
				case GameScreenplayStatus.InitGame:
					gameStatus = GameScreenplayStatus.TalkNarrator;
					break;
				// currentLore starts as an empty LoreContent, so this goes to Lore unless
				// something has set it to null.
				case GameScreenplayStatus.TalkNarrator:
					if (currentLore != null)
					{
						gameStatus = GameScreenplayStatus.Lore;
					}
					else
					{
						gameStatus = GameScreenplayStatus.MapAction;
					}         
					break;
				case GameScreenplayStatus.Lore:
					if (!lore)
					{
						gameStatus = GameScreenplayStatus.MapAction;
					}
					break;
				case GameScreenplayStatus.MapAction:
				TransitionMapAction();               
				break;
				case GameScreenplayStatus.AmuletCast:
					gameStatus = GameScreenplayStatus.MapTransition;
					break;
				// A map change steps through MapTransition (GameCore.MapTransition), Middle1
				// (backup), Middle2 (waits until transitionStarted is false) and End, then runs a
				// quest check and the narrator.
				case GameScreenplayStatus.MapTransition:
					gameStatus = GameScreenplayStatus.MapTransitionMiddle1;
					break;
				case GameScreenplayStatus.MapTransitionMiddle1:
					gameStatus = GameScreenplayStatus.MapTransitionMiddle2;
					break;
				case GameScreenplayStatus.MapTransitionMiddle2:
					if (!transitionStarted)
					{
						gameStatus = GameScreenplayStatus.MapTransitionEnd;
					}
					break;
				case GameScreenplayStatus.MapTransitionEnd:
					gameStatus = GameScreenplayStatus.QuestCheckMap;
					break;
				case GameScreenplayStatus.Map2RoomTransition:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.Map2ShopTransition:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.Room2MapTransition:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.Shop2MapTransition:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				// Back keeps the world menu open; other choices go through TransitionWorldMenu,
				// which also keeps it open for unlisted values.
				case GameScreenplayStatus.WorldMenu:
					if (itemMenu != (int)GameMenuStatus.Back)
					{
						TransitionWorldMenu();
					}
					break;
				case GameScreenplayStatus.EquipMenu:
					if (itemMenu != (int)GameMenuStatus.Back)
					{
						gameStatus = GameScreenplayStatus.Equip;
					}
					break;
				case GameScreenplayStatus.UseItemMenu:
					if (itemMenu != (int)GameMenuStatus.Back)
					{
						gameStatus = GameScreenplayStatus.UseItem;
					}
					break;
				case GameScreenplayStatus.PickUpMenu:
					if (itemMenu != (int)GameMenuStatus.Back)
					{
						gameStatus = GameScreenplayStatus.PickUp;
					}
					break;
				case GameScreenplayStatus.DropItemMenu:
					if (itemMenu != (int)GameMenuStatus.Back)
					{
						gameStatus = GameScreenplayStatus.DropItem;
					}
					break;
				case GameScreenplayStatus.Equip:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.UseItem:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.PickUp:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.DropItem:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.QuestCheckMap:
					gameStatus = GameScreenplayStatus.TalkNarrator;
					break;
				// Yes opens the magic menu, Cancel stays in the combat menu, and any other choice
				// attacks.
				case GameScreenplayStatus.CombatMenu:
					if (itemMenu == (int)GameMenuStatus.Yes)
					{
						gameStatus = GameScreenplayStatus.MagicMenu;
					}
					else if (itemMenu != (int)GameMenuStatus.Cancel)
					{
						gameStatus = GameScreenplayStatus.Attack;
					}
					break;
				case GameScreenplayStatus.QuestCheckCombat:
					gameStatus = GameScreenplayStatus.TalkNarrator;
					break;
				// Combat.Attack has already run on entry. A dead player goes to the inn, a foe
				// still in front leads to AttackResolve, and an empty front cell ends the fight
				// with a quest check.
				case GameScreenplayStatus.Attack:
					if (!gameCore.player.Alive)
					{
						gameStatus = GameScreenplayStatus.InnArrival;
					}
					else if ((gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Enemy) ||
						(gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Boss))
					{
						gameStatus = GameScreenplayStatus.AttackResolve;
					}
					else
					{
						gameStatus = GameScreenplayStatus.QuestCheckCombat;
					}
					break;
				case GameScreenplayStatus.AttackResolve:
					if (!gameCore.IsPlayingSound)
					{
						gameStatus = GameScreenplayStatus.MapAction;
					}
					break;
				case GameScreenplayStatus.MagicMenu:
					if (itemMenu != (int)GameMenuStatus.Back)
					{
						gameStatus = GameScreenplayStatus.Magic;
					}
					break;
				// After a spell, a foe still in front reopens the combat menu; otherwise the fight
				// ends with a quest check.
				case GameScreenplayStatus.Magic:
					if ((gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Enemy) ||
						(gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Boss))
					{
						gameStatus = GameScreenplayStatus.CombatMenu;
					}
					else
					{
						gameStatus = GameScreenplayStatus.QuestCheckCombat;
					}
					break;
				case GameScreenplayStatus.Save:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.TalkNPC:
					gameStatus = GameScreenplayStatus.Lore;
					break;
			}
			// Entry actions run only on a real change, so staying in a state never repeats them.
			if (gameStatus != status)
			{
				StatusChange = true;
				FSMStateActions();
			}
		}

		/// <summary>
		/// Handles one MapAction step in priority order after gameCore.Collect(): combat if no exit
		/// lies under the player, then NPC talk, then released overlay buttons, and last the shop,
		/// an openable, an overlay refresh or an amulet cast. Each branch that changes state or
		/// handles a button returns at once, so one call acts on one thing.
		/// </summary>
		private void TransitionMapAction()
		{
			gameCore.Collect();
			if (gameCore.player.InMovement)
			{
				gameCore.overlayManager.RemoveViews();
			}

			// TransitionTo returns -1 when the player's world position leads nowhere; only then
			// can a foe in front start combat.
			if (gameCore.boardManager.map.TransitionTo(gameCore.player.board.worldMapPosition) == -1)
			{
				if ((gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Enemy) ||
						(gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Boss))
				{
					gameStatus = GameScreenplayStatus.CombatMenu;
					return;
				}
			}
			// In Act1, facing an NPC with targets set starts talk only when CheckTargetSurrounding
			// agrees; if it does not, nothing more happens on this call, because the overlay
			// handling sits in the else.
			if (gameCore.player.Act1 && gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.NPC && gameCore.player.board.target.Count > 0)
			{
				if (gameCore.boardManager.CheckTargetSurrounding(BoardElementType.NPC))
				{ 
					gameStatus = GameScreenplayStatus.TalkNPC;
					return;
				}
			}
			else
			{
				// RemoveAll both drops the released (inactive) buttons of a type and reports how
				// many there were, so each release is consumed once. Door comes first and hands
				// off to the exit logic.
				if (gameCore.overlayManager.overlays.RemoveAll(l => l.type == OverlayType.door && !l.Active)>0)
				{
					TransitionMapActionHandler();
					return;
				}
				if (gameCore.overlayManager.overlays.RemoveAll(l => l.type == OverlayType.data && !l.Active) > 0)
				{
					// Data, use and drop open their views and then clear every overlay, so other
					// pending presses are discarded.
					gameCore.overlayManager.ViewData();
					gameCore.overlayManager.overlays.Clear();					
					return;
				}
				if (gameCore.overlayManager.overlays.RemoveAll(l => l.type == OverlayType.use && !l.Active) > 0)
				{
					gameCore.overlayManager.ViewUse();
					gameCore.overlayManager.overlays.Clear();
					return;
				}
				if (gameCore.overlayManager.overlays.RemoveAll(l => l.type == OverlayType.drop && !l.Active) > 0)
				{
					gameCore.overlayManager.ViewDrop();
					gameCore.overlayManager.overlays.Clear();
					return;
				}
				if (gameCore.overlayManager.overlays.RemoveAll(l => l.type == OverlayType.settings && !l.Active) > 0)
				{
					gameCore.overlayManager.overlays.Clear();
					gameStatus = GameScreenplayStatus.WorldMenu;
					return;
				}

				// In the shop, right steps the selection and buy purchases it; an unsuccessful buy
				// falls through with no further action.
				if (gameCore.player.board.Map == (int)MapsNome.Shop)
				{
					if (gameCore.overlayManager.overlays.RemoveAll(l => l.type == OverlayType.right && !l.Active) > 0)
					{
						gameCore.SelectedShopItem++;
						// Wraps past the last item: with 3 items, index 2 becomes 3 and is reset
						// to 0.
						if (gameCore.SelectedShopItem > gameCore.shop.inventory.Count - 1)
						{
							gameCore.SelectedShopItem = 0; 
						}
					}
					if (gameCore.overlayManager.overlays.RemoveAll(l => l.type == OverlayType.buy && !l.Active) > 0)
					{
						Item buyItem = gameCore.player.Buy(gameCore.SelectedShopItem, gameCore.shop);
						if (buyItem != null)
						{
							// A bought item goes into drops, which the pick-up menu offers.
							gameCore.drops.Add(buyItem);
							return;
						}
					}
					else if (gameCore.player.Act2)
					{
						gameCore.overlayManager.GenerateOverlay();
					}
					else if (gameCore.player.AmuletIDCast != -1)
					{
						gameStatus = GameScreenplayStatus.AmuletCast;
					}
				}
				else if (gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Openable)
				{
					gameCore.ResolveSurroundings();
				}
				else if (gameCore.player.Act2)
				{
					gameCore.overlayManager.GenerateOverlay();
				}
				else if (gameCore.player.AmuletIDCast != -1)
				{
					gameStatus = GameScreenplayStatus.AmuletCast;
				}
			}
		}
		/// <summary>
		/// Picks the transition for a released door from its destination. Room and Shop are checked
		/// first, so entering either always counts as map-to-room or map-to-shop, even from that
		/// same map. Leaving a room or shop for another map has its own state. A destination equal
		/// to the current map sends the player to the inn, and -1 leaves MapAction unchanged.
		/// </summary>
		private void TransitionMapActionHandler()
		{
			int map = gameCore.boardManager.map.TransitionTo(gameCore.player.board.worldMapPosition);
			if (map == (int)MapsNome.Room)
			{
				gameStatus = GameScreenplayStatus.Map2RoomTransition;
				return;
			}
			else if (map == (int)MapsNome.Shop)
			{
				gameStatus = GameScreenplayStatus.Map2ShopTransition;
				return;
			}
			else if ((map != -1) && (map != gameCore.player.board.Map))
			{
				if (gameCore.player.board.Map == (int)MapsNome.Room)
				{
					gameStatus = GameScreenplayStatus.Room2MapTransition;
					return;
				}
				else if (gameCore.player.board.Map == (int)MapsNome.Shop)
				{
					gameStatus = GameScreenplayStatus.Shop2MapTransition;
					return;
				}
				else
				{
					gameStatus = GameScreenplayStatus.MapTransition;
					return;
				}
			}
			else if (map == gameCore.player.board.Map)
			{
				gameStatus = GameScreenplayStatus.InnArrival;
			}

		}
		/// <summary>
		/// Opens a submenu only when it has entries: usable items, equipment, drops or carried
		/// items; otherwise it returns to map play. Three saves.
		/// </summary>
		void TransitionWorldMenu()
		{
			switch (menuStatus)
			{
				case (int)GameMenuStatus.No:
					if (gameCore.player.inventory.FindAll(i => i.itemType.IsUsable).Count > 0)
					{
						gameStatus = GameScreenplayStatus.UseItemMenu;
					}
					else
					{
						gameStatus = GameScreenplayStatus.MapAction;
					}
					break;
				case (int)GameMenuStatus.Yes:
					if (gameCore.player.inventory.FindAll(i => i.itemType.IsEquip).Count > 0)
					{
						gameStatus = GameScreenplayStatus.EquipMenu;
					}
					else
					{
						gameStatus = GameScreenplayStatus.MapAction;
					}
					break;
				case (int)GameMenuStatus.Two:
					if (gameCore.drops.Count > 0)
					{
						gameStatus = GameScreenplayStatus.PickUpMenu;
					}
					else
					{
						gameStatus = GameScreenplayStatus.MapAction;
					}
					break;
				case (int)GameMenuStatus.Character:
					if (gameCore.player.items.Count > 0)
					{
						gameStatus = GameScreenplayStatus.DropItemMenu;
					}
					else
					{
						gameStatus = GameScreenplayStatus.MapAction;
					}
					break;
				case (int)GameMenuStatus.Three:
					gameStatus = GameScreenplayStatus.Save;
					break;
			}
		}

		/// <summary>
		/// Entry actions for the state just reached; they run once per change, after gameStatus has
		/// been updated.
		/// </summary>
		private void FSMStateActions()
		{
			switch (gameStatus)
			{
				// Clears every pick so the next InnTransitionEnd sees a null name and opens the
				// start menu.
				case GameScreenplayStatus.Init:
					gameCore.PickedPlayerID = 0;
					gameCore.PickedName = "";
					gameCore.PickedColor = 0;
					gameCore.player.Name = null;
					break;

				case GameScreenplayStatus.ContinueGame:
					BackupManager restoreContinue = new BackupManager(gameCore);
					restoreContinue.RestoreGame();
					break;
				// Inn arrival with a named player clears the backup. A player at 0 HP is reloaded
				// from its save, flagged with playDeath and left at 1 HP; the break skips
				// level-ups and the save.
				case GameScreenplayStatus.InnArrival:
					if (gameCore.player.Name != null)
					{
						BackupManager backup = new BackupManager(gameCore);
						backup.ClearBackup();
						if (gameCore.player.HP == 0)
						{
							gameCore.playDeath = true;
							gameCore.LoadGame(gameCore.player.ID);
							gameCore.player.HP = 1;
							break;
						}
						else
						{
							// Levels up while XP is strictly above the threshold; LevelUp returns
							// true at the cap, and a level above 8 never enters the loop. Example:
							// level 3, XP 250, NextLevelXP 200 calls LevelUp, then checks XP again
							// against the new threshold.
							bool maxLevel = gameCore.player.Level > 8;
							while ((gameCore.player.XP > gameCore.player.NextLevelXP) && !maxLevel)
							{
								maxLevel = gameCore.player.LevelUp();
							}
						}

						// Owning the ElisRing marks the player as DungeonMaster and sets Finish,
						// once only, before the save.
						if (!gameCore.player.DungeonMaster)
						{
							if (gameCore.player.items.Exists(l => l.ID == (int)eItem.ElisRing))
							{
								gameCore.player.DungeonMaster = gameCore.Finish = true;
							}
						}
						gameCore.SavePlayer();
					}

					break;
				// menuStatus here is the class menu choice stored by FSMTransitions.
				case GameScreenplayStatus.Class:
					gameCore.StartGame(menuStatus);
					break;
				case GameScreenplayStatus.CharacterScreen:
					// The finish has reached the character screen: the game plays its song and
					// then clears both flags.
					gameCore.Finish2 = gameCore.Finish;
					break;
				case GameScreenplayStatus.LoadGame:
					gameCore.LoadGame(gameCore.PickedPlayerID);
					break;
				case GameScreenplayStatus.QuestCheckMap:
					gameCore.QuestCheckMap();
					break;
				case GameScreenplayStatus.QuestCheckCombat:
					gameCore.QuestCheckCombat();
					break;
				case GameScreenplayStatus.TalkNarrator:
					gameCore.TalkNarratorAndQuestCheck();
					break;
				case GameScreenplayStatus.MapTransition:
					gameCore.MapTransition();
					break;
				// The backup is taken mid-transition, after GameCore.MapTransition has run on
				// entry to MapTransition.
				case GameScreenplayStatus.MapTransitionMiddle1:
					BackupManager backupMap = new BackupManager(gameCore);
					backupMap.BackupGame();
					break;
				case GameScreenplayStatus.Room2MapTransition:
					gameCore.MapTransition();
					break;
				case GameScreenplayStatus.Shop2MapTransition:
					gameCore.MapTransition();
					break;
				case GameScreenplayStatus.Map2RoomTransition:
					gameCore.SetLocationRoom();
					break;
				case GameScreenplayStatus.Map2ShopTransition:
					gameCore.SetLocationShop();
					break;
				case GameScreenplayStatus.TalkNPC:
					gameCore.TalkNPCAndQuestCheck();
					break;
				case GameScreenplayStatus.UseItem:  //activates when comes from UseItem menu
					gameCore.player.UseItem(menuStatus);
					break;
				case GameScreenplayStatus.DropItem: //activates when comes from DropItem menu
					gameCore.DropItem(menuStatus);
					break;
				case GameScreenplayStatus.PickUp: //activates when comes from PickUp menu
					gameCore.Collect(menuStatus);
					break;
				case GameScreenplayStatus.Save:
					gameCore.SavePlayer();
					break;
				// Entering combat clears the targets and turns the player to face the foe in
				// front; a foe that can move also turns to face the player.
				case GameScreenplayStatus.CombatMenu:
					gameCore.player.board.target.Clear();
					// Item2 of the front cell is the index into bosses or enemies, by its type.
					var front = gameCore.player.board.Surroundings[(int)MDirection.Front];
					Enemy enemyCheckAt = front.Item1 == BoardElementType.Boss ? gameCore.bosses[front.Item2] : gameCore.enemies[front.Item2];
					gameCore.player.board.SetFrontPosition(enemyCheckAt.board);

					if (enemyCheckAt.Move != Inteligence.stopped)
					{
						enemyCheckAt.board.SetFrontPosition(gameCore.player.board);
					}
					break;
				// Restarts the ring timer at 5000 ms, so no ring tick comes for five seconds after
				// each attack.
				case GameScreenplayStatus.Attack:
					ringTimer.Stop();
					ringTimer.Interval = RINGINTERVALCOMBAT;
					ringTimer.Start();

					Combat.Attack();
					break;
				case GameScreenplayStatus.Magic:
					Combat.Magic(menuStatus);
					break;
				case GameScreenplayStatus.DeleteConfirm:
					gameCore.DeletePlayer();
					break;

			}

		}

	}
}
