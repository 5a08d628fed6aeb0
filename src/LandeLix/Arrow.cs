using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input.Touch;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// The pointer. A tap on the touch panel (on the desktop host a mouse click, a touch point
    /// while EnableMouseTouchPoint is on) sets LeftClick and Position, and the component that acts
    /// on the tap clears LeftClick. The pointer updates before every screen, so a tap counts only
    /// in the frame it is made.
    /// </summary>
    public class Arrow : DrawableGameComponent
    {
        /// <summary>
        /// True in the frame of a tap until a component consumes it.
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

        public Arrow(Game game)
            : base(game)
        {
            UpdateOrder = -1;
        }

        public override void Initialize()
        {
            TouchPanel.EnableMouseTouchPoint = true;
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
            // Only the touch's first frame counts, so holding a finger down is one tap.
            LeftClick = false;
            foreach (TouchLocation touch in TouchPanel.GetState())
            {
                if (touch.State == TouchLocationState.Pressed)
                {
                    Position = new Vector2((float)(touch.Position.X / ResolutionHelper.ScreenWidthFactor), (float)(touch.Position.Y / ResolutionHelper.ScreenHeightFactor));
                    LeftClick = true;
                }
            }

            base.Update(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            spriteBatch.Draw(spriteArrow, ResolutionHelper.virtualRect(Position, spriteArrow.Width, spriteArrow.Height), Color.White);
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
