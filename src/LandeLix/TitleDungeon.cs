using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// The title screen: the title picture and a blinking call to tap, done on the first tap.
    /// </summary>
    public class TitleDungeon : DrawableGameComponent
    {
        /// <summary>
        /// Set by a tap; Reset clears it for the next time the title is shown.
        /// </summary>
        public bool Done;

        private Texture2D spriteBackground;
        private SpriteBatch spriteBatch;
        private Teletype teletype;
        private Blinker blinker = new Blinker();
        private eMSXColor color = eMSXColor.white;
        private int timer;

        public TitleDungeon(Game game)
            : base(game)
        {
        }

        public override void Initialize()
        {
            spriteBackground = TextureHelper.GeraTextura("Content/bitmaps/titlebackground.png");
            base.Initialize();
        }

        protected override void LoadContent()
        {
            spriteBatch = new SpriteBatch(GraphicsDevice);
            teletype = new Teletype(Game, spriteBatch);
            base.LoadContent();
        }

        public void Reset()
        {
            Done = false;
        }

        public override void Update(GameTime gameTime)
        {
            // The caption changes colour every 8 updates.
            if (timer++ > 6)
            {
                timer = 0;
                color = blinker.Blink();
            }

            if (Arrow.LeftClick)
            {
                Done = true;
                Arrow.LeftClick = false;
            }
            base.Update(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            int rows = GameGraphic.ScreenHeight / 16;
            string caption = "TOUCH TO START";

            spriteBatch.Begin();
            spriteBatch.Draw(spriteBackground, ResolutionHelper.virtualRect(new Rectangle(0, 0, GameGraphic.ScreenWidth, GameGraphic.ScreenHeight)), Color.White);
            teletype.DrawStringGrid(caption, new Vector2((GameGraphic.ScreenWidth - caption.Length * 14) / 32, rows - 4), 1, color, true);
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
