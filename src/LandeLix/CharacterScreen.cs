namespace LandeLix
{
    using System.Collections.Generic;
    using IxreNix;
    using Microsoft.Xna.Framework;
    using Microsoft.Xna.Framework.Graphics;

    using XnaRectangle = Microsoft.Xna.Framework.Rectangle;

    /// <summary>
    /// Component for drawing the Main Character Menu.
    /// </summary>
    public class CharacterScreen : DrawableGameComponent
    {
        #region Geographics

        /// <summary>
        /// Sprite Batch.
        /// </summary>
        public SpriteBatch SpriteBatch { get; private set; }

        /// <summary>
        /// Game instance.
        /// </summary>
        private Game game;

        /// <summary>
        /// Tileset texture.
        /// </summary>
        private Texture2D spriteTileset;

        /// <summary>
        /// Overlay buttons texture.
        /// </summary>
        private Texture2D spriteOverlay;

        /// <summary>
        /// Teletype for printing text.
        /// </summary>
        private Teletype teletype;

        /// <summary>
        /// Border function to print menu borders.
        /// </summary>
        private Bordertype bordertype;

        /// <summary>
        /// Game core instance.
        /// </summary>
        private GameCore gameCore;

        /// <summary>
        /// List that contains different colored player texture.
        /// </summary>
        private List<Texture2D> spritePlayer = new List<Texture2D>();

        /// <summary>
        /// Rectangle for Heal Button.
        /// </summary>
        private Rectangle healRect;

        /// <summary>
        /// Rectangle for Leave Button.
        /// </summary>
        private Rectangle leaveRect;

        /// <summary>
        /// Rectangle for Quit Button.
        /// </summary>
        private Rectangle quitRect;

        #endregion

        /// <summary>
        /// Boolean for starting or ending the screen.
        /// </summary>
        public bool Started;

        /// <summary>
        /// State of the screen when is done.
        /// </summary>
        public bool Done;

        /// <summary>
        /// Boolean for Quiting the game.
        /// </summary>
        public bool Quit;

        /// <summary>
        /// ts is the tile size in pixels; sw and sh are the screen width and height in whole tiles,
        /// set in LoadContent.
        /// </summary>
        private int ts;
        private int sw;
        private int sh;
        /// <summary>
        /// rw, rx, rh and ry describe a centred secondary rectangle in tile units. Example: sw 40,
        /// sh 24 gives rw 20, rx 10, rh 6, ry 9.
        /// </summary>
        private int rw;
        private int rx;
        private int rh;
        private int ry;
        /// <summary>
        /// timer counts Update calls between sprite frame flips; timer2 counts flips between cycle
        /// steps.
        /// </summary>
        private int timer = 0;
        private int timer2 = 0;
        /// <summary>
        /// cycle runs 0 to 3 and picks the sprite row through translateCycle.
        /// </summary>
        private int cycle = 0;

        private bool animationStatus;

        /// <summary>
        /// Constructor.
        /// </summary>
        public CharacterScreen(Game game, GameCore gameCore)
            : base(game)
        {
            this.gameCore = gameCore;
            // The content root is set before any asset is requested through this game instance.
            game.Content.RootDirectory = @"Content";
            this.game = game;

            this.Enabled = true;
            this.Visible = true;
        }

        /// <summary>
        /// Initialize the component.
        /// </summary>
        public override void Initialize()
        {
            // Textures load here rather than in LoadContent, so they are ready before the first
            // Draw.
            spriteTileset = TextureHelper.GeraTextura(@"Content/bitmaps/map.png");

            // The list order blue, green, red must match the indices returned by
            // ColorHelper.GetSpriteIndex, because DrawPlayer indexes this list with that value.
            spritePlayer.Add(TextureHelper.GeraTextura(@"Content/bitmaps/playerslargeblue.png"));
            spritePlayer.Add(TextureHelper.GeraTextura(@"Content/bitmaps/playerslargegreen.png"));
            spritePlayer.Add(TextureHelper.GeraTextura(@"Content/bitmaps/playerslargered.png"));

            spriteOverlay = TextureHelper.GeraTextura(@"Content/Interface/overlay.png");

            // Button positions are in virtual screen coordinates and are scaled to the device by
            // ResolutionHelper.
            Pair<int, int> healButton = new Pair<int, int>(380, 260);
            Pair<int, int> leaveButton = new Pair<int, int>(460, 260);
            Pair<int, int> quitButton = new Pair<int, int>(40, 260);

            healRect = ResolutionHelper.virtualRectAspectRatio(healButton, 64, 64);
            leaveRect = ResolutionHelper.virtualRectAspectRatio(leaveButton, 64, 64);
            quitRect = ResolutionHelper.virtualRectAspectRatio(quitButton, 64, 64);
            
            base.Initialize();
        }

        /// <summary>
        /// Load Content process for the component.
        /// </summary>
        protected override void LoadContent()
        {
            // Create a new SpriteBatch, which can be used to draw textures.
            SpriteBatch = new SpriteBatch(GraphicsDevice);

            // Sets the Tile Size.
            ts = IxreNix.GameGraphic.TileSize;

            // Sets W and H from screen resolution.
            sw = IxreNix.GameGraphic.ScreenWidth / ts;
            // Integer division drops any partial tile, so the tiled background can leave a strip
            // at the right or bottom edge.
            sh = IxreNix.GameGraphic.ScreenHeight / ts;

            // Sets Rectangle secundary size.
            rw = sw - sw / 2;
            rx = rw / 2;
            rh = sh / 4;
            ry = (sh / 2) - (rh / 2);

            teletype = new Teletype(game, SpriteBatch);
            bordertype = new Bordertype(game, SpriteBatch);

            base.LoadContent();
        }

        /// <summary>
        /// Update Loop.
        /// </summary>
        /// <param name="gameTime">GameTime instance.</param>
        public override void Update(GameTime gameTime)
        {
            // While the core reports Finish, clicks are ignored and the idle animation stays on
            // its first row.
            if (gameCore.Finish == false)
            {
                // The post-increment compares the old value, so a flip happens every eighth Update
                // call. A cycle step happens every eighth flip, or every 64 calls.
                if (timer++ > 6)
                {
                    animationStatus = !animationStatus;
                    timer = 0;

                    if (timer2++ > 6)
                    {
                        timer2 = 0;
                        cycle++;

                        // This keeps cycle inside the four cases that translateCycle maps.
                        if (cycle > 3)
                        {
                            cycle = 0;
                        }
                    }
                }

                if (Arrow.LeftClick)
                {
                    // The heal is saved at once, so leaving or quitting afterwards cannot lose it.
                    if (ClickedOnHeal())
                    {
                        gameCore.player.Heal();
                        gameCore.SavePlayer();
                    }

                    // Both flags are overwritten on every click, so a click outside a button
                    // resets Quit and Done to false.
                    Quit = ClickedOnQuit();
                    Done = ClickedOnLeave();

                    // The click is consumed here so it is handled once and not again on the next
                    // frame.
                    Arrow.LeftClick = false;
                }
            }
            else
            {
                cycle = 0;
            }

            base.Update(gameTime);
        }

        /// <summary>
        /// Verify if the player clicked on the quit button.
        /// </summary>
        /// <returns>True or False.</returns>
        private bool ClickedOnQuit()
        {
            // The touch position is converted to virtual coordinates so it matches the scaled
            // button rectangles.
            Vector2 clickPosition = ResolutionHelper.virtualPosition(Arrow.Position);
            return quitRect.Contains(clickPosition.X, clickPosition.Y);
        }

        /// <summary>
        /// Verify if the player clicked on the leave button.
        /// </summary>
        /// <returns>True or False.</returns>
        private bool ClickedOnLeave()
        {
            Vector2 clickPosition = ResolutionHelper.virtualPosition(Arrow.Position);
            return leaveRect.Contains(clickPosition.X, clickPosition.Y);
        }

        /// <summary>
        /// Verify if the player clicked on the heal button.
        /// </summary>
        /// <returns>True or False.</returns>
        private bool ClickedOnHeal()
        {
            Vector2 clickPosition = ResolutionHelper.virtualPosition(Arrow.Position);
            return healRect.Contains(clickPosition.X, clickPosition.Y);
        }

        /// <summary>
        /// Draw Loop
        /// </summary>
        /// <param name="gameTime">GameTime instance.</param>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch.Begin();

            // The draw order sets layering: background first, then text, then the hero, with the
            // buttons on top.
            DrawBackground();
            DrawText();
            DrawPlayer();
            DrawOverlay();

            SpriteBatch.End();

            base.Draw(gameTime);
        }

        /// <summary>
        /// Draw the overlay buttons.
        /// </summary>
        private void DrawOverlay()
        {
            // Each source rectangle is a 128x128 cell of the overlay atlas, scaled down into a
            // 64x64 virtual button.
            XnaRectangle source = new XnaRectangle(911, 1, 128, 128);
            SpriteBatch.Draw(spriteOverlay, healRect, source, Color.White);

            source = new XnaRectangle(261, 1, 128, 128);
            SpriteBatch.Draw(spriteOverlay, leaveRect, source, Color.White);

            source = new XnaRectangle(911, 131, 128, 128);
            SpriteBatch.Draw(spriteOverlay, quitRect, source, Color.White);
        }

        /// <summary>
        /// Translates which cycle is the player at.
        /// </summary>
        /// <returns>Cycle index.</returns>
        private int translateCycle()
        {
            switch (cycle)
            {
                // Maps each cycle step to a row in the hero sheet. Any value outside 0 to 3 falls
                // back to row 0.
                case 0:
                    return 6;
                case 1:
                    return 3;
                case 2:
                    return 1;
                case 3:
                    return 4;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Draws the player idle.
        /// </summary>
        private void DrawPlayer()
        {
            // Each class has two 68-pixel columns, one per frame. Example: ClassID 2 gives column
            // 272, or 340 on the alternate frame.
            int multx = gameCore.player.ClassID * 68 * 2;
            multx += animationStatus ? 68 : 0;

            // The rows are 68 pixels apart, so cycle 0 (row 6) starts at y 408.
            int multy = translateCycle() * 68;

            // The hero's board colour selects which coloured sheet in spritePlayer is drawn.
            int colorId = ColorHelper.GetSpriteIndex((eMSXColor)gameCore.player.board.graphicMetadata.Color);

            // A tileset tile is drawn first as a backdrop, and the hero is drawn over it at the
            // same spot.
            SpriteBatch.Draw(spriteTileset, ResolutionHelper.virtualRect(new Vector2(224, 16), 65, 67), new XnaRectangle(1, 1, 16, 16), Color.White);
            SpriteBatch.Draw(spritePlayer[colorId], ResolutionHelper.virtualRect(new Vector2(224, 16), 64, 64), new XnaRectangle(multx, multy, 66, 66), Color.White);
        }

        /// <summary>
        /// Draws the background, tiling it.
        /// </summary>
        private void DrawBackground()
        {
            // Every tile takes the same 19,1 cell of the tileset, which assumes that cell is ts
            // pixels square.
            for (int i = 0; i < sh; i++)
            {
                for (int j = 0; j < sw; j++)
                {
                    SpriteBatch.Draw(spriteTileset, 
                                     ResolutionHelper.virtualRectTile(
                                         new Vector2(j * ts, i * ts)), 
                                     new XnaRectangle(                                         
                                         19, 
                                         1, 
                                         ts, 
                                         ts), Color.White);
                }
            }
        }

        /// <summary>
        /// Draws text and borders.
        /// </summary>
        private void DrawText()
        {
            // Positions are text-grid cells. Each panel starts one cell left of and below its
            // label, so the value row sits inside the frame.
            teletype.DrawStringGrid("NAME", new Vector2(3, 1), 1);
            bordertype.Draw(new Pair<int, int>(2, 2), new Pair<int, int>(10, 2));
            teletype.DrawStringGrid(string.Format("{0}", gameCore.player.Name), new Vector2(3, 3), 1);

            teletype.DrawStringGrid(string.Format("LEVEL {0}", gameCore.player.Level), new Vector2(3, 6), 1);

            bordertype.Draw(new Pair<int, int>(2, 7), new Pair<int, int>(17, 2));

            // A Dungeon Master shows that title instead of the rank name for the level.
            string levelName = gameCore.player.DungeonMaster ? "Dungeon Master" : gameCore.player.LevelName;
            teletype.DrawStringGrid(string.Format("{0}", levelName), new Vector2(3, 8), 1);

            teletype.DrawStringGrid("GOLD", new Vector2(3, 11), 1);
            bordertype.Draw(new Pair<int, int>(2, 12), new Pair<int, int>(10, 2));
            teletype.DrawStringGrid(string.Format("{0}", gameCore.player.Gold), new Vector2(3, 13), 1);

            teletype.DrawStringGrid("CLASS", new Vector2(22, 1), 1);
            bordertype.Draw(new Pair<int, int>(21, 2), new Pair<int, int>(10, 2));
            teletype.DrawStringGrid(string.Format("{0}", gameCore.player.ClassName), new Vector2(22, 3), 1);

            teletype.DrawStringGrid("HP/MAX", new Vector2(22, 6), 1);
            bordertype.Draw(new Pair<int, int>(21, 7), new Pair<int, int>(10, 2));
            teletype.DrawStringGrid(string.Format("{0}/{1}", gameCore.player.HP, gameCore.player.MaxHP), new Vector2(22, 8), 1);
        }
    }    
}
