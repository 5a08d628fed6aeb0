using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// The screen between places: it fades in over the map and names where the hero arrives. A
    /// map transition lasts until Dungeon clears Started (when the music handler ends it); the
    /// inn transition ends itself after a fixed time.
    /// </summary>
    public class TransitionScreen : DrawableGameComponent
    {
        private static readonly TimeSpan FadeTime = TimeSpan.FromSeconds(0.5);
        private static readonly TimeSpan InnTime = TimeSpan.FromSeconds(2);

        /// <summary>
        /// True while the transition is on the screen.
        /// </summary>
        public bool Started;

        /// <summary>
        /// True for the arrival at the inn rather than at a map.
        /// </summary>
        public bool Inn;

        private GameCore gameCore;
        private TimeSpan shown;
        private bool wasStarted;
        private Texture2D spriteTileset;
        private SpriteBatch spriteBatch;
        private Teletype teletype;
        private Bordertype bordertype;

        public TransitionScreen(Game game, GameCore gameCore)
            : base(game)
        {
            this.gameCore = gameCore;
        }

        public override void Initialize()
        {
            spriteTileset = TextureHelper.GeraTextura("Content/bitmaps/map.png");
            base.Initialize();
        }

        protected override void LoadContent()
        {
            spriteBatch = new SpriteBatch(GraphicsDevice);
            teletype = new Teletype(Game, spriteBatch);
            bordertype = new Bordertype(Game, spriteBatch);
            base.LoadContent();
        }

        public override void Update(GameTime gameTime)
        {
            // The time counts from the frame Started was set.
            shown = Started && wasStarted ? shown + gameTime.ElapsedGameTime : TimeSpan.Zero;
            wasStarted = Started;

            if (Started && Inn && shown >= InnTime)
            {
                Started = false;
            }
            base.Update(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            if (!Started)
            {
                return;
            }
            int ts = GameGraphic.TileSize;
            Color fade = Color.White * (float)Math.Min(1, shown.TotalSeconds / FadeTime.TotalSeconds);
            string caption = Inn ? "INN" : gameCore.boardManager.map.Name;
            Pair<int, int> pivot = new Pair<int, int>(GameGraphic.ScreenWidth / 32 - caption.Length / 2 - 1, GameGraphic.ScreenHeight / 32 - 1);

            spriteBatch.Begin();
            for (int y = 0; y < GameGraphic.ScreenHeight / ts; y++)
            {
                for (int x = 0; x < GameGraphic.ScreenWidth / ts; x++)
                {
                    spriteBatch.Draw(spriteTileset, ResolutionHelper.virtualRectTile(new Vector2(x * ts, y * ts)), new Rectangle(19, 1, ts, ts), fade);
                }
            }
            if (caption.Length > 0)
            {
                bordertype.Draw(pivot, new Pair<int, int>(caption.Length + 1, 2));
                teletype.DrawStringGrid(caption, new Vector2(pivot.X + 1, pivot.Y + 1), 1);
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
