namespace LandeLix
{
    using System.Collections.Generic;
    using IxreNix;
    using Microsoft.Xna.Framework;
    using Microsoft.Xna.Framework.Graphics;

    using XnaRectangle = Microsoft.Xna.Framework.Rectangle;

    /// <summary>
    /// Component for drawing the Load Character Menu.
    /// </summary>
    public class LoadCharacterScreen : DrawableGameComponent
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
        /// Rectangle for Up Button.
        /// </summary>
        private Rectangle upRect;

        /// <summary>
        /// Rectangle for Down Button.
        /// </summary>
        private Rectangle downRect;

        /// <summary>
        /// Rectangle for Delete Button.
        /// </summary>
        private Rectangle deleteRect;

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
        /// Boolean for deleting the character
        /// </summary>
        public bool Delete;

        /// <summary>
        /// players is null until LoadData runs, and Update and Draw index it, so LoadData must be
        /// called before this screen is shown.
        /// </summary>
        private List<Player> players;

        /// <summary>
        /// index is the hero currently shown and is meant to stay within 0 to players.Count - 1.
        /// </summary>
        private int index;

        private int ts;
        private int sw;
        private int sh;
        private int rw;
        private int rx;
        private int rh;
        private int ry;
        private int timer = 0;
        private int timer2 = 0;
        private int cycle = 0;

        private bool animationStatus;

        /// <summary>
        /// Constructor.
        /// </summary>
        public LoadCharacterScreen(Game game, GameCore gameCore)
            : base(game)
        {
            this.gameCore = gameCore;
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
            spriteTileset = TextureHelper.GeraTextura(@"Content/bitmaps/map.png");

            spritePlayer.Add(TextureHelper.GeraTextura(@"Content/bitmaps/playerslargeblue.png"));
            spritePlayer.Add(TextureHelper.GeraTextura(@"Content/bitmaps/playerslargegreen.png"));
            spritePlayer.Add(TextureHelper.GeraTextura(@"Content/bitmaps/playerslargered.png"));

            spriteOverlay = TextureHelper.GeraTextura(@"Content/Interface/overlay.png");

            InitializaRects();

            base.Initialize();
        }

        /// <summary>
        /// Resets the result flags and reloads the saved heroes, so each visit starts at the first
        /// hero with fresh data.
        /// </summary>
        public void LoadData()
        {
            Done = false;
            Delete = false;
            // An empty list leaves players[index] out of range, which throws in DrawText,
            // DrawPlayer and a select or delete click.
            players = gameCore.CarregaListaPlayers();
            index = 0;
        }

        private void InitializaRects()
        {
            Pair<int, int> upButton = new Pair<int, int>(275, 10);
            Pair<int, int> downButton = new Pair<int, int>(275, 280);
            Pair<int, int> deleteButton = new Pair<int, int>(470, 20);

            upRect = ResolutionHelper.virtualRectAspectRatio(upButton, 64, 64);
            downRect = ResolutionHelper.virtualRectAspectRatio(downButton, 64, 64);
            deleteRect = ResolutionHelper.virtualRectAspectRatio(deleteButton, 64, 64);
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
            sh = IxreNix.GameGraphic.ScreenHeight / ts;

            // Sets Rectangle secundary size.
            rw = sw - sw / 2;
            rx = rw / 2;
            rh = sh / 4;
            // Example: sw 40, sh 24 gives rw 20, rx 10, rh 6, ry 9.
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
            // A flip happens every eighth Update call and a cycle step every eighth flip, the same
            // timing as CharacterScreen.
            if (timer++ > 6)
            {
                animationStatus = !animationStatus;
                timer = 0;

                if (timer2++ > 6)
                {
                    timer2 = 0;
                    cycle++;

                    if (cycle > 3)
                    {
                        cycle = 0;
                    }
                }
            }

            if (Arrow.LeftClick)
            {
                // Delete is cleared on each click, so it stays true only when this click pressed
                // the delete button.
                Delete = false;
                // The up and down checks guard the list bounds, so index cannot leave the list
                // through these buttons.
                if (ClickedOnUp())
                {
                    index--;
                }

                if (ClickedOnDown())
                {
                    index++;
                }

                // Delete runs before select, so a click hitting both still sets Delete; select
                // then sets the same ID and Done again.
                if (ClickedOnDelete())
                {
                    DeleteAction();
                }

                if (Select())
                {
                    // Only the chosen ID is handed back through gameCore; the caller reads Done
                    // and Delete to decide what to do with it.
                    gameCore.PickedPlayerID = players[index].ID;
                    Done = true;
                }

                Arrow.LeftClick = false;
            }

            base.Update(gameTime);
        }

        private void DeleteAction()
        {
            // The screen deletes nothing itself. It marks the hero and finishes with Delete set,
            // and the caller acts on that.
            gameCore.PickedPlayerID = players[index].ID;
            Done = true;
            Delete = true;
        }

        private bool Select()
        {
            Vector2 clickPosition = ResolutionHelper.virtualPosition(Arrow.Position);
            // The select area is the hero portrait, placed where DrawPlayer draws it at 64,144.
            return ResolutionHelper.virtualRect(new Vector2(64, 144), 64, 64).Contains(clickPosition);
        }

        /// <summary>
        /// Verify if the player clicked on the up button.
        /// </summary>
        /// <returns>True or False.</returns>
        private bool ClickedOnUp()
        {
            // At the first hero the up button is not drawn, so clicks on its area are ignored.
            if (index > 0)
            {
                Vector2 clickPosition = ResolutionHelper.virtualPosition(Arrow.Position);
                return upRect.Contains(clickPosition.X, clickPosition.Y);
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Verify if the player clicked on the down button.
        /// </summary>
        /// <returns>True or False.</returns>
        private bool ClickedOnDown()
        {
            // At the last hero the down button is not drawn, so clicks on its area are ignored.
            if (index < players.Count - 1)
            {
                Vector2 clickPosition = ResolutionHelper.virtualPosition(Arrow.Position);
                return downRect.Contains(clickPosition.X, clickPosition.Y);
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Verify if the player clicked on the delete button.
        /// </summary>
        /// <returns>True or False.</returns>
        private bool ClickedOnDelete()
        {
            Vector2 clickPosition = ResolutionHelper.virtualPosition(Arrow.Position);
            return deleteRect.Contains(clickPosition.X, clickPosition.Y);
        }

        /// <summary>
        /// Draw Loop
        /// </summary>
        /// <param name="gameTime">GameTime instance.</param>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch.Begin();

            DrawBackground();
            DrawText();
            DrawPlayer();
            DrawOverlay();

            SpriteBatch.End();

            base.Draw(gameTime);
        }

        private void DrawOverlay()
        {
            XnaRectangle source;

            // The arrows are drawn only under the same conditions that enable their clicks, so a
            // hidden button never responds.
            if (index > 0)
            {
                source = new XnaRectangle(1561, 131, 128, 128);
                SpriteBatch.Draw(spriteOverlay, upRect, source, Color.White);
            }

            if (index < players.Count - 1)
            {
                source = new XnaRectangle(1561, 1, 128, 128);
                SpriteBatch.Draw(spriteOverlay, downRect, source, Color.White);
            }

            source = new XnaRectangle(1431, 1, 128, 128);
            SpriteBatch.Draw(spriteOverlay, deleteRect, source, Color.White);
        }

        /// <summary>
        /// Translates which cycle is the player at.
        /// </summary>
        /// <returns>Cycle index.</returns>
        private int translateCycle()
        {
            switch (cycle)
            {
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
            // Example: ClassID 1 gives x 136, or 204 on the alternate frame. The rows are 68
            // pixels apart.
            int multx = players[index].ClassID * 68 * 2;
            multx += animationStatus ? 68 : 0;

            int multy = translateCycle() * 68;

            // The hero's board colour selects which coloured sheet is drawn, as in
            // CharacterScreen.
            int colorId = ColorHelper.GetSpriteIndex((eMSXColor)players[index].board.graphicMetadata.Color);

            SpriteBatch.Draw(spritePlayer[colorId], ResolutionHelper.virtualRect(new Vector2(64, 144), 64, 64), new XnaRectangle(multx, multy, 66, 66), Color.White);
        }

        /// <summary>
        /// Draws the background, tiling it.
        /// </summary>
        private void DrawBackground()
        {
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
            string name = players[index].Name;
            string card = players[index].ClassName;
            string level = players[index].Level.ToString();
            string placa = players[index].DungeonMaster ? "Dungeon Master" : players[index].LevelName;
            string hp = players[index].HP.ToString();
            string maxhp = players[index].MaxHP.ToString();
            string gold = players[index].Gold.ToString();

            // The large frame holds the text block starting at column 10; the smaller frame drawn
            // after it outlines the portrait area.
            bordertype.Draw(new Pair<int, int>(2, 6), new Pair<int, int>(32, 10));
            teletype.DrawStringGrid(string.Format("NAME   {0}", name), new Vector2(10, 7), 1);
            teletype.DrawStringGrid(string.Format("CLASS  {0}", card), new Vector2(10, 9), 1);
            teletype.DrawStringGrid(string.Format("LEVEL  {0} {1}", level, placa), new Vector2(10, 11), 1);
            teletype.DrawStringGrid(string.Format("HP/MAX {0}/{1}", hp, maxhp), new Vector2(10, 13), 1);
            teletype.DrawStringGrid(string.Format("GOLD   {0}", gold), new Vector2(10, 15), 1);

            bordertype.Draw(new Pair<int, int>(3, 8), new Pair<int, int>(6, 5));
        }
    }
    
}
