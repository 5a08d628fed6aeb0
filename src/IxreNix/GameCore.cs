/*
 * Holds the state of one game session and drives it. The constructor loads the content and graphic
 * files, opens the database, and builds the player, NPCs and bosses; the caller then starts or
 * loads a game. Map changes go through MapTransition, SetLocationMap, SetLocationRoom and
 * SetLocationShop, which refill the shared enemies, openables and drops lists and keep snapshots
 * so that leaving a room or shop restores the outdoor map. ResolveSurroundings and the talk checks
 * read player.board.Surroundings, which only UpdatePlayerSurroundings fills, so it has to run
 * first. Every quest advance is followed by repositioning NPCs and bosses, and results are
 * reported outward through sound flags and the ScoreLabel event.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework.Graphics;
using Android.Content.Res;
using Microsoft.Xna.Framework;

namespace IxreNix
{
	public class GameCore
	{
		public GameLog log;
		public AssetManager assets;
		/// <summary>
		/// Static slot for the asset manager; the constructor only sets the instance field, so this
		/// one must be assigned elsewhere.
		/// </summary>
		public static AssetManager Assets;

		public DataBaseEngine db;
		/// <summary>
		/// Signature of the ScoreLabel event; RaiseEventScoreLabel is the only place in this class
		/// that fires it.
		/// </summary>
		public delegate void EventHandler(ScoreLabelEventArgs e); 
		public event EventHandler ScoreLabel;

		public BoardManager boardManager;

		/// <summary>
		/// Neither screenplay nor startMap is assigned in this class. The caller must set them
		/// before StartGame or the talk checks run.
		/// </summary>
		public GameScreenplay screenplay;
		public IStartMap startMap;

		//player
		public Player player;

		SaveGame save;

		//backup
		internal void BackupGame ()
		{
			// A backup is written only in the five listed screenplay states; any other state
			// leaves the stored backup untouched.
			BackupManager bm = new BackupManager (this);
			switch (screenplay.gameStatus) {
			case GameScreenplayStatus.TalkNPC:
				bm.BackupGame ();
				break;
			case GameScreenplayStatus.MapAction:
				bm.BackupGame ();
				break;
			case GameScreenplayStatus.CombatMenu:
				bm.BackupGame ();
				break;
			case GameScreenplayStatus.Attack:
				bm.BackupGame ();
				break;
			case GameScreenplayStatus.AttackResolve:
				bm.BackupGame ();
				break;
			}
		}

		//board
		public Enemy[] previousRoomEnemies;
		public Openable[] previousRoomOpenables;

		//content
		public List<Enemy> enemies = new List<Enemy> ();
		public List<Openable> openables = new List<Openable> ();
		public List<Boss> bosses = new List<Boss> ();
		public List<NPC> nPCs = new List<NPC> ();
		public List<Item> drops = new List<Item> ();
		public List<Quest> quests = new List<Quest> ();

		//overlay
		public OverlayManager overlayManager;

		public Shop shop = new Shop ();
		/// <summary>
		/// Cursor into the shop's item list; SetLocationShop resets it to 0 on each entry.
		/// </summary>
		public int SelectedShopItem;

		//Sound
		public bool playBump;
		public bool playCollect;
		public bool playEnter;
		public bool playExit;
		public bool playHit;
		public bool playKnock;
		public bool playSmash;
		public bool playDeath;

		public bool IsPlayingSound;

		/// <summary>
		/// Item spot matched when entering a room. While it is non-null, DropEnemy drops its item;
		/// leaving the room clears it.
		/// </summary>
		public ItemSpot itemSpot;

		public GameCore (AssetManager assets)
		{
			this.assets = assets;

			// Content and graphics are loaded first because the NPC and boss loops below build
			// from GameContent's metadata lists.
			InitializeContent ();

			db = new DataBaseEngine ();
			db.CriarBancoDeDados ();
			db.CarregaPlayerBackup ();

			// A backup that fails the integrity check is wiped so it is never restored.
			if (!db.CheckBackupIntegrity ()) { 
				BackupManager bm = new BackupManager (this);
				bm.ClearBackup ();				
			}

			//player
			player = new Player ();

			//nPCs
			GameContent.nPCsMetadata.ForEach (nmd => {
				nPCs.Add (nmd.Factory ());
			});

			GameContent.bossesMetadata.ForEach (bmd => {
				bosses.Add (bmd.Factory (this));	
			});

			Combat.Init (this);

			boardManager = new BoardManager ();

			//overlay
			overlayManager = new OverlayManager (this);

		}

		private void InitializeContent ()
		{
			GameContent.LoadContentFile (this, "CONTENT.txt");
			GameGraphic.LoadGraphicFile (this, "GRAPHIC.txt");
		}

		public string PickedName { get; set; }

		public int PickedColor { get; set; }

		public int PickedPlayerID { get; set; }

		public bool Finish { get; internal set; }

		public bool Finish2 { get; internal set; }

		/// <summary>
		/// Sets up a new character on map 1 and saves it before the map starts.
		/// </summary>
		public void StartGame (int classIndex)
		{
			player.SetupNewPlayer (classIndex, PickedName, PickedColor);

			//map
			player.board.PreviousMap = 1;
			player.board.Map = 1;

			//save game and recovery ID
			player.ID = 0;
			db.SalvaPlayer (player);
			player.ID = db.LastID ();

			// Positions are reset after the map starts so that NPCs and bosses land where the
			// current status of each open quest puts them.
			startMap.StartMap ();

			ResetNPCsPositions ();

			ResetBossesPositions ();

		}

		public void LoadGame (int playerID)
		{
			var values = db.CarregaPlayer (playerID);
			player.SetupLoadPlayer (values);
		}

		/// <summary>
		/// Builds a separate Player for each stored record. This costs one extra database load per
		/// record, because the list query only supplies IDs.
		/// </summary>
		public List<Player> CarregaListaPlayers ()
		{
			List<Player> l = new List<Player> ();
			List<PlayerData> lp = db.CarregaListaPlayers ();

			foreach (PlayerData pd in lp) {
				var values = db.CarregaPlayer (pd.ID);
				Player player = new Player ();
				player.SetupLoadPlayer (values);
				l.Add (player);
			}

			return l;
		}

		public void SavePlayer ()
		{
			db.SalvaPlayer (player);
		}

		/// <summary>
		/// Rebuilds the board manager's lists from scratch each call. The player board goes in
		/// first; enemies, bosses, NPCs and openables follow as colliders, and drops go in as
		/// superposables.
		/// </summary>
		private void FillBoardManagerElementsList ()
		{
			boardManager.colliders.Clear ();
			boardManager.superposables.Clear ();

			boardManager.colliders.Add (player.board);

			// The index restarts at 0 for each kind, so an element's Index equals its position in
			// its own list, for example openables[Index].
			int index = 0;

			//fill elements for collision
			foreach (Enemy e in enemies) {
				e.board.Index = index++;
				boardManager.colliders.Add (e.board);
			}

			index = 0;

			foreach (Boss b in bosses) {
				b.board.Index = index++;
				boardManager.colliders.Add (b.board);
			}

			index = 0;

			foreach (NPC npc in nPCs) {
				npc.board.Index = index++;
				boardManager.colliders.Add (npc.board);
			}

			index = 0;

			foreach (Openable o in openables) {
				o.board.Index = index++;
				boardManager.colliders.Add (o.board);
			}

			index = 0;

			//fill itens for superposition
			foreach (Item i in drops) {
				i.board.Index = index++;
				boardManager.superposables.Add (i.board);
			}

		}

		/// <summary>
		/// Only enemies whose moveStatus is Idle get a new path, so a move already in progress is
		/// never replaced mid-way.
		/// </summary>
		private void UpdateEnemiesMove ()
		{
			// Non-None when the player stands on a map transition. In that case every enemy may
			// move, even those next to the player.
			var mapPortalType = (eTT)boardManager.map.TransitionTo (player.board.worldMapPosition);

			//update enemies moves	
			var movingEnemies = enemies.Where (
				l => 
				(!l.board.Proximity (player.board)) || (mapPortalType != eTT.None)
			);

			foreach (Enemy e in movingEnemies) {
				switch (e.Move) {
				
				case Inteligence.cretin:
					if (e.board.moveStatus == Movement.Idle) {
						e.board.moveStatus = BoardPathFinder.Cretin (e.board);
					}
					break;//cretin
				
				case Inteligence.smart:
					if (e.board.moveStatus == Movement.Idle) {
						e.board.moveStatus = BoardPathFinder.Smart (e.board);
					}
					break;//smart

				default:
					break;
				} //switch
			}
		}

		public void UpdateMove ()
		{
			// Enemies choose their next step before the board manager advances all movement.
			UpdateEnemiesMove ();

			boardManager.UpdateMove ();
		}

		/// <summary>
		/// Must run before ResolveSurroundings and the talk checks, which read the tuples written
		/// here. Each tuple is an element type plus the index set in FillBoardManagerElementsList.
		/// </summary>
		public void UpdatePlayerSurroundings ()
		{
			FillBoardManagerElementsList ();

			boardManager.CheckSurroundings (player.board);

			//get surroundings		
			player.board.Surroundings.Clear ();

			if (boardManager.surroundings.Count > 0) {
				foreach (var s in boardManager.surroundings) {
					player.board.Surroundings.Add (new Tuple<BoardElementType, int> (
						s.Item2.Type, s.Item2.Index));	
				}
			} else {
				player.board.Surroundings.Add (new Tuple<BoardElementType, int> (
					BoardElementType.Player, -1)); //bare ground
			}

		}

		/// <summary>
		/// Lets the player strike at most one adjacent openable per call. A chest only has to be in
		/// front of the player, who is turned to face it; any other openable needs the player's
		/// arrow to be in front of it.
		/// </summary>
		public void ResolveSurroundings ()
		{
			//openables interactions

			//get openable surroundings
			var oe = player.board.Surroundings.Where (

				t => t.Item1 == BoardElementType.Openable
			);

			foreach (var o in oe) {
				var openable = openables [o.Item2];

				bool canHit = false;

				if (openable.type == OpenableType.Chest) {
					var mov = player.board.InFront (openable.board);
					if (mov != Movement.Idle) {
						// InFront returns the facing direction toward the chest, and it is stored
						// so the player is drawn turned toward it.
						player.board.frameMoveStatus = mov;
						canHit = true;
						//playSound
						playKnock = true;
					}
				} else {
					if (player.board.InFront (player.Arrow, openable.board)) {
						canHit = true;
						//playSound
						playKnock = true;
					}
				}

				if (canHit) {
					// Hit reports whether the openable is destroyed. Only then is it removed and,
					// when its graphic ID is 2, a chest drop is spawned at its position.
					if (player.Hit (openable)) {
						if (openable.board.graphicMetadata.ID == 2) {
							DropChest (openable.board.worldMapPosition);
						}
						openables.Remove (openable);	
						//playSound
						playSmash = true;

						// Removing an openable shifts the later list positions, so the remaining
						// surrounding indices would point at the wrong objects; the loop therefore
						// stops after one smash.
						break;
					}
				}
			}
		}

		/// <summary>
		/// Clears the current map's contents and loads the next map, either the amulet's spawn map
		/// or the target of the transition tile under the player.
		/// </summary>
		public void MapTransition ()
		{
			drops.Clear ();
			enemies.Clear ();
			openables.Clear ();

			//check amulet
			if (player.AmuletIDCast != -1) {
				//set maps info
				if (player.board.Map != (int)MapsNome.Room && player.board.Map != (int)MapsNome.Shop) {
					// Leaving from a room or shop keeps the older PreviousMap, so it always names
					// an outdoor map.
					player.board.PreviousMap = player.board.Map;
				}

				//set spawns
				var spawn = GameContent.spawns.Find (l => l.ItemID == player.AmuletIDCast);
				player.board.Map = spawn.Map;

				//load and set map
				boardManager.map.LoadMapFile ("MAP" + spawn.Map + ".txt");
				//spawn from amulet
				SetLocationMap (load: false, amulet: true);

				//reset
				player.AmuletIDCast = -1;

				return;
			}

			//set maps info
			player.board.PreviousMap = player.board.Map;
			player.board.Map = boardManager.map.TransitionTo (player.board.worldMapPosition);

			//load and set map
			boardManager.map.LoadMapFile ("MAP" + player.board.Map + ".txt");

			// Coming from an outdoor map places the player at that map's origin and generates
			// fresh content; coming from a room or shop restores the snapshot instead.
			if ((player.board.PreviousMap != (int)MapsNome.Room) && (player.board.PreviousMap != (int)MapsNome.Shop)) {
				SetLocationMap (load: false, amulet: false); //set map is from map
			}	else {
				SetLocationMapFromRoom ();	//get back from room/shop
			}
		}

		/// <summary>
		/// With load true the player's position is kept, as it comes from a save; otherwise the
		/// player is moved to the amulet spawn or to the entry from PreviousMap. Openables are
		/// always regenerated first and enemies second, so enemy placement can avoid the new
		/// openables.
		/// </summary>
		public void SetLocationMap (bool load, bool amulet = false)
		{
			boardManager.map.SetRoomsInfo ();

			if (!load) {
				//spawn amulet or in the beginning
				if (amulet) {
					var spawn = GameContent.spawns.Find (l => l.ItemID == player.AmuletIDCast);

					ResetPlayerPosition (spawn.PositionTranslate ());
				} else {
					//init map place
					ResetPlayerPosition (boardManager.map.GetOrigin (player.board.PreviousMap));
				}
			}

			//generate new treasure
			openables.Clear ();
			openables = OpenablesFactory.GenerateOpenables (this);
			foreach (var o in openables) {
				o.board.Map = boardManager.map.CurrentMap;
			}

			// An openable generated on the player's own square would trap the player, so it is
			// dropped.
			var result = openables.Find (o => {
				return (o.board.worldMapPosition.X == player.board.worldMapPosition.X) &&
				(o.board.worldMapPosition.Y == player.board.worldMapPosition.Y);
			});

			if (result != null) {
				openables.Remove (result);
			}

			//generate new enemies
			GenerateEnemies ();
		}

		/// <summary>
		/// Undoes SetLocationRoom and SetLocationShop: the position saved on entry and the snapshot
		/// arrays are put back in place of the room's contents.
		/// </summary>
		private void SetLocationMapFromRoom ()
		{
			player.board.SetWorldAndMapPosition (player.board.backupWorldMapPosition);

			//unset map stuffs
			openables.Clear ();
			openables.AddRange (previousRoomOpenables);

			enemies.Clear ();
			enemies.AddRange (previousRoomEnemies);

			itemSpot = null;
			playExit = true;
		}

		/// <summary>
		/// Moves the player into a room chosen from the entrance position. The outdoor enemies and
		/// openables are snapshotted, the entrance is remembered, and the room is filled.
		/// </summary>
		public void SetLocationRoom ()
		{
			drops.Clear ();
			playEnter = true;

			//set room info
			player.board.PreviousMap = player.board.Map;

			//select room by map
			int Y = ((player.board.worldMapPosition.X - 1) / 4) * 7 + (((player.board.worldMapPosition.Y - 2) / 4) * 13);

			int roomId = Y % 16;

			player.board.Map = (int)MapsNome.Room; //special gate Y

			boardManager.map.SetRoom (roomId, player.board.PreviousMap);

			//select room by home map level
			int idx = boardManager.map.VisitRoom (player.board.worldMapPosition);

			// An item spot matches when it belongs to the outdoor map just left and to the
			// entrance's compact position.
			itemSpot = GameContent.itemSpots.Find (
				l => l.Map == player.board.PreviousMap
				&& player.board.compactWorldMapPosition.X == l.Position.X
				&& player.board.compactWorldMapPosition.Y == l.Position.Y
			);

			player.board.backupWorldMapPosition = player.board.worldMapPosition;
			player.board.SetWorldAndMapPosition (new Pair<int, int> (boardManager.map.entry));

			// Copies into arrays so that clearing and refilling the live lists does not change
			// what is restored on exit.
			previousRoomOpenables = new Openable[openables.Count];
			openables.CopyTo (previousRoomOpenables);
			openables.Clear ();

			previousRoomEnemies = new Enemy[enemies.Count];
			enemies.CopyTo (previousRoomEnemies);

			//Generate Treasure
			if (idx != -1) {
				// Chests are generated only on the first visit to a given room; later visits get
				// enemies only.
				if (boardManager.map.Rooms [idx].Visited == false) {
					boardManager.map.Rooms [idx].Visited = true;
					GenerateChests ();
				}
			}

			enemies.Clear ();
			// When an item spot matched, the room is guaranteed at least one enemy, so DropEnemy
			// has someone to drop the spot's item.
			GenerateEnemies (specialItem: itemSpot != null);

			return;
		}

		/// <summary>
		/// Works like SetLocationRoom but loads the shop layout and leaves it with no openables and
		/// no enemies.
		/// </summary>
		public void SetLocationShop ()
		{
			drops.Clear ();
			playEnter = true;

			//set room info
			player.board.PreviousMap = player.board.Map;
			player.board.Map = (int)MapsNome.Shop;//special gate Y

			this.SelectedShopItem = 0;

			boardManager.map.SetShop (player.board.PreviousMap);

			//zero room because shop don't need enter
			boardManager.map.VisitRoom (player.board.worldMapPosition);

			player.board.backupWorldMapPosition = player.board.worldMapPosition;
			player.board.SetWorldAndMapPosition (new Pair<int, int> (boardManager.map.entry));

			previousRoomOpenables = new Openable[openables.Count];
			openables.CopyTo (previousRoomOpenables);
			openables.Clear ();

			previousRoomEnemies = new Enemy[enemies.Count];
			enemies.CopyTo (previousRoomEnemies);

			enemies.Clear ();
		}

		/// <summary>
		/// Compact maps place enemies on a coarse grid; other maps place them tile by tile, sized
		/// by each enemy's graphic.
		/// </summary>
		private void GenerateEnemies (bool specialItem = false)
		{
			if (boardManager.map.Compact) {
				GenerateEnemiesCompact ();
			} else {
				GenerateEnemiesNormal (specialItem);
			}
		}

		/// <summary>
		/// Picks a random free compact cell for each enemy. A cell is taken if another enemy
		/// already uses it, if its compact tile is non-zero, or if it borders a transition.
		/// </summary>
		private void GenerateEnemiesCompact ()
		{
			var collisionPoints = new List<Pair<int, int>> ();

			// compactTiles is indexed [row][column], so j is a row and i a column.
			int maxJi = boardManager.map.compactTiles.Count - 1;
			int maxIi = boardManager.map.compactTiles [0].Count - 1;

			// On map 1 a d20 roll of 20 swaps the first enemy for one drawn from a separate range
			// of the metadata table.
			var boss2 = boardManager.map.CurrentMap == 1 && Dice.d20 () == 20;

			//gen enemies
			for (int n = 0; n < boardManager.map.numberOfEnemies; n++) {
				int j;
				int i;

				//enemy
				EnemyMetadata md;

				if (boss2) {
					boss2 = false;
					md = GameContent.dEnemiesMetadata [Dice.d12 () + 6];
				} else {
					int dIndex = boardManager.map.enemies [Dice.d20 () % boardManager.map.enemies.Count];
					md = GameContent.dEnemiesMetadata [dIndex];
				}

				Enemy e = md.Factory ();
				e.board.Map = boardManager.map.CurrentMap;

				int count = 0;
				//find empty space
				do {
					j = Dice.RandomBetweenInt (0, maxJi);
					i = Dice.RandomBetweenInt (0, maxIi);
					// After about a hundred failed tries the method returns, leaving the map with
					// fewer enemies than requested.
					if (count++ > 100) {
						return;
					}
					// The world position is four times the compact index; for example, cell i=3,
					// j=2 goes to (12, 8).
					e.board.SetWorldAndMapPosition (new Pair<int, int> (4 * i, 4 * j));
				} while (collisionPoints.Exists (p => {
					return p.X == i && p.Y == j;
				}) || boardManager.map.compactTiles [j] [i] != 0 || boardManager.SurroundingTransition (e.board));

				count = 0;

				collisionPoints.Add (new Pair<int, int> (i, j));
				enemies.Add (e);
			}
		}

		/// <summary>
		/// Places enemies on random tiles. A spot is accepted only when it is not blocked, does not
		/// overlap an openable's square or a tile already claimed by an earlier enemy, and does not
		/// border a transition.
		/// </summary>
		private void GenerateEnemiesNormal (bool specialItem)
		{
			bool hit = true;

			var collisionPoints = new List<Pair<int, int>> ();

			int maxJi = boardManager.map.tiles.Count - 1;
			int maxIi = boardManager.map.tiles [0].Count - 1;

			int numEnemies;
			if (player.board.Map != (int)MapsNome.Room) {
				numEnemies = boardManager.map.numberOfEnemies;
			} else {
				numEnemies = Dice.d8 (); //room
			}

			// If the room's roll gives no enemies but an item spot was matched, one enemy is
			// added.
			if (numEnemies == 0 & specialItem) {
				numEnemies++; //room has not treasure and item spot
			}

			//gen enemies
			for (int n = 0; n < numEnemies; n++) {
				int j;
				int i;

				//enemy
				int dIndex = boardManager.map.enemies [Dice.d20 () % boardManager.map.enemies.Count];
				Enemy e = GameContent.dEnemiesMetadata [dIndex].Factory ();
				e.board.Map = boardManager.map.CurrentMap;

				int count = 0;
				//find empty space
				bool hitOpenable;
				bool collision;
				//find empty space
				do {
					hitOpenable = collision = false;

					// The upper bounds are reduced by the enemy's size so a multi-tile enemy stays
					// inside the map.
					j = Dice.RandomBetweenInt (0, maxJi - e.board.graphicMetadata.Size.Y);
					i = Dice.RandomBetweenInt (0, maxIi - e.board.graphicMetadata.Size.X);
					e.board.SetWorldAndMapPosition (new Pair<int, int> (i, j));

					collision |= boardManager.map.BlockedSquare (e.board); //check bounds

					Rectangle r1 = e.board.Square ();
					for (int k = 0; k < openables.Count; k++) {
						Rectangle r2 = openables [k].board.Square ();
						if (r1.Intersects (r2)) {
							collision |= hit; //check openables
						}
					}

					for (int x = 0; x < e.board.graphicMetadata.Size.X; x++) {
						for (int y = 0; y < e.board.graphicMetadata.Size.Y; y++) {					
							hitOpenable |= collisionPoints.Exists (p => (p.X == (i + x) && p.Y == (j + y)));
						}
					}

					// Gives up after about a hundred tries and returns with the enemies placed so
					// far.
					if (count++ > 100) {
						return;
					}
				} while (hitOpenable || collision || boardManager.SurroundingTransition (e.board));//while surrounding tile is transition or collision

				count = 0;

				// Every tile the enemy covers is claimed, so later enemies cannot overlap any part
				// of it.
				for (int x = 0; x < e.board.graphicMetadata.Size.X; x++) {
					for (int y = 0; y < e.board.graphicMetadata.Size.Y; y++) {
						collisionPoints.Add (new Pair<int, int> (i + x, j + y));
					}
				}

				enemies.Add (e);
			}
		}

		/// <summary>
		/// Places chests the same way enemies are placed: not on blocked tiles, not on any enemy's
		/// square, and not on tiles claimed by earlier chests.
		/// </summary>
		private void GenerateChests ()
		{
			bool hit = true;

			var collisionPoints = new List<Pair<int, int>> ();

			// Rows are limited to the upper half of the room; for example, 20 rows give j from 0
			// to 9 minus the chest height.
			int maxJi = boardManager.map.tiles.Count / 2 - 1;
			int maxIi = boardManager.map.tiles [0].Count - 1;

			int numChests = GenerateQuantChests ();

			//gen chests
			for (int n = 0; n < numChests; n++) {
				int j;
				int i;

				//chest orn
				Openable chest = new Openable (OpenableType.Chest);
				// Each chest takes between one and six hits to break, and it uses the openable
				// metadata at index 2 for its graphics.
				chest.hits = Dice.d6 ();
				chest.board.graphicMetadata = GameContent.openablesMetadata [2].boardMetadata; //use add content rules
				chest.board.Type = BoardElementType.Openable;//use factory rules
				chest.board.Map = boardManager.map.CurrentMap;

				int count = 0;
				//find empty space
				bool hitEnemy;
				bool collision;
				//find empty space
				do {
					hitEnemy = collision = false;

					j = Dice.RandomBetweenInt (0, maxJi - chest.board.graphicMetadata.Size.Y);
					i = Dice.RandomBetweenInt (0, maxIi - chest.board.graphicMetadata.Size.X);
					chest.board.SetWorldAndMapPosition (new Pair<int, int> (i, j));

					collision |= boardManager.map.BlockedSquare (chest.board); //tiles

					Rectangle r1 = chest.board.Square ();
					for (int k = 0; k < enemies.Count; k++) {
						Rectangle r2 = enemies [k].board.Square ();
						if (r1.Intersects (r2)) {
							collision |= hit; //check enemies
						}
					}

					for (int x = 0; x < chest.board.graphicMetadata.Size.X; x++) {
						for (int y = 0; y < chest.board.graphicMetadata.Size.Y; y++) {					
							hitEnemy |= collisionPoints.Exists (p => (p.X == (i + x) && p.Y == (j + y))); //chest
						}
					}

					if (count++ > 100) {
						return;
					}
				} while (hitEnemy || collision);

				count = 0;

				for (int x = 0; x < chest.board.graphicMetadata.Size.X; x++) {
					for (int y = 0; y < chest.board.graphicMetadata.Size.Y; y++) {
						collisionPoints.Add (new Pair<int, int> (i + x, j + y));

					}
				}

				openables.Add (chest);
			}
		}

		/// <summary>
		/// The count is at least two. For example, rolls whose product is 100 at level 2 give 2 +
		/// (int)(100 * 0.020) = 4.
		/// </summary>
		private int GenerateQuantChests ()
		{
			double dice			= Dice.d20 () * Dice.d20 (); //factor
			double levelFactor	= GenerateQuantChestsFactor (boardManager.map.Level); //factor

			return 2 + (int)(dice * levelFactor);
		}

		/// <summary>
		/// The factor is chosen from the current map's level. Levels outside 0 to 10 give 0, which
		/// leaves only the base two chests.
		/// </summary>
		private double GenerateQuantChestsFactor (int level)
		{
			switch (boardManager.map.Level) {
			case 0:
				return 0.010d;
			case 1:
				return 0.015d;
			case 2:
				return 0.020d;
			case 3:
				return 0.025d;
			case 4:
				return 0.030d;
			case 5:
				return 0.030d;
			case 6:
				return 0.035d;
			case 7:
				return 0.035d;
			case 8:
				return 0.040d;
			case 9:
				return 0.045d;
			case 10:
				return 0.050d;
			default:
				return 0.000d;
			}
		}
		/** ===========================
	 * =============================== RESET
	 * =============================
	*/

		private void ResetPlayerPosition (Pair<int, int> p)
		{
			player.board.SetWorldAndMapPosition (p);
		}

		/// <summary>
		/// For each open quest, every NPC entry at or below the quest's status is applied in list
		/// order, so the last matching entry for an NPC decides where it stands.
		/// </summary>
		internal void ResetNPCsPositions ()
		{
			var qs = quests.Where (quest => !quest.Complete);

			foreach (var q in qs) {
				var qnpcps = q.questNPCPositions.Where (qnpcp => qnpcp.Status <= q.Status);

				foreach (var qnpcp in qnpcps) {
					var npc = nPCs.Find (n => n.ID == qnpcp.NPCID);

					if (npc != null) {
						npc.board.Map = qnpcp.Map;
						npc.board.SetWorldAndMapPosition (qnpcp.MapPosition);
					}
				}
			}

		}

		/// <summary>
		/// Unlike NPCs, bosses are placed only by entries whose status equals the quest's current
		/// status exactly.
		/// </summary>
		internal void ResetBossesPositions ()
		{
			var qs = quests.Where (quest => !quest.Complete);

			foreach (var q in qs) {
				var qbossps = q.questBossPositions.Where (qbossp => qbossp.Status == q.Status);

				foreach (var qbp in qbossps) {
					var boss = bosses.Find (b => b.ID == qbp.BossID);
					if (boss != null) {
						boss.board.Map = qbp.Map;
						boss.board.SetWorldAndMapPosition (qbp.MapPosition);
					}
				}
			}
		}

		/** ===========================
	 * =============================== Quests
	 * =============================
	*/
		public void TalkNarratorAndQuestCheck ()
		{
			bool viewed = false;

			foreach (var quest in quests.Where (l => !l.Complete)) {
				//search narrator lore given status
				var questLore = quest.questLores.Find (
					l => l.NPCID == -1 && l.Status == quest.Status
				);

				if (questLore != null) {
					//load screenplay
					screenplay.currentLore = questLore.loreContent;
					questLore.viewed = true;

					quest.Up ();

					ResetNPCsPositions ();
					ResetBossesPositions ();

					viewed = true;

					break;
				}

			}

			if (!viewed) {
				screenplay.currentLore = null;
			}
		}

		/// <summary>
		/// Shows the lores of the NPC beside the player. The scan stops at the first unviewed lore,
		/// which becomes viewed; the quest advances only when that lore is at the current status
		/// and an NPC transition for this NPC exists.
		/// </summary>
		public void TalkNPCAndQuestCheck ()
		{
			bool viewed = false;

			foreach (var q in quests.Where (l => !l.Complete)) {
				//search narrator lore given status NPCs
				int? nPCID = player.board.Surroundings.Find (
					             t => t.Item1 == BoardElementType.NPC
				             ).Item2;

				if (nPCID != null) {
					foreach (var qlore in q.questLores.Where (qlore => qlore.NPCID == nPCID && qlore.Status <= q.Status)) {
						if (viewed) {
							break;
						}

						//load screenplay
						screenplay.currentLore = qlore.loreContent;

						if (!qlore.viewed) {									
							viewed = qlore.viewed = true;

							//find any quest transition for npc given status
							if (q.questTrasitions.Find (qtrans => {
								if (qtrans.Entity.Equals ("NPC") && qlore.Status == q.Status && qtrans.EntityId == nPCID) {
									return qtrans.QuestStatus == q.Status;
								}

								return false;
							}) != null) {
								QuestUp (q);	
							}
						}
					}
				}

				// Only one new lore is shown per call, so the remaining quests are left for later
				// talks.
				if (viewed) {
					return;
				}
			}

		}

		/// <summary>
		/// Deletes the picked player and also clears the backup when it belongs to that player.
		/// </summary>
		public void DeletePlayer ()
		{
			db.DeletaPlayer (PickedPlayerID);

			PlayerBackupData pbd = db.CarregaPlayerBackup ();
			if (pbd != null && pbd.ID == PickedPlayerID) {
				BackupManager bm = new BackupManager (this);
				bm.ClearBackup ();
			}
		}

		/// <summary>
		/// A BOSS transition fires once no boss with the given ID remains in the bosses list.
		/// </summary>
		public void QuestCheckCombat ()
		{
			//check combat resolution
			foreach (var q in quests.Where (quest => !quest.Complete)) {
				var questTransition = q.questTrasitions.Find (
					qt => (qt.QuestStatus == q.Status) && (qt.Entity == "BOSS") && 
						(!bosses.Exists (bo => bo.ID == qt.EntityId))
				);

				if (questTransition != null) {
					QuestUp (q);
				}
			}
		}

		private void QuestUp (Quest q)
		{
			q.Up ();

			ResetNPCsPositions ();
			ResetBossesPositions ();
		}

		/// <summary>
		/// A MAP transition fires when the player's current map equals the entity ID; it is meant
		/// to run after a map change.
		/// </summary>
		public void QuestCheckMap ()
		{
			//after map transition
			foreach (var q in quests.Where (quest => !quest.Complete)) {
				var questTransition = q.questTrasitions.Find (
					qt => (qt.QuestStatus == q.Status) && (qt.Entity == "MAP") && (qt.EntityId == player.board.Map)
				);

				if (questTransition != null) {
					QuestUp (q);
				}
			}
		}

		/// <summary>
		/// A QUEST transition fires when the other quest named by EntityId has reached
		/// EntityStatus, so one quest can wait on another.
		/// </summary>
		public void QuestCheckQuest ()
		{
			//after map transition and talk
			//check if behind previous quest status
			foreach (var q1 in quests.Where (quest => !quest.Complete)) {
				var questTransition = q1.questTrasitions.Find (
					qt => (qt.Entity == "QUEST") && (qt.QuestStatus == q1.Status)
				);

				if (questTransition != null) {
					if (quests.Exists (q => q.QuestID == questTransition.EntityId && q.Status == questTransition.EntityStatus)) {
						QuestUp (q1);	
					}
				}
			}
		}

		/// <summary>
		/// Picks up the drop the player stands inside, if any. Inside returns -1 when there is
		/// none.
		/// </summary>
		public void Collect ()
		{
			if (drops.Count > 0) {
				int index = boardManager.Inside (player.board);
				if (index != -1) {
					Collect (index);
				}	
			}

		}

		/// <summary>
		/// The drop at index goes to the hero, wherever it lies: the pick-up of the world menu and
		/// the one of stepping on a drop.
		/// </summary>
		public void Collect (int index)
		{
			Item item = drops [index];


			// Gold goes straight to the player's purse and is reported through ScoreLabel; it
			// never takes an inventory slot.
			if (item.itemType.ItemTypeID == (int)eItemType.Gold) {						
				player.Gold += item.Value;

				drops.Remove (item);

				playCollect = true;

				RaiseEventScoreLabel (eScoreType.Gold, item.Value);
			} else {
				// A key whose ID the player already holds is left on the ground. Keys ignore the
				// MAXITEMS limit that applies to other items.
				if ((!player.keys.Exists (l => l.ID == item.ID)) || (item.itemType.ItemTypeID != (int)eItemType.Key)) {

					if ((player.items.Count < Player.MAXITEMS) || (item.itemType.ItemTypeID == (int)eItemType.Key)) {
						player.inventory.Add (item);

						drops.Remove (item);

						playCollect = true;

						// After a pick-up the inventory is re-sorted and the equipment re-checked.
						player.inventory.Sort ();
						player.CheckEquip ();
					}
				}
			}
		}

		public void DropItem (int index)
		{
			// The item leaves the inventory only when the board manager accepts the player's spot
			// as a drop position.
			if (boardManager.CheckDropPosition (player.board)) {
				drops.Add (player.DropItem (index));

				player.CheckEquip ();
			}
		}

		public void DropChest (Pair<int, int> p)
		{
			DropGenerator d = new DropGenerator ();
			drops.Add (d.GenerateDrop (player, boardManager.map.Level, p));
		}

		/// <summary>
		/// Enemies drop only inside a room with a matched item spot. Amulets are built with
		/// GenerateAmulet and every other item with GenerateItemBase.
		/// </summary>
		public void DropEnemy (Pair<int, int> p)
		{
			if (itemSpot != null) {
				if (ItemType.GetItemType ((eItem)itemSpot.ItemID) == eItemType.Amulet) {
					drops.Add (ItemFactory.GenerateAmulet (itemSpot.ItemID, p));
				} else {
					drops.Add (ItemFactory.GenerateItemBase (itemSpot.ItemID, p));
				}
			}
		}

		//raise event
		public void RaiseEventScoreLabel (eScoreType type, int label)
		{			
			// With no subscribers, ScoreLabel is null and nothing is raised.
			if (ScoreLabel != null) {
				ScoreLabelEventArgs e = new ScoreLabelEventArgs ();
				e.type = type;
				e.score = label;

				ScoreLabel (e);
			}
		}
	}
}
