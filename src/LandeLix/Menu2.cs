/*
 * Shows a vertical list of bordered, clickable menu items with an optional caption and reports the
 * chosen item's index through MenuStatus. A caller first fills the list through either SetupMenu
 * overload, which also assigns each item's index and hit rectangle. Update then picks
 * automatically when fewer than two items exist, or on a click picks the first active item under
 * the pointer. Picking stores the index and disables and hides the component, so the caller reads
 * MenuStatus and must re-enable the component to show another menu.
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
  /// Menu component
  /// </summary>
  public class Menu2 : DrawableGameComponent
  {
    // Vars

    private Game game;

    public SpriteBatch spriteBatch;

    private Texture2D spriteTileset;

    private Teletype teletype;

    private Bordertype bordertype;

    private int ts;

    private int sh;

    private int sw;

    /// <summary>
    /// The list order is the items' index order and their vertical order on screen.
    /// </summary>
    private List<MenuItem> lMenuItem = new List<MenuItem>();

    public MenuType menuType;

    private string caption;

    /// <summary>
    /// Stays -1 until an option is picked, then holds the picked item's index.
    /// </summary>
    public int MenuStatus { get; set; }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="game">Game class reference</param>
    public Menu2(Game game)
      : base(game)
    {
      // define root directory
      game.Content.RootDirectory = "Content";

      // keep game reference
      this.game = game;

      // enabled & visible
      Enabled = true;
      Visible = true;

      // menu default value;
      this.MenuStatus = -1;
    }

    public override void Initialize()
    {
      ts = GameGraphic.TileSize;
      sw = GameGraphic.ScreenWidth / ts;
      sh = GameGraphic.ScreenHeight / ts;

      spriteTileset = TextureHelper.GeraTextura("Content/bitmaps/map.png");

      base.Initialize();
    }

    protected override void LoadContent()
    {
      // Create a new SpriteBatch, which can be used to draw textures.
      spriteBatch = new SpriteBatch(GraphicsDevice);

      teletype = new Teletype(game, spriteBatch);
      bordertype = new Bordertype(game, spriteBatch);
    }

    public void SetupMenu(string[] items, MenuType menuType)
    {
      this.caption = "";
      this.menuType = menuType;
      lMenuItem.Clear();

      // Menus with three or more items start higher, at y 86 instead of 120; each row is 64 pixels
      // tall, so three items sit at y 86, 150 and 214, each 320 wide at x 120.
      var startY = (items.Length > 2) ? 86 : 120;
      for (int c = 0; c < items.Length; c++)
      {
        var item = new MenuItem()
        {
          itemName = items[c],
          index = c,
          rectangle = new Rectangle(120, startY + c * 64, 320, 64)
        };

        lMenuItem.Add(item);
      }
    }

    /// <summary>
    /// Unlike the string overload, this keeps the caller's MenuItem objects and their Active flags
    /// and overwrites only their index and rectangle.
    /// </summary>
    public void SetupMenu(MenuItem[] items, MenuType menuType, string caption)
    {
      this.caption = caption;
      this.menuType = menuType;
      lMenuItem.Clear();

      var startY = (items.Length > 2) ? 86 : 120;
      for (int c = 0; c < items.Length; c++)
      {
        var item = items[c];
        item.index = c;
        item.rectangle = new Rectangle(120, startY + c * 64, 320, 64);

        lMenuItem.Add(item);
      }
    }

    /// <summary>
    /// Update component
    /// </summary>
    /// <param name="gameTime">Gametime</param>
    public override void Update(GameTime gameTime)
    {
      // With fewer than two items there is nothing to choose, so index 0 is picked at once, even
      // for an empty list.
      if (lMenuItem.Count < 2)
      {
        PickOption(0);
      }

      // check for mouse state input
      UpdateMouseState();

      base.Update(gameTime);
    }

    private void UpdateMouseState()
    {
      if (Arrow.LeftClick == true)
      {
        // Only active items respond to clicks; inactive ones are still drawn, in gray.
        var itemsActive = lMenuItem.Where(l => l.Active);

        foreach (var item in itemsActive)
        {
          var position = ResolutionHelper.virtualPosition(Arrow.Position);

          if (ResolutionHelper.virtualRect(item.rectangle).Contains(position))
          {
            PickOption(item.index);
            // The first matching active item wins and the rest are not checked.
            break;
          }
        }

        // reset
        Arrow.LeftClick = false;
      }
    }

    private void PickOption(int index)
    {
      MenuStatus = index;

      // In XNA, a disabled component stops receiving Update and an invisible one stops receiving
      // Draw, so the menu goes quiet until the caller re-enables it.
      Enabled = Visible = false;
    }

    /// <summary>
    /// Draw component
    /// </summary>
    /// <param name="gameTime">Gametime</param>
    public override void Draw(GameTime gameTime)
    {
      spriteBatch.Begin(SpriteSortMode.Deferred, null, null, null, null, null);

      DrawBackground();

      // Draw reads lMenuItem[0], so at least one item must be set up first; the caption sits one
      // tile right of and one tile above the first item's box.
      teletype.DrawStringGrid(caption, new Vector2(lMenuItem[0].rectangleType.Left + 1, lMenuItem[0].rectangleType.Top - 1), 1, eMSXColor.white, false);

      foreach (var item in lMenuItem)
      {
        var color = item.Active ? eMSXColor.white : eMSXColor.gray;
        // Each box is drawn 20 × 2 tiles from the item's tile rectangle, with its text one tile in
        // from the top-left corner.
        bordertype.Draw(new Pair<int, int>(item.rectangleType.Left, item.rectangleType.Top), new Pair<int, int>(20, 2), true, color, false);
        teletype.DrawStringGrid(item.itemName, new Vector2(item.rectangleType.Left + 1, item.rectangleType.Top + 1), 1, color, false);
      }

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
