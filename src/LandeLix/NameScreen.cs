/*
 * Lets the player spell a hero name of one to six characters from a 39-character grid by clicking
 * on-screen buttons. Each frame, Update checks whether a left click is pending and tests the
 * pointer against seven hit rectangles. The arrows move a cursor through the grid, pick appends
 * the character under it, cancel removes the last character, and OK stores the name in the
 * GameCore and raises Done. Draw renders a tiled background, the buttons, the name box, the
 * character grid and a frame around the cursor. LoadContent builds the rectangles and surfaces
 * that both Update and Draw use, so it must run first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using IxreNix;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Content;

namespace LandeLix
{
    /// <summary>
    /// Tela em que pode ser definido o nome do herói.
    /// </summary>
    public class NameScreen : DrawableGameComponent
    {
        #region Campos de textura
        /// <summary>
        /// The overlay texture holds every button image, each cut out by one of the source
        /// rectangles; the tileset supplies the one background tile.
        /// </summary>
        Texture2D spriteOverlay;
        Texture2D spriteTileset;
        #endregion

        #region Campos de superfície
        /// <summary>
        /// Both are created in LoadContent around the shared spriteBatch, so they draw inside the
        /// Begin/End pair that Draw opens.
        /// </summary>
        Teletype teletype;
        Bordertype bordertype;
        #endregion

        #region Campos de posicionamento
        Pair<int, int> positionArrowUp;
        Pair<int, int> positionArrowDown;
        Pair<int, int> positionArrowLeft;
        Pair<int, int> positionArrowRight;
        Pair<int, int> positionPick;
        Pair<int, int> positionOk;
        Pair<int, int> positionCancel;
        #endregion

        #region Campos de contenção
        /// <summary>
        /// Each rectangle serves two purposes: Draw paints the button into it and the click
        /// handlers test the pointer against it, so a button is clickable exactly where it appears.
        /// </summary>
        Rectangle rectArrowUp;
        Rectangle rectArrowDown;
        Rectangle rectArrowLeft;
        Rectangle rectArrowRight;
        Rectangle rectPick;
        Rectangle rectOk;
        Rectangle rectCancel;
        #endregion

        #region Campos referenciais
        Rectangle sourceRectArrowUp;
        Rectangle sourceRectArrowDown;
        Rectangle sourceRectArrowLeft;
        Rectangle sourceRectArrowRight;
        Rectangle sourceRectPick;
        Rectangle sourceRectOk;
        Rectangle sourceRectCancel;
        #endregion

        #region Campos virtuais
        /// <summary>
        /// Cursor into chars, kept between 0 and charLenght - 1 by the arrow handlers;
        /// ClickedOnPick reads chars[index] and Draw places the selector frame from it.
        /// </summary>
        int index;
        /// <summary>
        /// Raised only by ClickedOnOk and never cleared in this class, so a caller watching it sees
        /// the screen as finished from then on.
        /// </summary>
        public bool Done;
        /// <summary>
        /// ts is the tile size; sw and sh count the whole tiles across and down the screen.
        /// </summary>
        int ts;
        int sh;
        int sw;
        /// <summary>
        /// Anchors for the name box and the character grid, in the coordinates that Teletype and
        /// Bordertype take; this class offsets them in steps of 1 and 2.
        /// </summary>
        Pair<int, int> pivotName;
        Pair<int, int> pivotChar;
        GameCore gameCore;
        #endregion

        #region Campos de renderização
        public SpriteBatch SpriteBatch { get { return spriteBatch; } }
        private SpriteBatch spriteBatch;
        #endregion

        #region Campos de comunicação
        Game game;
        string chars = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789 -+";
        /// <summary>
        /// Equals chars.Length (39). The arrow handlers bound index with it, so if chars changes,
        /// this value must change with it.
        /// </summary>
        int charLenght = 39;
        /// <summary>
        /// The number of columns per grid row; index % charColumns gives the column and index /
        /// charColumns gives the row.
        /// </summary>
        int charColumns = 13;
        /// <summary>
        /// Grows through ClickedOnPick and shrinks through ClickedOnCancel; ClickedOnOk copies it
        /// out.
        /// </summary>
        public string Name = string.Empty;
        #endregion

        /// <summary>
        /// Setting RootDirectory here changes the content manager that the whole Game shares, not
        /// one private to this screen.
        /// </summary>
        public NameScreen(
            Game game, 
            GameCore gameCore) : 
            base(game)
        {
            //Gerenciador de conteúdo atual.
            game.Content.RootDirectory = "Content";

            //Herdando informações do gerenciador de recursos.
            this.game = game;

            // Diz ao componente de jogo para ser atualizado (faça seu trabalho).
            this.Enabled = true;

            // Diz ao componente de jogo para ser desenhado.
            this.Visible = true;

            //Refereciar objeto de controle do motor do jogo.
            this.gameCore = gameCore;
        }

        /// <summary>
        /// Textures come from file paths through TextureHelper rather than from the content
        /// manager, and they are loaded before base.Initialize, which in XNA goes on to call
        /// LoadContent.
        /// </summary>
        public override void Initialize()
        {
            // Gerar texturas.
            spriteTileset = TextureHelper.GeraTextura("Content/bitmaps/map.png");
            spriteOverlay = TextureHelper.GeraTextura("Content/Interface/overlay.png");
            // Inicializar e carregar recursos de conteúdo.                   
            base.Initialize();
        }

        /// <summary>
        /// Everything Update and Draw rely on is built here: the sprite batch, the surfaces, the
        /// source and hit rectangles, and the tile counts.
        /// </summary>
        protected override void LoadContent()
        {
            //Cria objeto de renderização.
            spriteBatch = new SpriteBatch(this.GraphicsDevice);

            //Seta observação de renderização e altura do quadro.
            ts = GameGraphic.TileSize;
            // Integer division drops any partial tile, so a screen size that is not a multiple of
            // ts leaves a strip at the right or bottom edge that DrawBackground does not cover.
            sw = GameGraphic.ScreenWidth / ts;
            sh = GameGraphic.ScreenHeight / ts;

            //Cria objetos de superfície.
            teletype = new Teletype(game, spriteBatch);
            bordertype = new Bordertype(game, spriteBatch);

            // Recorte referencial das setas na superfície do componente de animação e efeitos.
            sourceRectArrowUp = new Rectangle(1561, 131, 128, 128);
            sourceRectArrowDown = new Rectangle(1561, 1, 128, 128);
            sourceRectArrowLeft = new Rectangle(1041, 1, 128, 128);
            sourceRectArrowRight = new Rectangle(1171, 1, 128, 128);
            sourceRectPick = new Rectangle(391, 131, 128, 128);
            sourceRectCancel = new Rectangle(1431, 1, 128, 128);
            sourceRectOk = new Rectangle(1301, 1, 128, 128);

            // Posição onde será desenhada a mensagem.
            pivotName = new Pair<int, int>(18, 5);
            pivotChar = new Pair<int, int>(3, 12);

            // Posição onde será desenhada a seta.
            positionArrowUp = new Pair<int, int>(
                94, 24);
            positionArrowDown = new Pair<int, int>(
                94, 104);
            positionArrowLeft = new Pair<int, int>(
                34, 64);
            positionArrowRight = new Pair<int, int>(
                154, 64);
            positionPick = new Pair<int, int>(
                234, 24);
            positionCancel = new Pair<int, int>(
                234, 104);
            positionOk = new Pair<int, int>(
                484, 64);

            // Usados para detectar clicar com mouse entre a ponta das setas.
            rectArrowUp = ResolutionHelper.virtualRectAspectRatio(
                positionArrowUp, 64, 64);
            rectArrowDown = ResolutionHelper.virtualRectAspectRatio(
                positionArrowDown, 64, 64);
            rectArrowLeft = ResolutionHelper.virtualRectAspectRatio(
                positionArrowLeft, 64, 64);
            rectArrowRight = ResolutionHelper.virtualRectAspectRatio(
                positionArrowRight, 64, 64);
            rectPick = ResolutionHelper.virtualRectAspectRatio(
                positionPick, 64, 64);
            rectCancel = ResolutionHelper.virtualRectAspectRatio(
                positionCancel, 64, 64);
            rectOk = ResolutionHelper.virtualRectAspectRatio(
                positionOk, 64, 64);
        }

        public override void Update(GameTime gameTime)
        {
            // All seven handlers read the same pointer position, and any handler whose rectangle
            // contains the pointer acts in this frame.
            if (Arrow.LeftClick)
            {
                ClickedOnArrowUp();
                ClickedOnArrowDown();
                ClickedOnArrowLeft();
                ClickedOnArrowRight();
                ClickedOnPick();
                ClickedOnCancel();
                ClickedOnOk();
                // Clearing the shared flag consumes the click, so a single click acts only once
                // instead of repeating on every following frame.
                Arrow.LeftClick = false;
            }
            base.Update(gameTime);
        }

        private void ClickedOnArrowUp()
        {
            // The pointer is converted with ResolutionHelper before it is tested against the
            // rectangle built in LoadContent.
            Vector2 mp = ResolutionHelper.virtualPosition(Arrow.Position);

            if (rectArrowUp.Contains(mp.X, mp.Y))
            {
                // The grid has 13 columns (charColumns) and 39 cells, so three rows. Moving up from
                // the top row goes negative and is undone, leaving the cursor where it was: index
                // 5 becomes -8, then back to 5.
                index -= charColumns;
                index = index < 0 ? 
                    index + charColumns : 
                    index;
            }
        }

        private void ClickedOnArrowDown()
        {
            Vector2 mp = ResolutionHelper.virtualPosition(Arrow.Position);

            if (rectArrowDown.Contains(mp.X, mp.Y))
            {
                // A move down from the bottom row is undone: index 30 becomes 43, which is past
                // 38, so it goes back to 30. Index 25 becomes 38, the last cell.
                index += charColumns;
                index = index > charLenght - 1 ? 
                    index - charColumns :
                    index;
            }
        }

        private void ClickedOnArrowLeft()
        {
            Vector2 mp = ResolutionHelper.virtualPosition(Arrow.Position);

            if (rectArrowLeft.Contains(mp.X, mp.Y))
            {
                // Left wraps from the first cell to the last, 0 to 38, across rows, unlike the
                // vertical moves.
                index--;
                index = index < 0 ? charLenght - 1 : index;
            }
        }

        private void ClickedOnArrowRight()
        {
            Vector2 mp = ResolutionHelper.virtualPosition(Arrow.Position);

            if (rectArrowRight.Contains(mp.X, mp.Y))
            {
                // Right wraps from 38 back to 0, mirroring the left arrow.
                index++;
                index = index > charLenght - 1 ? 0 : index;
            }
        }

        private void ClickedOnPick()
        {
            Vector2 mp = ResolutionHelper.virtualPosition(Arrow.Position);

            if (rectPick.Contains(mp.X, mp.Y))
            {
                // Six is the cap: when Name already has six characters, further picks are ignored.
                if (Name.Length < 6)
                {
                    Name += chars[index].ToString();
                }
            }
        }

        private void ClickedOnCancel()
        {
            Vector2 mp = ResolutionHelper.virtualPosition(Arrow.Position);

            if (rectCancel.Contains(mp.X, mp.Y))
            {
                // An empty name is left alone, so cancel never calls Remove with a negative index.
                if (Name.Length > 0)
                {
                    Name = Name.Remove(Name.Length - 1);
                }
            }
        }

        private void ClickedOnOk()
        {
            Vector2 mp = ResolutionHelper.virtualPosition(Arrow.Position);

            if (rectOk.Contains(mp.X, mp.Y))
            {
                // OK with an empty name does nothing, so Done is only raised after at least one
                // character has been picked.
                if (Name.Length > 0)
                {
                    Done = true;
                    gameCore.PickedName = Name;
                }
            }
        }

        /// <summary>
        /// Everything is drawn in a single sprite batch, and the background goes first so the
        /// buttons, borders and text cover it.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            // Cria lote de desenho.
            spriteBatch.Begin();

            //Desenha plano de fundo.
            DrawBackground();

            // Desenha setas sem a paleta de cores.
            spriteBatch.Draw(
                spriteOverlay,
                rectArrowUp,
                sourceRectArrowUp,
                Color.White);
            spriteBatch.Draw(
                spriteOverlay,
                rectArrowDown,
                sourceRectArrowDown,
                Color.White);
            spriteBatch.Draw(
                spriteOverlay,
                rectArrowLeft,
                sourceRectArrowLeft,
                Color.White);
            spriteBatch.Draw(
                spriteOverlay,
                rectArrowRight,
                sourceRectArrowRight,
                Color.White);
            spriteBatch.Draw(
                spriteOverlay,
                rectPick,
                sourceRectPick,
                Color.White);
            spriteBatch.Draw(
                spriteOverlay,
                rectOk,
                sourceRectOk,
                Color.White);
            spriteBatch.Draw(
                spriteOverlay,
                rectCancel,
                sourceRectCancel,
                Color.White);

            //Campo para nome.
            teletype.DrawString("NAME", new Vector2(
                pivotName.X + 1, pivotName.Y - 1));
            // A 7 by 2 frame at pivotName. The label sits one row above the anchor and the name
            // one row below, both shifted one column right.
            bordertype.Draw(
                pivotName, 
                new Pair<int, int>(7, 2),               
                true, 
                eMSXColor.white,
                false);
            teletype.DrawString(Name, new Vector2(
                pivotName.X + 1, pivotName.Y + 1));

            //Campo para caracteres.
            bordertype.Draw(pivotChar, new Pair<int, int>(30, 6),
                true, eMSXColor.white, false);

            //Desenha seletor de nome.
            bordertype.Draw(new Pair<int, int>(
                pivotChar.X + (index % charColumns) * 2,
                pivotChar.Y + (index / charColumns) * 2),
                new Pair<int, int>(2, 2),
                false,
                eMSXColor.white,
                true);

            //Caracteres na grade de caracteres.
            for (int i = 0; i < charLenght; i++)
            {
                // Character i is drawn at pivotChar plus one, plus two per column and two per row,
                // while the selector frame starts one step up and to the left of its cell. For
                // example, index 14 is column 1, row 1: the character is drawn at (6, 15) and the
                // 2 by 2 frame at (5, 14).
                teletype.DrawStringGrid(
                    chars[i].ToString(),
                    new Vector2(
                    pivotChar.X + 1 + ((i % charColumns) * 2),
                    pivotChar.Y + 1 + ((i / charColumns) * 2)),
                    1, eMSXColor.white, false);
            }
            // Finaliza lote de desenho.
            spriteBatch.End();
            base.Draw(gameTime);
        }

        /// <summary>
        /// Fills the screen with whole tiles, each in its own virtual rectangle.
        /// </summary>
        private void DrawBackground()
        {
            //Desenha mapa de jogo.
            for (int y = 0; y < sh; y++)
            {
                for (int x = 0; x < sw; x++)
                {
                    // Every tile uses the same cell of the tileset, sized ts by ts, so the
                    // background is one repeated tile.
                    spriteBatch.Draw(
                        spriteTileset,
                        ResolutionHelper.virtualRectTile(new Vector2(
                            x * ts, y * ts)),
                        new Rectangle(19, 1, ts, ts),
                        Color.White);
                }
            }
        }
    }
}
