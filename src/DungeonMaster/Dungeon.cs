/*
 * Runs the whole game on Android through MonoGame/XNA. The constructor builds every screen and map
 * component, and AddDGC registers each one disabled and hidden at a fixed draw order. After that,
 * the screenplay state machine inside the shared GameCore decides which ones run. Each Update,
 * UpdateGameCore passes component flags (menu status, done and quit flags, transition start,
 * picked color) to FSMTransitions. When that raises StatusChange, GameInterface calls one screen
 * method, which switches components on or off and sets up menus and music. While the player is
 * alive, each frame's touch is turned into a target tile on the player's board, which the movement
 * and pathfinding in GameCore then follow.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Input.Touch;
using LandeLix;
using IxreNix;

using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Content.Res;
using Android.OS;
using Android.Runtime;
using Android.Util;
using Android.Views;
using Android.Net;

namespace DungeonMaster
{

    public class Dungeon : Game
    {

        //for Ad
        public Activity1 activity;

        GraphicsDeviceManager graphics;
        SpriteBatch spriteBatch;

        /// <summary>
        /// Screen components: each is created in the constructor, registered through AddDGC and
        /// later turned on or off by the screen methods that GameInterface picks.
        /// </summary>
        Splash splash;
        TitleDungeon title;
        TransitionScreen transitionScreen;
        NameScreen nameScreen;
        CharacterScreen characterScreen;
        LoadCharacterScreen loadCharacterScreen;
        ColorScreen colorScreen;
        TileEngineXNA tileEngine;
        Arrow arrow;
        Menu2 menu;
        Lore lore;

        /// <summary>
        /// Map-side components, each built with tileEngine and gameCore; ActiveMapAction and
        /// ShowMapAction switch them on or off as one group together with tileEngine.
        /// </summary>
        OverlayXNA overlayXNA;
        PlayerXNA human;
        EnemiesXNA enemiesXNA;
        NPCsXNA nPCsXNA;
        BossesXNA bossesXNA;
        OpenablesXNA openablesXNA;
        DropsXNA dropsXNA;

        /// <summary>
        /// Shared game state handed to most components; its screenplay.gameStatus is the value
        /// GameInterface switches on, and its player, drops, openables and enemies feed the menus
        /// and touch targeting.
        /// </summary>
        GameCore gameCore;
        SoundHandler soundHandler;
        MusicHandler musicHandler;

        /// <summary>
        /// Null until LoadContent runs, because spriteBatch is only created there.
        /// </summary>
        public SpriteBatch SpriteBatch
        {
            get { return spriteBatch; }
        }

        internal void BackupGame()
        {
            gameCore.BackupGame();
        }

        internal void RemoveBackupGame()
        {
        }

        private KeyboardState previousKeyboardState = Keyboard.GetState();
        private void OnKeyPress(Object sender, View.KeyEventArgs e)
        {
        }

        //Constructor
        public Dungeon(AssetManager assets)
        {
            // Set on the static before the GameCore instance is built, so it is already in place
            // when that constructor runs.
            GameCore.Assets = assets;
            gameCore = new GameCore(assets);

            string DownloadFolder = Android.OS.Environment.
            GetExternalStoragePublicDirectory(Android.OS.Environment.DirectoryDownloads).AbsolutePath;
            // The log is placed in the device's public Downloads folder, whose absolute path is
            // read from the Android environment.
            gameCore.log = new GameLog(DownloadFolder);

            // The start map and the screenplay both receive the same gameCore; the screenplay's
            // gameStatus and StatusChange drive every later screen switch.
            gameCore.startMap = new StartMapFile(gameCore);
            gameCore.screenplay = new GameScreenplayDungeonMaster(gameCore);

            soundHandler = new SoundHandler(this, gameCore);
            musicHandler = new MusicHandler(this, gameCore);

            // In XNA and MonoGame the GraphicsDeviceManager has to be created in the Game
            // constructor, before Initialize, for the graphics device to exist later.
            graphics = new GraphicsDeviceManager(this);
            graphics.ToggleFullScreen();
           
            Content.RootDirectory = "Content";
            // Static handle so TextureHelper can reach this game instance.
            TextureHelper.game = this;

            // The tile engine draws into a rectangle of the logical screen size; scaling to the
            // real display is done separately through the ResolutionHelper factors set in
            // Initialize.
            tileEngine = new TileEngineXNA(
                this, gameCore, "map", GameGraphic.TileSize, new Rectangle(0, 0, GameGraphic.ScreenWidth, GameGraphic.ScreenHeight));

            // Draw orders run from 1 (map tiles, drawn first and so at the bottom) up to 9 (arrow,
            // transition, name and color screens, drawn last on top). Openables, drops, enemies,
            // bosses, NPCs and the player sit between them in that order, and menu, overlay and
            // lore sit at 8.
            AddDGC(tileEngine, 1);
            AddDGC(transitionScreen = new TransitionScreen(this, gameCore), 9);
            AddDGC(characterScreen = new CharacterScreen(this, gameCore), 2);
            AddDGC(loadCharacterScreen = new LoadCharacterScreen(this, gameCore), 2);
            AddDGC(menu = new Menu2(this), 8);
            AddDGC(splash = new Splash(this), 7);
            AddDGC(title = new TitleDungeon(this), 7);
            AddDGC(arrow = new Arrow(this), 9);
            AddDGC(overlayXNA = new OverlayXNA(this, tileEngine, gameCore), 8);
            // The enemy component receives four asset names as an array.
            AddDGC(enemiesXNA = 
                new EnemiesXNA(
                    this, 
                    tileEngine, 
                    gameCore,
                    new string[] 
                    { 
                        "enemies22", "enemies33", "enemies34", "enemies44" 
                    }), 
                4);

            AddDGC(nPCsXNA = new NPCsXNA(this, tileEngine, gameCore, "npc"), 6);
            AddDGC(bossesXNA = new BossesXNA(this, tileEngine, gameCore, "boss"), 5);
            AddDGC(openablesXNA = new OpenablesXNA(this, tileEngine, gameCore, "openables"), 2);
            AddDGC(dropsXNA = new DropsXNA(this, tileEngine, gameCore, "items"), 3);
            // The player component receives three asset names, one per listed color.
            AddDGC(human = new PlayerXNA(this, tileEngine, new string[]
                    {
                        "playerslargeblue",
                        "playerslargegreen",
                        "playerslargered"
                    }, gameCore, true), 7);

            AddDGC(lore = new Lore(this, 10, 10, 7), 8);
            AddDGC(nameScreen = new NameScreen(this, gameCore), 9);
            AddDGC(colorScreen = new ColorScreen(this, gameCore), 9);            
        }



        /// <summary>
        /// Every component starts with Enabled and Visible false, so none of them updates or draws
        /// until a screen method turns it on through SetDGC, ShowMapAction or ActiveMapAction.
        /// </summary>
        private void AddDGC(DrawableGameComponent dgc, int order)
        {
            dgc.DrawOrder = order;
            Components.Add(dgc);

            dgc.Enabled = false;
            dgc.Visible = false;
        }

        /// <summary>
        /// The resolution factors are set before base.Initialize, which initializes the components
        /// and leads to LoadContent, so those steps can already use them.
        /// </summary>
        protected override void Initialize()
        {
            InitializeResolutionHandler();

            base.Initialize();
        }

        /// <summary>
        /// Each axis gets its own factor, so the logical screen is stretched to fill the viewport.
        /// For example, a viewport twice as wide as GameGraphic.ScreenWidth but the same height
        /// gives a width factor of 2.0 and a height factor of 1.0.
        /// </summary>
        private void InitializeResolutionHandler()
        {
            ResolutionHelper.ScreenWidthFactor = 
                (double)GraphicsDevice.Viewport.Width / (double)GameGraphic.ScreenWidth;
            ResolutionHelper.ScreenHeightFactor = 
                (double)GraphicsDevice.Viewport.Height / (double)GameGraphic.ScreenHeight;

        }

        /// <summary>
        /// Uses one factor for both axes, the smaller of the two ratios, so the logical screen fits
        /// inside the viewport without changing its proportions. For example, a width ratio of 2.0
        /// and a height ratio of 1.5 give 1.5 on both axes and leave part of the width unused.
        /// </summary>
        private void InitializeResolutionHandlerAspectRatio()
        {
            ResolutionHelper.ScreenHeightFactor = 
            ResolutionHelper.ScreenWidthFactor =
                Math.Min(
                (double)GraphicsDevice.Viewport.Width / (double)GameGraphic.ScreenWidth,
                (double)GraphicsDevice.Viewport.Height / (double)GameGraphic.ScreenHeight);

        }

        protected override void LoadContent()
        {
            // Created here because the GraphicsDevice it needs is ready by LoadContent; the sound
            // and music handlers load their content right after.
            spriteBatch = new SpriteBatch(GraphicsDevice);

            soundHandler.Load();
            musicHandler.Load();
        }


        protected override void UnloadContent()
        {

        }


        /// <summary>
        /// Only acts while the screenplay is in MapAction, so music started by any other screen
        /// keeps playing.
        /// </summary>
        public void PauseMusic()
        {
            if (gameCore.screenplay.gameStatus == GameScreenplayStatus.MapAction)
            {
                musicHandler.MapActionPause(true);
            }
        }

        /// <summary>
        /// Mirrors PauseMusic and likewise only acts in MapAction.
        /// </summary>
        public void ResumeMusic()
        {
            if (gameCore.screenplay.gameStatus == GameScreenplayStatus.MapAction)
            {
                musicHandler.MapActionPause(false);
            }
        }




        /// <summary>
        /// Switches update and draw together, so a component is either fully running or fully off.
        /// </summary>
        private void SetDGC(DrawableGameComponent dgc, bool active)
        {

            dgc.Enabled = active;
            dgc.Visible = active;
        }

        /// <summary>
        /// Used for DeleteConfirm. It leaves the arrow on, stops and hides the map, and turns off
        /// the listed screens; nameScreen and colorScreen are not touched here.
        /// </summary>
        private void OnlyArrow()
        {

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);            
            SetDGC(transitionScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(false);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Returns to normal play. It shows and runs the map group and hides every overlaid screen
        /// except the arrow.
        /// </summary>
        private void MapAction()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);            
            SetDGC(transitionScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            // Cleared so FSMTransitions, which reads transitionScreen.Started, does not still see
            // a finished transition as running.
            transitionScreen.Started = false;

            // Resets to -1, the same value stored after every SetupMenu, so the status from the
            // menu just closed is not passed to FSMTransitions again on the next frame.
            menu.MenuStatus = -1;

            ShowMapAction(true);
            ActiveMapAction(true);
        }

        /// <summary>
        /// Shows the map frozen under the transition screen, which draws on top at order 9.
        /// </summary>
        private void MapTransition()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);
            SetDGC(transitionScreen, true);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            menu.MenuStatus = -1;
            
            ShowMapAction(true);
            ActiveMapAction(false);

            // The music handler is asked with the current Started flag. Only when it returns true
            // is the transition marked as a non-inn transition and started, which FSMTransitions
            // then sees as its third input.
            if (musicHandler.MapTransition(transitionScreen.Started))
            {
                transitionScreen.Inn = false;
                transitionScreen.Started = true;
            }
        }

        /// <summary>
        /// Builds the combat menu. "Attack" is always present; "Magic" is added only if the player
        /// knows at least one magic and the cheapest one costs no more than the current MP. For
        /// example, costs 5 and 8 with MP 6 add "Magic", but MP 4 leaves only "Attack".
        /// </summary>
        private void CombatMenu()
        {
            List<string> combatMenuNames = new List<string>();
            combatMenuNames.Add("Attack");
            // The Count check has to come first, because Min() throws InvalidOperationException on
            // an empty sequence.
            if (gameCore.player.magics.Count > 0)
            {
                if ((from m in gameCore.player.magics select m.Cost).Min() <= gameCore.player.MP)
                {
                    combatMenuNames.Add("Magic");
                }
            }
            menu.SetupMenu(combatMenuNames.ToArray(), MenuType.combat);
            menu.MenuStatus = -1;

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Shows the title screen with the map hidden and idle, after telling the music handler to
        /// start.
        /// </summary>
        private void Start()
        {
            musicHandler.Start();
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, true);
            SetDGC(menu, false);
            SetDGC(lore, false);            
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(false);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Unlike the other screen methods, this one does not call ShowMapAction or
        /// ActiveMapAction, so the map group keeps whatever state it had (off, since AddDGC, on
        /// first launch).
        /// </summary>
        private void Splash()
        {
            SetDGC(arrow, true);
            SetDGC(splash, true);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);
        }

        /// <summary>
        /// Changes no visibility. It only resets the flags that UpdateGameCore passes to
        /// FSMTransitions, and the typed name, so values from an earlier pass through these screens
        /// cannot trigger a transition at once.
        /// </summary>
        private void Init()
        {
            title.Reset();

            menu.MenuStatus = -1;
            characterScreen.Quit = false;
            characterScreen.Done = false;
            transitionScreen.Inn = false;
            transitionScreen.Started = false;
            loadCharacterScreen.Done = false;
            loadCharacterScreen.Delete = false;
            loadCharacterScreen.Started = false;

            nameScreen.Done = false;
            nameScreen.Name = "";
        }

        /// <summary>
        /// Hides the map and starts the transition screen in inn mode. Unlike MapTransition, it
        /// sets Inn and Started directly instead of waiting on the music handler's answer.
        /// </summary>
        private void InnTransition()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);
            SetDGC(transitionScreen, true);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(false);
            ActiveMapAction(false);

            musicHandler.InnTransition();

            transitionScreen.Inn = true;
            transitionScreen.Started = true;
        }


        /// <summary>
        /// Queries the database each time the start menu is entered. "CONTINUE LAST GAME" is
        /// enabled only when a backup player exists, "LOAD CHARACTER" only when at least one saved
        /// player exists, and "MAKE NEW CHARACTER" always. With no backup and two saved players,
        /// only the first entry is disabled.
        /// </summary>
        private void StartMenu()
        {
            menu.SetupMenu(
            new MenuItem[]
            {
                new MenuItem("CONTINUE LAST GAME", gameCore.db.CarregaPlayerBackup() != null),
                new MenuItem("LOAD CHARACTER", gameCore.db.CarregaListaPlayers().Count > 0),
                new MenuItem("MAKE NEW CHARACTER", true)
            }, MenuType.start, string.Empty);
            menu.MenuStatus = -1;

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(false);
            ActiveMapAction(false);

            musicHandler.StartMenu();
        }

        /// <summary>
        /// Shows only the name screen; FSMTransitions leaves this state based on nameScreen.Done.
        /// </summary>
        private void SetName()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, true);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ActiveMapAction(false);
            ShowMapAction(false);
        }

        /// <summary>
        /// Shows only the color screen; the FSM reads gameCore.PickedColor to leave it.
        /// </summary>
        private void SetColor()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, true);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ActiveMapAction(false);
            ShowMapAction(false);
        }

        /// <summary>
        /// Lists, upper-cased and all enabled, only the classes whose ClassMetadataID is 0, in the
        /// order GameContent.classes yields them.
        /// </summary>
        private void ClassMenu()
        {
            List<MenuItem> items = new List<MenuItem>();
            foreach (var n in from l in IxreNix.GameContent.classes where l.ClassMetadataID == 0 select l)
            {
                MenuItem item = new MenuItem(n.Name.ToUpper(), true);
                items.Add(item);
            }

            menu.SetupMenu(items.ToArray(), MenuType.classe, "CHOOSE YOUR CLASS");
            menu.MenuStatus = -1;

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(false);
            ActiveMapAction(false);
        }

        /// <summary>
        /// LoadData runs each time this screen is entered, so the list it shows is re-read rather
        /// than kept from an earlier visit.
        /// </summary>
        private void LoadScreen()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, true);
            loadCharacterScreen.LoadData();

            ShowMapAction(false);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Shows the character screen with the map off; its Done and Quit flags are the FSM's
        /// seventh and eighth inputs.
        /// </summary>
        private void CharacterScreen1()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, true);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(false);
            ActiveMapAction(false);

            musicHandler.CharacterScreen1();
        }

        /// <summary>
        /// Confirmation menu with two entries; the chosen entry reaches the FSM only through
        /// menu.MenuStatus.
        /// </summary>
        private void DeleteMenu()
        {
            menu.SetupMenu(new string[] { "DELETE CHARACTER", "DO NOT DO IT" }, MenuType.delete);
            menu.MenuStatus = -1;

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(false);
            ActiveMapAction(false);


        }

        /// <summary>
        /// The four item and equipment entries are always listed. "Save" is added only when the
        /// current map is neither Room nor Shop, so inside a shop the menu has four entries.
        /// </summary>
        private void WorldMenu()
        {
            List<string> l = new List<string>() { 
                "Use Item", "Equipament", "Pick Up", "Drop" };
            if (gameCore.player.board.Map != (int)MapsNome.Room && gameCore.player.board.Map != (int)MapsNome.Shop)
            {
                l.Add("Save");
            }
            menu.SetupMenu(l.ToArray(), MenuType.world);            
            menu.MenuStatus = -1;

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Lists only the magics the player can pay for now, in their list order, so menu positions
        /// follow this filtered sequence rather than player.magics. For example, costs 3, 10 and 4
        /// with MP 5 list the first and third magic.
        /// </summary>
        private void MagicMenu()
        {
            List<string> names = new List<string>();
            foreach (var name in from m in gameCore.player.magics where m.Cost <= gameCore.player.MP select m.Name)
            {
                names.Add(name);
            }
            menu.SetupMenu(names.ToArray(), MenuType.combat);
            menu.MenuStatus = -1;


            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Keeps the map visible but frozen behind the lore text, which draws above it at order 8.
        /// </summary>
        private void ShowLore()
        {
            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, false);
            SetDGC(lore, true);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Lists only inventory items whose type is usable.
        /// </summary>
        private void ItemMenuUseItem()
        {
            List<string> names = new List<string>();
            foreach (var name in from it in gameCore.player.inventory where it.itemType.IsUsable == true select it.Name)
            {
                names.Add(name);
            }
            menu.SetupMenu(names.ToArray(), MenuType.item);
            menu.MenuStatus = -1;


            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Lists only non-usable inventory items and appends " (E)" to those found in the player's
        /// equipped set.
        /// </summary>
        private void ItemMenuEquip()
        {
            List<string> names = new List<string>();
            foreach (var it in from it in gameCore.player.inventory where it.itemType.IsUsable == false select it)
            {
                if (gameCore.player.equip.allEquip.Contains(it))
                {
                    names.Add(it.Name + " (E)");
                }
                else
                {
                    names.Add(it.Name);
                }
            }
            menu.SetupMenu(names.ToArray(), MenuType.item);
            menu.MenuStatus = -1;


            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Every item but the keys is listed here, as DropItem counts them, equipped ones included and
        /// marked with " (E)".
        /// </summary>
        private void ItemMenuDrop()
        {
            List<string> names = new List<string>();
            // Reads player.items rather than the inventory list used by the other item menus.
            foreach (var it in gameCore.player.items)
            {
                if (gameCore.player.equip.allEquip.Contains(it))
                {
                    names.Add(it.Name + " (E)");
                }
                else
                {
                    names.Add(it.Name);
                }
            }
            menu.SetupMenu(names.ToArray(), MenuType.item);
            menu.MenuStatus = -1;

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }

        /// <summary>
        /// Lists every entry of gameCore.drops; no distance check is made here.
        /// </summary>
        private void ItemMenuPickUp()
        {
            List<string> names = new List<string>();
            foreach (var it in gameCore.drops)
            {
                names.Add(it.Name);
            }
            menu.SetupMenu(names.ToArray(), MenuType.item);
            menu.MenuStatus = -1;

            SetDGC(arrow, true);
            SetDGC(splash, false);
            SetDGC(title, false);
            SetDGC(menu, true);
            SetDGC(lore, false);
            SetDGC(transitionScreen, false);
            SetDGC(nameScreen, false);
            SetDGC(colorScreen, false);
            SetDGC(characterScreen, false);
            SetDGC(loadCharacterScreen, false);

            ShowMapAction(true);
            ActiveMapAction(false);
        }


        /// <summary>
        /// Controls only updating, not drawing. Screens that leave the map visible but frozen call
        /// this with false and ShowMapAction with true. The music handler is told about every
        /// change of this flag.
        /// </summary>
        private void ActiveMapAction(bool active)
        {
            tileEngine.Enabled = active;
            human.Enabled = active;
            nPCsXNA.Enabled = active;
            enemiesXNA.Enabled = active;
            bossesXNA.Enabled = active;
            openablesXNA.Enabled = active;
            dropsXNA.Enabled = active;
            overlayXNA.Enabled = active;

            musicHandler.MapAction(active);
        }

        /// <summary>
        /// Controls only drawing of the map group; updating is left to ActiveMapAction.
        /// </summary>
        private void ShowMapAction(bool show)
        {
            tileEngine.Visible = show;
            human.Visible = show;
            nPCsXNA.Visible = show;
            enemiesXNA.Visible = show;
            bossesXNA.Visible = show;
            openablesXNA.Visible = show;
            dropsXNA.Visible = show;
            overlayXNA.Visible = show;
        }

        /// <summary>
        /// Runs only when StatusChange is set and clears it at the end, so each status change
        /// reconfigures the screens once. Statuses not listed here, such as AttackResolve, change
        /// nothing but still clear the flag.
        /// </summary>
        private void GameInterface()
        {
            //executa as funcoes necessarias abaixo para atualizar a interface
            switch (gameCore.screenplay.gameStatus)
            {
                case GameScreenplayStatus.Splash:
                    Splash();
                    break;
                case GameScreenplayStatus.Init:
                    Init();
                    break;
                case GameScreenplayStatus.Start:
                    Start();
                    break;
                case GameScreenplayStatus.StartMenu:
                    StartMenu();
                    break;
                case GameScreenplayStatus.InnArrival:
                    // The character screen flags are cleared on inn arrival, so FSMTransitions
                    // does not read a leftover Done or Quit from an earlier visit.
                    characterScreen.Quit = false;
                    characterScreen.Done = false;
                    InnTransition();
                    break;
                case GameScreenplayStatus.SetName:
                    SetName();
                    break;
                case GameScreenplayStatus.SetColor:
                    SetColor();
                    break;
                case GameScreenplayStatus.ClassMenu:
                    ClassMenu();
                    break;
                case GameScreenplayStatus.LoadScreen:
                    LoadScreen();
                    break;
                case GameScreenplayStatus.CharacterScreen:
                    CharacterScreen1();
                    break;
                // Continuing, starting a game and the map, room and shop transitions only point
                // the tile engine at the board manager's current map; the screen switch itself
                // comes with a later status.
                case GameScreenplayStatus.ContinueGame:
                    tileEngine.ResetTileEngine(gameCore.boardManager.map);
                    break;
                case GameScreenplayStatus.InitGame:
                    tileEngine.ResetTileEngine(gameCore.boardManager.map);
                    break;
                case GameScreenplayStatus.TalkNarrator:
                    // Narrator text is shown only when there is lore to show; otherwise this
                    // status changes nothing on screen.
                    if (gameCore.screenplay.currentLore != null) goto case GameScreenplayStatus.TalkNPC;
                    break;
                case GameScreenplayStatus.TalkNPC:
                    lore.SetContent(gameCore.screenplay.currentLore);
                    ShowLore();
                    break;
                case GameScreenplayStatus.CombatMenu:
                    CombatMenu();
                    break;
                case GameScreenplayStatus.MagicMenu:
                    MagicMenu();
                    break;
                case GameScreenplayStatus.WorldMenu:
                    WorldMenu();
                    break;
                case GameScreenplayStatus.UseItemMenu:
                    ItemMenuUseItem();
                    break;
                case GameScreenplayStatus.EquipMenu:
                    ItemMenuEquip();
                    break;
                case GameScreenplayStatus.DropItemMenu:
                    ItemMenuDrop();
                    break;
                case GameScreenplayStatus.PickUpMenu:
                    ItemMenuPickUp();
                    break;
                case GameScreenplayStatus.MapAction:
                    MapAction();
                    break;
                case GameScreenplayStatus.MapTransition:
                    // The tile engine is reset to the new map before MapTransition shows it under
                    // the transition screen.
                    tileEngine.ResetTileEngine(gameCore.boardManager.map);
                    MapTransition();
                    break;
                case GameScreenplayStatus.Map2RoomTransition:
                    tileEngine.ResetTileEngine(gameCore.boardManager.map);
                    break;

                case GameScreenplayStatus.Map2ShopTransition:
                    tileEngine.ResetTileEngine(gameCore.boardManager.map);
                    break;

                case GameScreenplayStatus.Room2MapTransition:
                    tileEngine.ResetTileEngine(gameCore.boardManager.map);
                    break;

                case GameScreenplayStatus.Shop2MapTransition:
                    tileEngine.ResetTileEngine(gameCore.boardManager.map);
                    break;
                case GameScreenplayStatus.DeleteMenu:
                    DeleteMenu();
                    break;

                case GameScreenplayStatus.DeleteConfirm:
                    OnlyArrow();
                    break;
            }
            gameCore.screenplay.StatusChange = false;
        }

        /// <summary>
        /// Runs once per frame before the components update. Its steps are movement, a music check
        /// during the transition middle, the FSM step, any screen switch, end-of-game music, player
        /// input and targeting, and finally sound.
        /// </summary>
        private void UpdateGameCore()
        {
            if (gameCore.screenplay.gameStatus == GameScreenplayStatus.MapAction || 
                gameCore.screenplay.gameStatus == GameScreenplayStatus.AttackResolve)
            {
                // Movement advances only during free map play and while an attack is being
                // resolved.
                gameCore.UpdateMove();
            }

            // In the middle of a map transition, once the music handler reports true, Started is
            // cleared. FSMTransitions receives that false value in the same frame, just below.
            if (gameCore.screenplay.gameStatus == GameScreenplayStatus.MapTransitionMiddle2)
            {
                if (musicHandler.UpdateGameCore())
                {
                    if (transitionScreen.Started)
                        transitionScreen.Started = false;
                }                
            }

            // The eleven arguments are read from component state as the components left it in the
            // previous frame, because base.Update runs after this method in Update.
            gameCore.screenplay.FSMTransitions(
                   menu.MenuStatus,                                         //0 menu
                   lore.Enabled,                                            //1 txt lore/npc
                   transitionScreen.Started,                                //2 transitionScreen
                   splash.Done,                                             //3 splash
                   title.Done,                                              //4 title
                   nameScreen.Done,                                         //5 name screen
                   characterScreen.Done,                                    //6 character screen 1
                   characterScreen.Quit,                                    //7 character screen 2                  
                   gameCore.PickedColor,                                    //8 pickcolor screen
                   loadCharacterScreen.Done,                                //9 load character screen
                   loadCharacterScreen.Delete                               //10 load character screen - Delete screen
                );

            if (gameCore.screenplay.StatusChange) GameInterface();

            // Both finish flags and the music handler must agree. Clearing both flags makes this
            // block run once, after which the character screen music is started.
            if (gameCore.Finish && gameCore.Finish2 && musicHandler.FinishMusic())
            {
                gameCore.Finish2 = gameCore.Finish = false;                
                musicHandler.CharacterScreen1();

            }


            // Order matters here. Act1 is read first, then any queued target is consumed or kept,
            // then a new touch target is queued. Act2 is computed last, so it checks the target
            // queued in this same frame.
            if (gameCore.player.Alive)
            {
                gameCore.UpdatePlayerSurroundings();
                
                UpdatePlayerAct1();
                UpdateSeekTarget();
                UpdateTouchState();
                UpdatePlayerAct2();
                
                UpdateOverlays();
            }
            soundHandler.UpdateSound();
        }        

        /// <summary>
        /// Copies the player component's pressed state into the player as Act1, which the following
        /// steps read.
        /// </summary>
        private void UpdatePlayerAct1()
        {

            //Define se o jogador toca em um alvo
            gameCore.player.Act1 = human.Pressed;
        }

        /// <summary>
        /// Act2 is true only while pressed with a queued target whose tile lies inside the player's
        /// ExpandedSquare. The Count test must come first, because Peek on an empty Queue throws
        /// InvalidOperationException.
        /// </summary>
        private void UpdatePlayerAct2()
        {
            if (gameCore.player.Act1)
            {
                gameCore.player.Act2 = (gameCore.player.board.target.Count > 0) &&
                    gameCore.player.board.ExpandedSquare().Contains(
                    new Point(gameCore.player.board.target.Peek().X, gameCore.player.board.target.Peek().Y));
            }
            else
            {
                gameCore.player.Act2 = false;
            }

        }

        /// <summary>
        /// While pressed, the old target is dropped and one new target is chosen, in this priority:
        /// a transition tile in the 5 by 5 area, an enemy, a chest, a dropped item, and finally the
        /// tile itself. A tile that is out of view or blocked is queued as it is, without
        /// adjustment. If AdjustTarget returns null, nothing is queued.
        /// </summary>
        private void UpdateTouchState()
        {

            if (gameCore.player.Act1)//jogador pressionado
            {

                gameCore.player.board.target.Clear();

                // The map tile that the tile engine reports for the current screen position;
                // ScreenMapPosition is called once per coordinate.
                int x = tileEngine.ScreenMapPosition().X;
                int y = tileEngine.ScreenMapPosition().Y;

                //verifica se existe alguma inimigo ou item nessa região
                Pair<int, int> target = null;

                //Verifica se um tile de transição esta perto
                target = AdjustPositionTransition(new Pair<int, int>(x, y));

                if (target == null) target = AdjustPositionEnemy(new Pair<int, int>(x, y));
                if (target == null) target = AdjustPositionChest(new Pair<int, int>(x, y));
                if (target == null) target = AdjustPositionItem(new Pair<int, int>(x, y));

                if (target == null)
                {
                    target = new Pair<int, int>(x, y);
                    if (InBounds(target.X, target.Y) && !gameCore.boardManager.map.BlockedTile(target.X, target.Y))
                    {
                        //verifica se o target colide com alguma coisa, se colidir faz o ajuste               
                        target = AdjustTarget(target);
                    }

                }

                if (target != null) gameCore.player.board.target.Enqueue(target);
            }
        }


        /// <summary>
        /// Probes a 3 by 3 square anchored one tile up and left of the given tile, with each
        /// coordinate clamped at 0. For example, (0,5) anchors at (0,4) instead of (-1,4). It
        /// returns a copy of the position of the first drop whose square intersects the probe.
        /// </summary>
        private Pair<int, int> AdjustPositionItem(Pair<int, int> target)
        {

            BoardElement be = new BoardElement();
            be.worldMapPosition = new Pair<int, int>(target.X - 1 < 0 ? 0 : target.X - 1, target.Y - 1 < 0 ? 0 : target.Y - 1);
            be.graphicMetadata.Size = new Pair<int, int>(3, 3);

            Item item = gameCore.drops.Find(
                        l => l.board.Square().Intersects(be.Square()));
            if (item != null)
            {
                return (Pair<int, int>)item.board.worldMapPosition.Clone();
            }
            else
                return null;
        }

        /// <summary>
        /// Same 3 by 3 probe as for items, but it matches only openables of type Chest and returns
        /// a copy of that chest's position.
        /// </summary>
        private Pair<int, int> AdjustPositionChest(Pair<int, int> target)
        {
            BoardElement be = new BoardElement();
            be.worldMapPosition = new Pair<int, int>(target.X - 1 < 0 ? 0 : target.X - 1, target.Y - 1 < 0 ? 0 : target.Y - 1);
            be.graphicMetadata.Size = new Pair<int, int>(3, 3);

            Openable openable = gameCore.openables.Find(
                        l => l.board.Square().Intersects(be.Square()) &&
                        l.type == OpenableType.Chest
                        );
            if (openable != null)
            {
                return (Pair<int, int>)openable.board.worldMapPosition.Clone();
            }
            else
                return null;
        }


        /// <summary>
        /// Same probe as for items, but it returns the enemy's own position object rather than a
        /// Clone. The queued target therefore shares that object with the enemy.
        /// </summary>
        private Pair<int, int> AdjustPositionEnemy(Pair<int, int> target)
        {
            BoardElement be = new BoardElement();
            be.worldMapPosition = new Pair<int, int>(target.X - 1 < 0 ? 0 : target.X - 1, target.Y - 1 < 0 ? 0 : target.Y - 1);
            be.graphicMetadata.Size = new Pair<int, int>(3, 3);

            Enemy enemy = gameCore.enemies.Find(
                        l => l.board.Square().Intersects(be.Square()));
            if (enemy != null)
            {
                return enemy.board.worldMapPosition;
            }
            else
                return null;
        }

        /// <summary>
        /// Works only when a target is queued. If the player is stopped, a direction is computed
        /// with BoardPathFinder.Wise, and in that same frame the head target is dequeued, as it
        /// also is on arrival. The rest of the queue is kept only while the player still presses,
        /// an NPC is in front, and the board manager confirms an NPC around the target; otherwise
        /// the queue is emptied.
        /// </summary>
        private void UpdateSeekTarget()
        {
            if (gameCore.player.board.target.Count > 0)
            {
                if ((int)gameCore.player.board.moveStatus == (int)MoveStatus.Stop)
                {
                    gameCore.player.SetArrow(BoardPathFinder.Wise(gameCore.player.board));
                }
                if (((int)gameCore.player.board.moveStatus == (int)MoveStatus.Stop) ||
                    ((gameCore.player.board.worldMapPosition.X == gameCore.player.board.target.Peek().X) &&
                    (gameCore.player.board.worldMapPosition.Y == gameCore.player.board.target.Peek().Y)))
                {

                    gameCore.player.board.target.Dequeue();
                    if (!gameCore.player.Act1 || gameCore.player.board.Surroundings[(int)MDirection.Front].Item1 != BoardElementType.NPC
                        || !gameCore.boardManager.CheckTargetSurrounding(BoardElementType.NPC)
                        )
                        gameCore.player.board.target.Clear();
                }
            }
        }

        /// <summary>
        /// Updates the door overlay, then the shop overlay; both run only while the player is
        /// alive.
        /// </summary>
        private void UpdateOverlays()
        {
            gameCore.overlayManager.UpdateOverlayDoor();
            gameCore.overlayManager.UpdateOverlayShop();
        }

        /// <summary>
        /// A tile counts as in bounds only if it lies within the tiles now on screen and inside the
        /// map. The screen span is measured from the tile engine's world position plus (screen size
        /// + offset) / TileSize, with the upper bound included. For example, a width of 800, offset
        /// 0 and tile size 40 allow x from the left tile through left + 20.
        /// </summary>
        private bool InBounds(int x, int y)
        {
            return (x >= TileEngineXNA.worldMapPosition.X &&
                x <= TileEngineXNA.worldMapPosition.X +
                (TileEngineXNA.ScreenPosition.Width + TileEngineXNA.Offset.X) / GameGraphic.TileSize &&
                y >= TileEngineXNA.worldMapPosition.Y &&
                y <= TileEngineXNA.worldMapPosition.Y + (TileEngineXNA.ScreenPosition.Height +
                TileEngineXNA.Offset.Y) / GameGraphic.TileSize &&
                x >= 0 && y >= 0 &&
                x < gameCore.boardManager.map.mapWidth && y < gameCore.boardManager.map.mapHeight);
        }


        /// <summary>
        /// Scans a 5 by 5 block centred on p, column by column from the left and top to bottom
        /// within each column. The first tile for which TransitionTo is not -1 wins, so the
        /// leftmost, then topmost, transition tile is chosen.
        /// </summary>
        private Pair<int, int> AdjustPositionTransition(Pair<int, int> p)
        {

            for (int i = p.X - 2; i < p.X + 3; i++)
            {
                for (int j = p.Y - 2; j < p.Y + 3; j++)
                {
                    Pair<int, int> newPair = new Pair<int, int>(i, j);
                    if (gameCore.boardManager.map.TransitionTo(newPair) != -1)
                    {                        
                        return newPair;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Tests the target with a probe the size of the player. If the probe is blocked or
        /// overlaps an NPC, and the target is not inside an NPC area, nearby anchors are searched
        /// up and to the left. Otherwise the board manager's AdjustTargetInside decides.
        /// </summary>
        private Pair<int, int> AdjustTarget(Pair<int, int> target)
        {
            BoardElementMobile be = new BoardElementMobile();
            // The probe holds the caller's own target object, so the diagonal steps below also
            // move that pair.
            be.worldMapPosition = target;
            be.graphicMetadata.Size = (Pair<int, int>)gameCore.player.board.graphicMetadata.Size.Clone();

            int i = 0;

            //faz o primeiro teste se o alvo colide com um tile bloqueado ou
            if (gameCore.boardManager.map.BlockedSquare(be) ||
                gameCore.boardManager.CheckTargetOutsideIntersect(be, BoardElementType.NPC)
                )
            {
                //caso o target esteja no centro de alguma sala
                if (!gameCore.boardManager.CheckTargetInside(be, BoardElementType.NPC))
                {
                    // Each pass walks from the current anchor up its column and then left along
                    // its row, with both walks shortening as i grows, and then moves the anchor
                    // one tile diagonally up-left. For a 2 by 2 player, pass 0 tests (x,y),
                    // (x,y-1), (x,y) and (x-1,y). Pass 1 tests (x-1,y-1) once in each walk. The
                    // first tile that is neither blocked nor an NPC is returned.
                    for (i = 0; i < Math.Max(be.graphicMetadata.Size.X, be.graphicMetadata.Size.Y); i++)
                    {
                        //testa os tiles da coluna
                        BoardElementMobile be2 = new BoardElementMobile();
                        be2.worldMapPosition = (Pair<int, int>)be.worldMapPosition.Clone();
                        be2.graphicMetadata.Size = (Pair<int, int>)be.graphicMetadata.Size.Clone();

                        for (int j = i; j < be.graphicMetadata.Size.Y; j++)
                        {
                            if (!gameCore.boardManager.map.BlockedSquare(be2) &&
                                !gameCore.boardManager.CheckTarget(be2, BoardElementType.NPC)
                                )
                            {
                                return be2.worldMapPosition;
                            }
                            be2.worldMapPosition.Y--;
                        }
                        //testa os tiles da linha
                        be2.worldMapPosition = (Pair<int, int>)be.worldMapPosition.Clone();

                        for (int j = i; j < be.graphicMetadata.Size.X; j++)
                        {
                            if (!gameCore.boardManager.map.BlockedSquare(be2) &&
                                !gameCore.boardManager.CheckTarget(be2, BoardElementType.NPC)
                                )
                            {
                                return be2.worldMapPosition;
                            }
                            be2.worldMapPosition.X--;
                        }
                        be.worldMapPosition.Y--;
                        be.worldMapPosition.X--;
                    }
                    // Every candidate is blocked or taken by an NPC, so no target is produced and
                    // UpdateTouchState queues nothing.
                    return null;
                }
            }

            return gameCore.boardManager.AdjustTargetInside(be, BoardElementType.NPC);
        }



        protected override void Update(GameTime gameTime)
        {
            // Game logic and screen switching run before base.Update, so components enabled by
            // GameInterface already update in this same frame.
            UpdateGameCore();

            base.Update(gameTime);
        }

        protected override void Draw(GameTime gameTime)
        {
            // Clears to black; everything visible is drawn by base.Draw, which draws the visible
            // components in DrawOrder.
            GraphicsDevice.Clear(Color.Black);
            spriteBatch.Begin();


            spriteBatch.End();

            base.Draw(gameTime);
        }


        /// <summary>
        /// Opens the page in an outside viewer through an ACTION_VIEW intent. activity must be set first,
        /// because the constructor does not set it.
        /// </summary>
        public void AdWebPage()
        {
            var uri = Android.Net.Uri.Parse ("http://arcade-homepage.example/");
            // ActionView leaves it to Android to choose an installed app that can handle the URI.
            var intent = new Intent (Intent.ActionView, uri);
            activity.StartActivity (intent);
        }


    }
}
