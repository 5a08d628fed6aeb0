/*
 * Lets the player spell a name of up to six characters from a fixed 40-character set. Left and
 * right arrow buttons cycle the current character, a large pick box appends it, cancel deletes the
 * last character, and OK sets Done and copies the name into gameCore.PickedName. All hit
 * rectangles and texture regions are computed in LoadContent, which must run before Update or
 * Draw. Each click is tested against all five buttons in turn, and Arrow.LeftClick is then
 * cleared.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
  /// <summary>
  /// CharacterCreation DrawableGameComponent
  /// </summary>
  public class NameScreen2 : DrawableGameComponent
  {
    private Game game;

    private Texture2D spriteOverlay;

    private Texture2D spriteTileset;

    private Teletype teletype;

    private Bordertype bordertype;

    private Pair<int, int> positionArrowLeft;
    private Pair<int, int> positionArrowRight;
    private Pair<int, int> positionOk;
    private Pair<int, int> positionCancel;

    private Rectangle rectArrowLeft;
    private Rectangle rectPick;
    private Rectangle rectArrowRight;
    private Rectangle rectOk;
    private Rectangle rectCancel;

    private Rectangle sourceRectArrowLeft;
    private Rectangle sourceRectArrowRight;
    private Rectangle sourceRectOk;
    private Rectangle sourceRectCancel;

    /// <summary>
    /// index selects the current character from this string.
    /// </summary>
    private string chars = "ABCDEFGHIJKLMNOPQRSTUVWXYZ 0123456789+,-";

    /// <summary>
    /// Must equal chars.Length (40) for the wrap-around in the arrow handlers to reach every
    /// character.
    /// </summary>
    private int charLenght = 40;

    /// <summary>
    /// Starts at 0, so the first character offered is "A".
    /// </summary>
    private int index;

    public string Name = string.Empty;

    /// <summary>
    /// Set by OK and never cleared here; the caller watches it to leave the screen.
    /// </summary>
    public bool Done;

    private int ts, sh, sw;

    /// <summary>
    /// Both are tile coordinates: pivotName for the name box, pivotChar for the current-character
    /// box.
    /// </summary>
    private Pair<int, int> pivotName, pivotChar;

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
    public NameScreen2(Game game, GameCore gameCore)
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
      spriteTileset = TextureHelper.GeraTextura("Content/bitmaps/map.png");
      spriteOverlay = TextureHelper.GeraTextura("Content/Interface/overlay.png");

      base.Initialize();
    }

    protected override void LoadContent()
    {
      // Create a new SpriteBatch, which can be used to draw textures.
      spriteBatch = new SpriteBatch(GraphicsDevice);

      ts = GameGraphic.TileSize;
      sw = GameGraphic.ScreenWidth / ts;
      sh = GameGraphic.ScreenHeight / ts;

      teletype = new Teletype(game, spriteBatch);
      bordertype = new Bordertype(game, spriteBatch);

      // Four 128 × 128 cells taken from the overlay texture, starting at x 1041 and spaced 130
      // pixels apart.
      sourceRectArrowLeft = new Rectangle(1041, 1, 128, 128);
      sourceRectArrowRight = new Rectangle(1171, 1, 128, 128);
      sourceRectOk = new Rectangle(1301, 1, 128, 128);
      sourceRectCancel = new Rectangle(1431, 1, 128, 128);

      pivotName = new Pair<int, int>(14, 4);

      pivotChar = new Pair<int, int>(15, 8);

      // Pixel positions of the buttons; each is mapped to a 64 × 64 rectangle through
      // ResolutionHelper.
      positionArrowLeft = new Pair<int, int>(184, 144);
      positionArrowRight = new Pair<int, int>(408, 144);
      positionOk = new Pair<int, int>(424, 56);
      positionCancel = new Pair<int, int>(296, 240);

      rectArrowLeft = ResolutionHelper.virtualRectAspectRatio(positionArrowLeft, 64, 64);

      // The pick area starts at pivotChar converted to pixels at 16 per tile, (15,8) → (240,128),
      // and is 96 × 96.
      rectPick = ResolutionHelper.virtualRectAspectRatio(new Pair<int, int>(pivotChar.X * 16, pivotChar.Y * 16), 96, 96);

      rectArrowRight = ResolutionHelper.virtualRectAspectRatio(positionArrowRight, 64, 64);
      rectOk = ResolutionHelper.virtualRectAspectRatio(positionOk, 64, 64);
      rectCancel = ResolutionHelper.virtualRectAspectRatio(positionCancel, 64, 64);
    }

    /// <summary>
    /// Update component
    /// </summary>
    /// <param name="gameTime">Gametime</param>
    public override void Update(GameTime gameTime)
    {
      if (Arrow.LeftClick == true)
      {
        // Each handler does its own hit test against the same click, so a single click is checked
        // against every button.
        ClickedOnArrowLeft();
        ClickedOnArrowRight();
        ClickedOnPick();
        ClickedOnCancel();
        ClickedOnOk();
        // reset
        Arrow.LeftClick = false;
      }

      base.Update(gameTime);
    }

    private void ClickedOnArrowLeft()
    {
      var position = ResolutionHelper.virtualPosition(Arrow.Position);
      if (rectArrowLeft.Contains(position.X, position.Y))
      {
        index--;
        // Stepping left from "A" (index 0) wraps to index 39, the last character of chars.
        index = index < 0 ? charLenght - 1 : index;
      }
    }

    private void ClickedOnArrowRight()
    {
      var position = ResolutionHelper.virtualPosition(Arrow.Position);
      if (rectArrowRight.Contains(position.X, position.Y))
      {
        index++;
        // Stepping right past index 39 wraps back to 0.
        index = index > charLenght - 1 ? 0 : index;
      }
    }

    private void ClickedOnPick()
    {
      var position = ResolutionHelper.virtualPosition(Arrow.Position);
      // Once Name has six characters, further picks are ignored.
      if (rectPick.Contains(position.X, position.Y) && Name.Length < 6)
      {
        Name += chars[index].ToString();
      }
    }

    private void ClickedOnCancel()
    {
      var position = ResolutionHelper.virtualPosition(Arrow.Position);
      if (rectCancel.Contains(position.X, position.Y) && Name.Length > 0)
      {
        // Removes only the final character; the length check leaves an empty name unchanged.
        Name = Name.Remove(Name.Length - 1);
      }
    }

    private void ClickedOnOk()
    {
      var position = ResolutionHelper.virtualPosition(Arrow.Position);
      // OK does nothing while Name is empty, and each accepted OK writes the current name to
      // gameCore.PickedName again.
      if (rectOk.Contains(position.X, position.Y) && Name.Length > 0)
      {
        Done = true;
        gameCore.PickedName = Name;
      }
    }

    /// <summary>
    /// Draw component
    /// </summary>
    /// <param name="gameTime">Gametime</param>
    public override void Draw(GameTime gameTime)
    {
      spriteBatch.Begin(SpriteSortMode.Deferred, null, null, null, null, null);

      DrawBackground();

      spriteBatch.Draw(spriteOverlay, rectArrowLeft, sourceRectArrowLeft, Color.White);
      spriteBatch.Draw(spriteOverlay, rectArrowRight, sourceRectArrowRight, Color.White);
      spriteBatch.Draw(spriteOverlay, rectOk, sourceRectOk, Color.White);
      spriteBatch.Draw(spriteOverlay, rectCancel, sourceRectCancel, Color.White);

      teletype.DrawString("NAME", new Vector2(pivotName.X + 1, pivotName.Y - 1));
      // The name box is 7 × 2 tiles with its label one tile above it and the typed name one tile
      // inside.
      bordertype.Draw(pivotName, new Pair<int, int>(7, 2), true, eMSXColor.white, false);
      teletype.DrawString(Name, new Vector2(pivotName.X + 1, pivotName.Y + 1));

      bordertype.Draw(pivotChar, new Pair<int, int>(5, 5), true, eMSXColor.white, false);
      // Only the currently selected character is shown, inside the 5 × 5 box that the pick area
      // covers.
      teletype.DrawStringGrid(chars[index].ToString(), new Vector2(pivotChar.X + 1, pivotChar.Y + 1), 4, eMSXColor.white, false);

      spriteBatch.End();

      base.Draw(gameTime);
    }

    private void DrawBackground()
    {
      for (var y = 0; y < sh; y++)
      {
        for (var x = 0; x < sw; x++)
        {
          spriteBatch.Draw(spriteTileset, ResolutionHelper.virtualRectTile(new Vector2(x * ts, y * ts)), new Rectangle(19, 1, ts, ts), Color.White);
        }
      }
    }
  }
}
