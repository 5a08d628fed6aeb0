/*
 * Shows three coloured squares in a row under a "CHOOSE A COLOR" caption and records the one the
 * pointer clicks as an int in gameCore.PickedColor. Draw and Update both walk the same colour
 * array and derive each square's tile position from pivotColor plus per-option offsets, so the
 * drawn squares and the hit areas stay aligned. LoadContent must run before Update or Draw,
 * because it sets pivotColor, the tile metrics and the text and border helpers. The click arrives
 * through the shared Arrow.LeftClick flag, which Update clears once it has handled it.
 */
using System;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
  /// <summary>
  /// ColorPicker DrawableGameComponent
  /// </summary>
  public class ColorScreen : DrawableGameComponent
  {
    private Game game;

    private Texture2D spriteBackground;

    private Texture2D spriteTileset;

    private Teletype teletype;

    private Bordertype bordertype;

    /// <summary>
    /// ts is the tile size in pixels; sw and sh are the screen width and height in whole tiles,
    /// used only to tile the background.
    /// </summary>
    private int ts;

    private int sh;

    private int sw;

    /// <summary>
    /// Tile coordinate of the first option's top-left corner; other options and the caption are
    /// placed relative to it.
    /// </summary>
    private Pair<int, int> pivotColor;

    private GameCore gameCore;

    private SpriteBatch spriteBatch;

    public SpriteBatch SpriteBatch
    {
      get { return spriteBatch; }
    }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="game">Game class reference</param>
    public ColorScreen(Game game, GameCore gameCore)
      : base(game)
    {
      // define root directory
      game.Content.RootDirectory = "Content";

      // keep game refernce
      this.game = game;

      // enabled & visible
      Enabled = true;
      Visible = true;

      this.gameCore = gameCore;
    }

    public override void Initialize()
    {
      // In XNA, base.Initialize on a DrawableGameComponent calls LoadContent, so both textures are
      // already loaded when LoadContent runs.
      spriteTileset = TextureHelper.GeraTextura("Content/bitmaps/map.png");
      spriteBackground = TextureHelper.GeraTextura("Content/bitmaps/titlebackground.png");

      base.Initialize();
    }

    protected override void LoadContent()
    {
      // Create a new SpriteBatch, which can be used to draw textures.
      spriteBatch = new SpriteBatch(GraphicsDevice);

      ts = GameGraphic.TileSize;
      // Integer division drops any partial tile, so a screen that is not a multiple of ts leaves
      // an undrawn strip at the right or bottom.
      sw = GameGraphic.ScreenWidth / ts;
      sh = GameGraphic.ScreenHeight / ts;

      teletype = new Teletype(game, spriteBatch);
      bordertype = new Bordertype(game, spriteBatch);

      pivotColor = new Pair<int, int>(8, 7);
    }

    /// <summary>
    /// Update component
    /// </summary>
    /// <param name="gameTime">Gametime</param>
    public override void Update(GameTime gameTime)
    {
      if (Arrow.LeftClick == true)
      {
        // This must list the same colours in the same order as Draw, so that index c hits the
        // square drawn for color[c].
        eMSXColor[] color = { eMSXColor.lightblue, eMSXColor.mediumred, eMSXColor.mediumgreen };
        for (int c = 0; c < color.Length; c++)
        {
          // c % 3 * 6 gives column offsets 0, 6 and 12 tiles; c / 3 * 6 is 0 for all three, so
          // they share one row.
          if (UpdateColorOption(c % 3 * 6, c / 3 * 6, color[c]))
          {
            gameCore.PickedColor = (int)color[c];
          }
        }
        // reset
        Arrow.LeftClick = false;
      }

      base.Update(gameTime);
    }

    private bool UpdateColorOption(int offsetX, int offsetY, eMSXColor color)
    {
      var size = new Pair<int, int>(6, 6);

      // A non-zero row offset gets one extra tile, leaving a one-tile gap between rows; a fourth
      // colour (row offset 6) would start at 7.
      offsetY = offsetY == 0 ? 0 : offsetY + 1;
      
      var pivot = new Pair<int, int>(pivotColor.X + offsetX, pivotColor.Y + offsetY);

      // The hit area is one tile in from the drawn square's left and top edges and one tile
      // smaller; with pivot (8,7) it covers tiles 9–13 across and 8–12 down, while the drawn
      // square covers 8–13 and 7–12.
      var rect = ResolutionHelper.virtualRect(new Rectangle((pivot.X + 1) * GameGraphic.TileSize, (pivot.Y + 1) * GameGraphic.TileSize, (size.X - 1) * GameGraphic.TileSize, (size.Y - 1) * GameGraphic.TileSize));
      // Both the rectangle and the pointer go through ResolutionHelper, so they are compared in
      // the same coordinate space.
      var pos = ResolutionHelper.virtualPosition(Arrow.Position);

      return rect.Contains(pos.X, pos.Y);
    }

    /// <summary>
    /// Draw component
    /// </summary>
    /// <param name="gameTime">Gametime</param>
    public override void Draw(GameTime gameTime)
    {
      // Deferred sorting draws in call order, so the tiled background must come first and the
      // squares and text draw over it.
      spriteBatch.Begin(SpriteSortMode.Deferred, null, null, null, null, null);

      DrawBackground();

      teletype.DrawString("CHOOSE A COLOR", new Vector2(pivotColor.X + 1, pivotColor.Y - 1));

      eMSXColor[] color = { eMSXColor.lightblue, eMSXColor.mediumred, eMSXColor.mediumgreen };
      for (int c = 0; c < color.Length; c++)
      {
        DrawColorOption(c % 3 * 6, c / 3 * 6, color[c]);
      }

      spriteBatch.End();

      base.Draw(gameTime);
    }

    private void DrawColorOption(int offsetX, int offsetY, eMSXColor color)
    {
      var size = new Pair<int, int>(6, 6);
      // The top-left 16×16 pixels of the background texture are stretched over the whole 6×6-tile
      // square and tinted.
      var sourceRect = new Rectangle(0, 0, 16, 16);

      offsetY = offsetY == 0 ? 0 : offsetY + 1;

      var pivot = new Pair<int, int>(pivotColor.X + offsetX, pivotColor.Y + offsetY);

      var rect = ResolutionHelper.virtualRect(new Rectangle(pivot.X * GameGraphic.TileSize, pivot.Y * GameGraphic.TileSize, size.X * GameGraphic.TileSize, size.Y * GameGraphic.TileSize));

      spriteBatch.Draw(spriteBackground, rect, sourceRect, ColorHelper.SetColor(color));

      // The white border uses the same pivot and size as the fill, so it frames the square
      // exactly.
      bordertype.Draw(pivot, size, false, eMSXColor.white, false);
    }

    private void DrawBackground()
    {
      for (var y = 0; y < sh; y++)
      {
        for (var x = 0; x < sw; x++)
        {
          // The tile at (19,1) in the tileset is repeated across the sw × sh grid.
          spriteBatch.Draw(spriteTileset, ResolutionHelper.virtualRectTile(new Vector2(x * ts, y * ts)), new Rectangle(19, 1, ts, ts), Color.White);
        }
      }
    }
  }
}
