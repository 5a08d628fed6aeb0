using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// The splash picture over the whole screen, shown for a fixed time before the title.
    /// </summary>
    public class Splash : DrawableGameComponent
    {
        private static readonly TimeSpan Duration = TimeSpan.FromSeconds(2);

        /// <summary>
        /// Set once the splash has been shown for its time.
        /// </summary>
        public bool Done;

        private TimeSpan shown;
        private Texture2D spriteSplash;
        private SpriteBatch spriteBatch;

        public Splash(Game game)
            : base(game)
        {
        }

        public override void Initialize()
        {
            spriteSplash = TextureHelper.GeraTextura("Content/Interface/splash.png");
            base.Initialize();
        }

        protected override void LoadContent()
        {
            spriteBatch = new SpriteBatch(GraphicsDevice);
            base.LoadContent();
        }

        public override void Update(GameTime gameTime)
        {
            shown += gameTime.ElapsedGameTime;
            Done = shown >= Duration;
            base.Update(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            spriteBatch.Draw(spriteSplash, ResolutionHelper.virtualRect(new Rectangle(0, 0, GameGraphic.ScreenWidth, GameGraphic.ScreenHeight)), Color.White);
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
