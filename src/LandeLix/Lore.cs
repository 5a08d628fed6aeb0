using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Shows lore in a framed panel over the map, one output page (LorePage.LINES lines) at a
    /// time; each tap turns the page, and after the last page the panel turns itself off, which is
    /// how the screenplay learns the lore was read.
    /// </summary>
    public class Lore : DrawableGameComponent
    {
        private int pivotX;
        private int pivotY;
        private eMSXColor color;
        private int cols;
        private LoreContent content;
        private SpriteBatch spriteBatch;
        private Teletype teletype;
        private Bordertype bordertype;

        /// <summary>
        /// The panel's top-left cell is (pivotX, pivotY) in the 16-pixel grid; it is as far from
        /// the right edge as from the left, and the text is drawn in the palette colour given.
        /// </summary>
        public Lore(Game game, int pivotX, int pivotY, int color)
            : base(game)
        {
            this.pivotX = pivotX;
            this.pivotY = pivotY;
            this.color = (eMSXColor)color;
        }

        public override void Initialize()
        {
            // Text steps 14 pixels a letter and starts one 16-pixel cell in; the frame takes the rest.
            cols = (GameGraphic.ScreenWidth - 2 * pivotX * 16) / 14 - 2;
            base.Initialize();
        }

        protected override void LoadContent()
        {
            spriteBatch = new SpriteBatch(GraphicsDevice);
            teletype = new Teletype(Game, spriteBatch);
            bordertype = new Bordertype(Game, spriteBatch);
            base.LoadContent();
        }

        /// <summary>
        /// Starts the lore from its first page, its lines cut to the panel's width.
        /// </summary>
        public void SetContent(LoreContent content)
        {
            this.content = content;
            if (content != null)
            {
                content.currentPage = 0;
                content.currentOutputPage = 0;
                content.SetupContent(cols);
            }
        }

        private bool Ended
        {
            get { return content == null || content.currentPage >= content.pages.Count; }
        }

        public override void Update(GameTime gameTime)
        {
            if (!Ended && Arrow.LeftClick)
            {
                content.currentOutputPage++;
                if (content.currentOutputPage >= content.pages[content.currentPage].outputPages.Count)
                {
                    content.currentOutputPage = 0;
                    content.currentPage++;
                }
                Arrow.LeftClick = false;
            }

            if (Ended)
            {
                Enabled = Visible = false;
            }
            base.Update(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            if (Ended)
            {
                return;
            }
            spriteBatch.Begin();
            bordertype.Draw(new Pair<int, int>(pivotX, pivotY), new Pair<int, int>(cols + 1, LorePage.LINES + 1));

            LorePage page = content.pages[content.currentPage];
            if (content.currentOutputPage < page.outputPages.Count)
            {
                int row = 0;
                foreach (string line in page.outputPages[content.currentOutputPage])
                {
                    teletype.DrawStringGrid(line, new Vector2(pivotX + 1, pivotY + 1 + row++), 1, color);
                }
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
