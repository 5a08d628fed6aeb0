using System;
using System.Reflection;
using DungeonMaster;
using IxreNix;
using LandeLix;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Xunit;

namespace GameTests
{
    /// <summary>
    /// The screens as Dungeon joins them: each test builds the game, runs it one update and draw at
    /// a time, and taps on the touch panel. The games are not disposed:
    /// disposing one shuts MonoGame's sound down for the whole process.
    /// </summary>
    public class ScreenTests : GameDriver
    {
        private void NewHeroOnMap()
        {
            NewHeroIntoPlay();
            // The narrator's lore of the quest's first step is read to its end.
            RunUntil(GameScreenplayStatus.Lore);
            while (Part<Lore>(dungeon, "lore").Enabled)
            {
                Tap(300, 100);
            }
            RunUntil(GameScreenplayStatus.MapAction);
        }

        [Fact]
        public void MapTapBecomesTheTileUnderIt()
        {
            NewHeroOnMap();
            TileEngineXNA tileEngine = Part<TileEngineXNA>(dungeon, "tileEngine");
            BoardElementMobile hero = gameCore.player.board;

            // A map twice the screen each way, the hero deep inside it: the view scrolls to keep
            // the hero in the middle of the screen.
            BoardMap map = new BoardMap();
            map.mapWidth = GameGraphic.ScreenWidth / GameGraphic.TileSize * 2;
            map.mapHeight = GameGraphic.ScreenHeight / GameGraphic.TileSize * 2;
            for (int y = 0; y < map.mapHeight; y++)
            {
                map.tiles.Add(new System.Collections.Generic.List<int>(new int[map.mapWidth]));
            }
            gameCore.boardManager.map = map;
            hero.worldMapPosition = new Pair<int, int>(map.mapWidth - 27, map.mapHeight - 15);
            tileEngine.ResetTileEngine(map);
            dungeon.RunOneFrame();

            Vector2 drawn;
            Rectangle source;
            tileEngine.AdjustScreenPosition(hero, out drawn, out source);
            Assert.Equal(new Vector2(GameGraphic.ScreenWidth / 2, GameGraphic.ScreenHeight / 2), drawn + new Vector2(source.Width / 2, source.Height / 2));

            Tap(drawn.X + 8, drawn.Y + 8);
            Assert.True(Part<PlayerXNA>(dungeon, "human").Pressed);
            Pair<int, int> tile = tileEngine.ScreenMapPosition();
            Assert.Equal((hero.worldMapPosition.X, hero.worldMapPosition.Y), (tile.X, tile.Y));

            Tap(drawn.X + 8 + 3 * GameGraphic.TileSize, drawn.Y + 8 - 2 * GameGraphic.TileSize);
            tile = tileEngine.ScreenMapPosition();
            Assert.Equal((hero.worldMapPosition.X + 3, hero.worldMapPosition.Y - 2), (tile.X, tile.Y));
        }

        [Fact]
        public void LorePagesThroughAndEnds()
        {
            NewHeroOnMap();
            LoreContent content = new LoreContent();
            content.pages.Add(new LorePage());
            content.pages.Add(new LorePage());
            for (int i = 0; i < LorePage.LINES + 1; i++)
            {
                content.pages[0].paragraphs.Add("LINE " + i);
            }
            content.pages[1].paragraphs.Add("LAST PAGE");

            // As Dungeon sets the screen up on entering TalkNPC; the next frame moves on to Lore.
            gameCore.screenplay.currentLore = content;
            gameCore.screenplay.gameStatus = GameScreenplayStatus.TalkNPC;
            typeof(Dungeon).GetMethod("GameInterface", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(dungeon, null);
            dungeon.RunOneFrame();
            Lore lore = Part<Lore>(dungeon, "lore");
            Assert.Equal(GameScreenplayStatus.Lore, Status);

            Tap(300, 100);
            Assert.Equal((0, 1), (content.currentPage, content.currentOutputPage));
            Tap(300, 100);
            Assert.Equal((1, 0), (content.currentPage, content.currentOutputPage));
            Assert.True(lore.Enabled);

            Tap(300, 100);
            Assert.False(lore.Enabled);
            dungeon.RunOneFrame();
            Assert.Equal(GameScreenplayStatus.MapAction, Status);
        }

        [Fact]
        public void ResolutionFactorsScaleTheDesignScreen()
        {
            Viewport viewport = dungeon.GraphicsDevice.Viewport;
            Assert.Equal((double)viewport.Width / GameGraphic.ScreenWidth, ResolutionHelper.ScreenWidthFactor);
            Assert.Equal((double)viewport.Height / GameGraphic.ScreenHeight, ResolutionHelper.ScreenHeightFactor);

            ResolutionHelper.ScreenWidthFactor = 1.3;
            ResolutionHelper.ScreenHeightFactor = 2;

            Assert.Equal(new Rectangle(13, 40, 26, 40), ResolutionHelper.virtualRect(new Rectangle(10, 20, 20, 20)));

            // Tiles side by side meet without a gap although 16 * 1.3 is not whole.
            Rectangle first = ResolutionHelper.virtualRectTile(new Vector2(16, 0));
            Rectangle second = ResolutionHelper.virtualRectTile(new Vector2(32, 0));
            Assert.Equal(first.Right, second.Left);

            // Buttons keep their shape, scaled by the smaller factor, and a tap inside one drawn so
            // lands in its tile rectangle, as OverlayXNA tests its icons.
            Rectangle icon = ResolutionHelper.virtualRectAspectRatio(ResolutionHelper.Transform(new Pair<int, int>(10, 4), 16), 64, 64);
            Assert.Equal(new Rectangle(208, 83, 83, 83), icon);
            Arrow.Position = new Vector2((float)((icon.X + 40) / 1.3), (icon.Y + 40) / 2f);
            Assert.True(new Rectangle(10, 4, 4, 4).Contains(ResolutionHelper.virtualPositionAspectRatio(Arrow.TilePosition)));
            Assert.True(icon.Contains(ResolutionHelper.virtualPosition(Arrow.Position)));
        }

        [Fact]
        public void TeletypePlacesLettersOnTheGrid()
        {
            ResolutionHelper.ScreenWidthFactor = ResolutionHelper.ScreenHeightFactor = 1;
            GraphicsDevice device = dungeon.GraphicsDevice;
            RenderTarget2D target = new RenderTarget2D(device, 96, 64);
            SpriteBatch spriteBatch = new SpriteBatch(device);
            Teletype teletype = new Teletype(dungeon, spriteBatch);
            Teletype custom = new Teletype(dungeon, spriteBatch, TextureHelper.GeraTextura("Content/Interface/alphabet.png"));

            device.SetRenderTarget(target);
            device.Clear(Color.Black);
            spriteBatch.Begin();
            // Grid cells are 16 pixels; letters step 14 pixels, times the size.
            teletype.DrawStringGrid("AB", new Vector2(1, 1), 1);
            teletype.DrawStringGrid("A", new Vector2(3, 2), 2);
            // A teletype on its own letters draws them on a transparent ground too.
            custom.DrawStringGrid("A", new Vector2(0, 3), 1, eMSXColor.white, true);
            spriteBatch.End();
            device.SetRenderTarget(null);

            Color[] pixels = new Color[96 * 64];
            target.GetData(pixels);
            Func<int, int, bool> lit = (x, y) => pixels[y * 96 + x] != Color.Black;

            Assert.True(lit(16, 16) && lit(43, 31));
            Assert.False(lit(44, 20) || lit(15, 20) || lit(20, 15));
            Assert.True(lit(48, 32) && lit(75, 63));
            Assert.False(lit(76, 40) || lit(47, 40));
            Assert.True(lit(0, 48) && lit(13, 63));
        }

        [Fact]
        public void MenuTakesTapsOnActiveEntriesOnly()
        {
            Menu2 menu = Part<Menu2>(dungeon, "menu");
            new BackupManager(gameCore).ClearBackup();
            Enter(GameScreenplayStatus.StartMenu);

            // Nothing is saved, so CONTINUE LAST GAME is drawn grey and ignores the tap, which is
            // still consumed.
            Tap(200, 110);
            Assert.Equal(-1, menu.MenuStatus);
            Assert.False(Arrow.LeftClick);
            Tap(20, 20);
            Assert.Equal(-1, menu.MenuStatus);
            Assert.True(menu.Enabled);

            // A menu of one entry picks it at once.
            menu.SetupMenu(new[] { "ONLY" }, MenuType.item);
            dungeon.RunOneFrame();
            Assert.Equal(0, menu.MenuStatus);
            Assert.False(menu.Enabled);
        }

        [Fact]
        public void NameScreenKeepsSixLettersAndWrapsTheCursor()
        {
            NameScreen nameScreen = Part<NameScreen>(dungeon, "nameScreen");
            Enter(GameScreenplayStatus.SetName);

            // OK does nothing while the name is empty.
            TapButton(484, 64);
            Assert.False(nameScreen.Done);

            // Left from the first letter wraps to the last, "+".
            TapButton(34, 64);
            for (int i = 0; i < 7; i++)
            {
                TapButton(234, 24);
            }
            Assert.Equal("++++++", nameScreen.Name);

            // Cancel takes the last letter off; up from "+" is "Z", a row of 13 letters above.
            TapButton(234, 104);
            TapButton(94, 24);
            TapButton(234, 24);
            Assert.Equal("+++++Z", nameScreen.Name);
        }
    }
}
