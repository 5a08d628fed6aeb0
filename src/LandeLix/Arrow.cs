using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// The pointer. A left mouse click stands for a tap: it sets LeftClick and Position, and the
    /// component that acts on the tap clears LeftClick.
    /// </summary>
    public class Arrow : DrawableGameComponent
    {
        /// <summary>
        /// True from a tap until a component consumes it.
        /// </summary>
        public static bool LeftClick;

        /// <summary>
        /// Where the last tap was, in design pixels.
        /// </summary>
        public static Vector2 Position;

        /// <summary>
        /// The last tap in design tiles.
        /// </summary>
        public static Point TilePosition
        {
            get { return new Point((int)(Position.X / GameGraphic.TileSize), (int)(Position.Y / GameGraphic.TileSize)); }
        }

        private SpriteBatch spriteBatch;
        private Texture2D spriteArrow;
        private ButtonState previousButton = ButtonState.Released;
        private Vector2 pointer;

        public Arrow(Game game)
            : base(game)
        {
        }

        public override void Initialize()
        {
            spriteArrow = TextureHelper.GeraTextura("Content/Interface/arrow.png");
            base.Initialize();
        }

        protected override void LoadContent()
        {
            spriteBatch = new SpriteBatch(GraphicsDevice);
            base.LoadContent();
        }

        public override void Update(GameTime gameTime)
        {
            MouseState mouse = Mouse.GetState();
            pointer = new Vector2((float)(mouse.X / ResolutionHelper.ScreenWidthFactor), (float)(mouse.Y / ResolutionHelper.ScreenHeightFactor));

            // Only the press counts, so holding the button down is one tap.
            if (mouse.LeftButton == ButtonState.Pressed && previousButton == ButtonState.Released)
            {
                Position = pointer;
                LeftClick = true;
            }
            previousButton = mouse.LeftButton;

            base.Update(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            spriteBatch.Draw(spriteArrow, ResolutionHelper.virtualRect(pointer, spriteArrow.Width, spriteArrow.Height), Color.White);
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
