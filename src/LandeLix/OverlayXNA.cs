/*
 * Draws the in-game HUD over the tile view and turns taps on it into game actions. Each frame,
 * Update hit-tests the active overlay icons and, while the use or drop panel is open, the item
 * grid. Draw then paints the panels, player stats, a floating score label and the icons through
 * one SpriteBatch, which it shares with the text and border helpers built in LoadContent.
 * Hit-testing and drawing use the same layout formulas (SetTilePosition and the three-column item
 * grid), so changing one side means changing the other. The score label appears when GameCore
 * raises ScoreLabel and is hidden again by a timer.
 */
using System;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Input.Touch;
using IxreNix;

namespace LandeLix
{
	public class OverlayXNA:DrawableGameComponent
	{
		/// <summary>
		/// Loaded in Initialize: the overlay icon sheet, the item sheet, and the marker drawn over
		/// equipped items.
		/// </summary>
		Texture2D spriteOverlay, spriteItem, spriteInUse;
		private Teletype teletype;
		private Bordertype bordertype;
		private Game game;
		private SpriteBatch spriteBatch;
		private TileEngineXNA tileEngine;
		private GameCore gameCore;
		/// <summary>
		/// A System.Timers.Timer raises Elapsed on a thread-pool thread, not in the game loop, so
		/// showScoreLabel is cleared from a different thread than the one that draws it.
		/// </summary>
		private System.Timers.Timer scoreTimer;
		private bool showScoreLabel;
		private string scoreLabelText;
		private eMSXColor scoreLabelColor;
		/// <summary>
		/// Pixels the score label has risen since it appeared; set to 0 for each new score and
		/// capped at 12 in DrawScoreLabel.
		/// </summary>
		private int nudge;
		/// <summary>
		/// Supplies the alternating color used for the low-HP warning in DrawPlayerInfo.
		/// </summary>
		Blinker blinker;

		public OverlayXNA(Game game,TileEngineXNA tileEngine,GameCore gameCore) : base(game)
		{
			// Sets the content root on the shared Game's ContentManager, although the textures
			// here are loaded by path through TextureHelper.
			game.Content.RootDirectory = "Content";
			this.game = game;
			this.tileEngine = tileEngine;
			this.gameCore = gameCore;
			// Every ScoreLabel event runs ScoreLabelTimer, so a new score replaces a label that is
			// still showing.
			this.gameCore.ScoreLabel += new GameCore.EventHandler(ScoreLabelTimer);

			scoreTimer = new System.Timers.Timer();
			scoreTimer.Elapsed += new System.Timers.ElapsedEventHandler(ScoreTimer_Elapsed);

			blinker = new Blinker();
		}

		/// <summary>
		/// Shows the score text, picks its color by score type (any other type is black) and starts
		/// the 1200 ms timer after which ScoreTimer_Elapsed hides the label.
		/// </summary>
		void ScoreLabelTimer(ScoreLabelEventArgs e)
		{
			showScoreLabel = true;
			scoreLabelText = e.score.ToString();
			// Resetting nudge makes each new label start at its lowest point above the player.
			nudge = 0;

			switch (e.type)
			{
				case eScoreType.Gold:
					scoreLabelColor = eMSXColor.darkyellow;
					break;
				case eScoreType.XP:
					scoreLabelColor = eMSXColor.white;
					break;
				case eScoreType.Damage:
					scoreLabelColor=eMSXColor.darkred;
					break;
				default:
					scoreLabelColor=eMSXColor.black;
					break;
			}
			scoreTimer.Interval = 1200;
			scoreTimer.Start();


		}

		/// <summary>
		/// Only clears the flag, so further firings of the timer change nothing until a new score
		/// arrives.
		/// </summary>
		void ScoreTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			showScoreLabel = false;
		}

		/// <summary>
		/// Textures are loaded before base.Initialize, which for a DrawableGameComponent goes on to
		/// call LoadContent, where the SpriteBatch and the helpers are built.
		/// </summary>
		public override void Initialize()
		{
			spriteOverlay = TextureHelper.GeraTextura("Content/Interface/overlay.png");
			spriteItem = TextureHelper.GeraTextura("Content/bitmaps/items.png");
			spriteInUse = TextureHelper.GeraTextura("Content/Interface/inuse.png");
			base.Initialize();
		}

		protected override void LoadContent()
		{
			// Create a new SpriteBatch, which can be used to draw textures.
			spriteBatch = new SpriteBatch(GraphicsDevice);
			// Teletype and Bordertype draw into this SpriteBatch, so they have to be created after
			// it, and they may only be used between Begin and End in Draw.
			teletype = new Teletype(game, spriteBatch);
			bordertype = new Bordertype(game, spriteBatch);
			base.LoadContent();
		}

		public override void Update(GameTime gameTime)
		{
			// Reacts only on a frame where Arrow.LeftClick is set; a handler that uses the tap
			// clears the flag.
			if (Arrow.LeftClick)
			{

				// Icons are tested first. A hit deactivates the icon and clears LeftClick, but the
				// panel checks below still run this frame with the same tap position.
				UpdateIcons();

				if (gameCore.overlayManager.bViewUse)
				{
					UpdateUseElementsItems();
				}

				if (gameCore.overlayManager.bViewDrop)
				{
					UpdateDropElementsItems();
				}
			}

			base.Update(gameTime);
		}

		/// <summary>
		/// Rebuilds the icon layout in the same order as DrawIcons. Every active icon whose
		/// half-size rectangle contains the tap is deactivated, because the loop does not stop at
		/// the first hit.
		/// </summary>
		private void UpdateIcons()
		{
			
			// The counts include inactive overlays. Each active icon takes the current stack index
			// and then decrements it, so in list order the first active BottomLeft icon gets the
			// highest slot. For example, three active BottomLeft overlays get stacks 2, 1, 0,
			// which SetTilePosition turns into columns 12, 7, 2.
			int x = gameCore.overlayManager.overlays.Count(l => l.position == OverlayPosition.BottomLeft) - 1;
			int y = gameCore.overlayManager.overlays.Count(l => l.position == OverlayPosition.TopLeft) - 1;
			int z = gameCore.overlayManager.overlays.Count(l => l.position == OverlayPosition.TopRight) - 1;

			// The tap is converted to the virtual coordinate space and compared directly against
			// the tile-unit rectangles below.
			Point tapPosition = ResolutionHelper.virtualPositionAspectRatio(Arrow.TilePosition);

			foreach (var icon in gameCore.overlayManager.overlays.Where(l=>l.Active))
			{
				Pair<int, int> pair;
								
				switch (icon.position)
				{
					case OverlayPosition.BottomLeft:
						pair = SetTilePosition(icon.position, icon.board.graphicMetadata.Size, x--);
						break;

					case OverlayPosition.TopLeft:
						pair = SetTilePosition(icon.position, icon.board.graphicMetadata.Size, y--);
						break;

					case OverlayPosition.TopRight:
						// SetTilePosition ignores the stack for TopRight, so z-- here and the
						// fixed 0 in DrawIcons give the same spot.
						pair = SetTilePosition(icon.position, icon.board.graphicMetadata.Size,z--);
						break;

					default:
						pair = SetTilePosition(icon.position, icon.board.graphicMetadata.Size,0);
						break;
				}
				
				// The hit box is half the graphic size in tiles, which matches DrawIcons, where
				// the icon is drawn at Size*TileSize/2 pixels.
				Rectangle iconRec = new Rectangle(pair.X, pair.Y, icon.board.graphicMetadata.Size.X / 2, icon.board.graphicMetadata.Size.Y / 2);

				if (iconRec.Contains(tapPosition.X, tapPosition.Y))
				{
					// The chained assignment clears both the pending click and the icon's Active
					// flag, so the icon is skipped on the next draw.
					Arrow.LeftClick = icon.Active = false;
				}
			}
		}

		/// <summary>
		/// Maps the tap onto the USE grid: three columns with 4 tiles per cell, starting one tile
		/// inside the box at (6,1). Item 4, for example, is column 1, row 1, so its cell starts at
		/// (11,6) and covers 4x4 tiles. The panel is closed before UseItem runs.
		/// </summary>
		private void UpdateUseElementsItems()
		{
			int itemCount = gameCore.player.usableItems.Count;

			if (itemCount > 0)
			{
				Pair<int, int> startBox1 = new Pair<int, int>(6, 1);
				Point tapPosition = ResolutionHelper.virtualPositionAspectRatio(Arrow.TilePosition);

				for (int i = 0; i < itemCount; i++)
				{
					Pair<int, int> iPos = new Pair<int, int>(1 + startBox1.X + (i % 3) * 4, 1 + startBox1.Y + (i / 3) * 4);
					Rectangle itemRec = new Rectangle(iPos.X, iPos.Y, 4, 4);

					if (itemRec.Contains(tapPosition.X, tapPosition.Y))
					{
						Arrow.LeftClick=false;
						gameCore.overlayManager.bViewUse = false;
						gameCore.player.UseItem(i);
						// Returning at once means one tap acts on at most one item; itemCount was
						// read before the item was used.
						return;
					}
				}
			}
		}

		/// <summary>
		/// Uses the same grid as UpdateUseElementsItems, but over the full item list; here the item
		/// is dropped before the panel closes.
		/// </summary>
		private void UpdateDropElementsItems()
		{
			int itemCount = gameCore.player.items.Count;

			if (itemCount > 0)
			{
				Pair<int, int> startBox1 = new Pair<int, int>(6, 1);
				Point tapPosition = ResolutionHelper.virtualPositionAspectRatio(Arrow.TilePosition);

				for (int i = 0; i < itemCount; i++)
				{
					Pair<int, int> iPos = new Pair<int, int>(1 + startBox1.X + (i % 3) * 4, 1 + startBox1.Y + (i / 3) * 4);
					Rectangle itemRec = new Rectangle(iPos.X, iPos.Y, 4, 4);

					if (itemRec.Contains(tapPosition.X, tapPosition.Y))
					{
						Arrow.LeftClick = false;
						gameCore.DropItem(i);
						gameCore.overlayManager.bViewDrop = false;
						return;
					}
				}
			}
		}
		
		/// <summary>
		/// A SpriteBatch begun with no arguments draws in call order, so later calls paint over
		/// earlier ones and the icons, drawn last, sit on top of the panels.
		/// </summary>
		public override void Draw(GameTime gameTime)
		{
			spriteBatch.Begin();

			//Blocos em Overlay
			DrawDropElements();
			// The shop item ID is looked up every frame, even though DrawShopElements draws
			// nothing outside the shop map.
			DrawShopElements(gameCore.shop.GetItemID(gameCore.SelectedShopItem));
			DrawPlayerInfo();
			DrawScoreLabel();
			DrawDataElements();
			DrawUseElements();


			DrawIcons();
			
			spriteBatch.End();

			base.Draw(gameTime);
		}

		/// <summary>
		/// Draws the name on row 0 and "HP/MaxHP" on row 1 in the player sprite's color. At or
		/// below 20% of MaxHP plus 2, both lines blink and the HP text doubles in size. With MaxHP
		/// 50, for example, this starts at HP 12.
		/// </summary>
		private void DrawPlayerInfo()
		{
			eMSXColor color = (eMSXColor)gameCore.player.board.graphicMetadata.Color;
			int size = 1;
			if (gameCore.player.HP <= (gameCore.player.MaxHP * 0.2 + 2))
			{
				color = blinker.Blink();
				size = 2;
			}

			teletype.DrawStringGrid(string.Format("{0}", gameCore.player.Name), new Vector2(1, 0), 1, color,true);
			teletype.DrawStringGrid(string.Format("{0}/{1}", gameCore.player.HP, gameCore.player.MaxHP), new Vector2(1, 1), size, color,true);
		}

		/// <summary>
		/// Places the label relative to the player's screen position from the tile engine, in pixel
		/// units rather than grid units.
		/// </summary>
		private void DrawScoreLabel()
		{
			if (showScoreLabel)
			{

				Vector2 position;
				Rectangle source;
				tileEngine.AdjustScreenPosition(gameCore.player.board,out position, out source);

				// nudge grows by one per drawn frame up to 12, so the label climbs from 14 to 26
				// pixels above the player and stays there until the timer hides it.
				position.Y -= 14 + nudge;
				if (nudge < 12)
				{
					nudge++;
				}
				
				// Shifts the label left as the text grows: one digit moves it 8 right, while "150"
				// moves it 8 - 16 = -8.
				position.X += 8 - 8 * (scoreLabelText.Length - 1);

				teletype.DrawString(scoreLabelText,position,1, scoreLabelColor, true);

			}
		}


		/// <summary>
		/// Draws the active icons with the same stacking as UpdateIcons. TopRight falls to the
		/// default case, which is fine because its position does not depend on the stack.
		/// </summary>
		private void DrawIcons()
		{
			int x = gameCore.overlayManager.overlays.Count(l => l.position == OverlayPosition.BottomLeft) - 1;
			int y = gameCore.overlayManager.overlays.Count(l => l.position == OverlayPosition.TopLeft) - 1;
			
			
			foreach (var icon in gameCore.overlayManager.overlays.Where(l=>l.Active))
			{
				Rectangle iconSource = GetSourceRectangle(icon);
				
				Pair<int, int> position;

				switch (icon.position)
				{

					case OverlayPosition.BottomLeft:
						position = SetTilePosition(icon.position, icon.board.graphicMetadata.Size, x--);
						break;

					case OverlayPosition.TopLeft:
						position = SetTilePosition(icon.position, icon.board.graphicMetadata.Size, y--);
						break;

					default:
						position = SetTilePosition(icon.position, icon.board.graphicMetadata.Size,0);
						break;
				}

				// The grid position is turned into pixels by TileSize and adjusted for aspect
				// ratio, and the icon is drawn at half the size of its source rectangle.
				Rectangle targetRec = ResolutionHelper.virtualRectAspectRatio(ResolutionHelper.Transform(position, GameGraphic.TileSize), icon.board.graphicMetadata.Size.X * GameGraphic.TileSize / 2, icon.board.graphicMetadata.Size.Y * GameGraphic.TileSize / 2);
				
				spriteBatch.Draw(spriteOverlay, targetRec, iconSource, Color.White);
			}
			
		}
		
		/// <summary>
		/// Draws the stats box, then keys, then items. The keys and items boxes are skipped when
		/// their lists are empty.
		/// </summary>
		private void DrawDataElements()
		{
			if (gameCore.overlayManager.bViewData)
			{
				DrawDataElementsData();
				DrawDataElementsKeys();
				DrawDataElementsItems();
			}
		}

		private void DrawDataElementsItems()
		{
			int itemCount = gameCore.player.items.Count;

			if (itemCount > 0)
			{
				// The box grows two tiles per item with a minimum width of 6, so two items give
				// max(6, 7) = 7. Items sit at columns 2, 4, and so on of row 7, shifted 4 pixels
				// down, and equipped ones get the in-use marker.
				Pair<int, int> box1 = new Pair<int, int>(1, 6);
				bordertype.Draw(box1, new Pair<int, int>(Math.Max(6, 3 + itemCount * 2), 3), true);
				teletype.DrawStringGrid("ITEMS", new Vector2(box1.X + 1, box1.Y), 1, eMSXColor.white,false);

				for (int i = 0; i < itemCount; i++)
				{
					Item item = gameCore.player.items[i];
					ItemMetadata iMetadata = GameContent.dItemsMetadata[item.ID];
					
					DrawItem(new Pair<int, int>(box1.X + 1 +i*2, box1.Y + 1), 0, 4, iMetadata,gameCore.player.equip.allEquip.Contains(item));
				}
			}
		}

		private void DrawDataElementsKeys()
		{
			int itemCount = gameCore.player.keys.Count;
			if (itemCount > 0)
			{
				Pair<int, int> box2 = new Pair<int, int>(1, 10);
				// All keys share one pivot and are spread by a 32-pixel factorX, which is two grid
				// cells at 16 pixels each. For the same count, this box is one tile narrower than
				// the items box.
				bordertype.Draw(box2, new Pair<int, int>(Math.Max(6, 2 + itemCount * 2), 3), true);
				teletype.DrawStringGrid("KEYS", new Vector2(box2.X + 1, box2.Y), 1, eMSXColor.white,false);

				for (int i = 0; i < itemCount; i++)
				{
					Item item = gameCore.player.keys[i];
					ItemMetadata iMetadata = GameContent.dItemsMetadata[item.ID];
					
					DrawItem(new Pair<int, int>(box2.X + 1, box2.Y + 1), i*32, 4, iMetadata);
				}
			}
		}

		private void DrawDataElementsData()
		{
			// A fixed 15x5 box at the top left, with four stat rows under the DATA label.
			Pair<int, int> box0 = new Pair<int, int>(1, 0);
			bordertype.Draw(box0,new Pair<int,int>(15, 5),true);
			teletype.DrawStringGrid("DATA", new Vector2(box0.X + 1, box0.Y), 1, eMSXColor.white,false);
			
			
			teletype.DrawStringGrid(string.Format("AC   {0}", gameCore.player.Defense), new Vector2(box0.X +1, box0.Y+1), 1, eMSXColor.white, true);
			teletype.DrawStringGrid(string.Format("PW   {0}", gameCore.player.Attack), new Vector2(box0.X +1, box0.Y+2), 1, eMSXColor.white, true);
			teletype.DrawStringGrid(string.Format("EXP  {0}", gameCore.player.XP), new Vector2(box0.X +1, box0.Y+3), 1, eMSXColor.white, true);
			teletype.DrawStringGrid(string.Format("GOLD {0}", gameCore.player.Gold), new Vector2(box0.X +1, box0.Y+4), 1, eMSXColor.white, true);
		}

		private void DrawUseElements()
		{
			if (gameCore.overlayManager.bViewUse)
			{
				DrawUseElementsItems();
			}
		}
		
		/// <summary>
		/// Uses the same cell layout as UpdateUseElementsItems. Each item gets a 3x3 border inside
		/// its 4-tile cell and its sprite one tile further in.
		/// </summary>
		private void DrawUseElementsItems()
		{
			int itemCount = gameCore.player.usableItems.Count;

			if (itemCount > 0)
			{
				Pair<int, int> startBox1 = new Pair<int, int>(6, 1);
				// The panel outline is fixed at 14x13 whatever the item count.
				bordertype.Draw(startBox1, new Pair<int, int>(14, 13), true);
				teletype.DrawStringGrid("USE", new Vector2(startBox1.X + 1, startBox1.Y), 1, eMSXColor.white, false);

				for (int i = 0; i < itemCount; i++)
				{
					Pair<int, int> iPos = new Pair<int, int>(1 + startBox1.X + (i % 3) * 4, 1 + startBox1.Y + (i / 3) * 4);
					bordertype.Draw(iPos, new Pair<int, int>(3, 3), true);

					Item item = gameCore.player.usableItems[i];
					ItemMetadata iMetadata = GameContent.dItemsMetadata[item.ID];

					DrawItem(new Pair<int, int>(iPos.X + 1, iPos.Y + 1), 0, 0, iMetadata);
				}
			}
		}

		private void DrawDropElements()
		{
			if (gameCore.overlayManager.bViewDrop)
			{
				DrawDropElementsItems();
			}
		}
		
		/// <summary>
		/// Same layout as the USE panel, but over player.items, and equipped items are marked.
		/// </summary>
		private void DrawDropElementsItems()
		{
			int itemCount = gameCore.player.items.Count;

			if (itemCount > 0)
			{
				Pair<int, int> startBox1 = new Pair<int, int>(6, 1);
				bordertype.Draw(startBox1,new Pair<int,int>(14, 13),true);
				teletype.DrawStringGrid("DROP", new Vector2(startBox1.X + 1, startBox1.Y), 1, eMSXColor.white,false);

				for (int i = 0; i < itemCount; i++)
				{
					Pair<int, int> iPos = new Pair<int, int>(1 + startBox1.X + (i%3)*4, 1 + startBox1.Y + (i/3)*4);
					bordertype.Draw(iPos, new Pair<int,int>(3, 3),true);
					
					Item item = gameCore.player.items[i];
					ItemMetadata iMetadata = GameContent.dItemsMetadata[item.ID];
										
					DrawItem(new Pair<int, int>(iPos.X + 1, iPos.Y + 1), 0,0, iMetadata,gameCore.player.equip.allEquip.Contains(item));
				}
			}
		}

		/// <summary>
		/// Draws only on the shop map. The name comes from the item's type and the price from the
		/// shop inventory at SelectedShopItem, while the sprite uses the ItemID passed in from
		/// Draw.
		/// </summary>
		private void DrawShopElements(int ItemID)
		{
			if (gameCore.player.board.Map == (int)MapsNome.Shop)
			{
				ItemMetadata iMetadata = GameContent.dItemsMetadata[ItemID];
				ItemType iType = GameContent.dItemTypes[iMetadata.ItemTypeID];

				int price = gameCore.shop.inventory[gameCore.SelectedShopItem].Value;

				teletype.DrawStringGrid("ITEM", new Vector2(10,3), 1, eMSXColor.white, false);
				bordertype.Draw(new Pair<int,int>(9, 4), new Pair<int,int>(7,2), true);
				teletype.DrawStringGrid(iType.Name, new Vector2(10,5), 1, eMSXColor.white, false);
				teletype.DrawStringGrid("PRICE", new Vector2(19,3), 1,eMSXColor.white, false);
				bordertype.Draw(new Pair<int, int>(18,4), new Pair<int, int>(7,2), true);
				teletype.DrawStringGrid(price.ToString(),new Vector2(19,5), 1,eMSXColor.white, false);
				bordertype.Draw(new Pair<int,int>(15,8), new Pair<int,int>(3,3), true);
				// The -4 and 4 pixel offsets nudge the sprite inside the 3x3 box at (15,8).
				DrawItem(new Pair<int,int>(16,9), -4, 4, iMetadata);
			}

		}

		/// <summary>
		/// pivot is in 16-pixel grid units and factorX/factorY add raw pixels. The sheet's source
		/// rectangle is the bitmap position plus a gap that grows per cell. With a Width of 32, X 0
		/// becomes 1, and X 64 gives s = 2*(1+2) = 6, so the source starts at 70. Y is handled the
		/// same way with Height.
		/// </summary>
		private void DrawItem(Pair<int, int> pivot, int factorX, int factorY,ItemMetadata imd, bool inUse = false)
		{
			Vector2 position;
			position.X = pivot.X * 16 + factorX;
			position.Y = pivot.Y * 16 + factorY;

			int Width = GameGraphic.TileSize * 2;
			int Height = GameGraphic.TileSize * 2;

			int j = imd.boardMetadata.BitmapPosition.X;
			int s = 1;
			if (j > 0)
			{
				s = 2 * (1 + j / Width);
			}


			int i = imd.boardMetadata.BitmapPosition.Y;
			int r = 1;
			if (i > 0)
			{
				r = 2 * (1 + i / Height);
			}


			j += s;
			i += r;
			
			Rectangle source = new Rectangle(j, i, Width, Height);

			Rectangle target = ResolutionHelper.virtualRect(position, Width, Height);

			spriteBatch.Draw(spriteItem, target, source, Color.White);

			if (inUse)
			{
				// The marker is drawn at a quarter of its texture size on the item's top-left
				// corner, after the item so it lies on top.
				Rectangle inUseTarget = ResolutionHelper.virtualRect(position, spriteInUse.Width / 4, spriteInUse.Height / 4);
					
				spriteBatch.Draw(spriteInUse, inUseTarget, Color.White);
			}

		}
		
		/// <summary>
		/// Returns grid tile coordinates. Each TopLeft stack step moves 5 rows down and each
		/// BottomLeft step moves 5 columns right. Right-edge positions ignore the stack, and any
		/// other position value gives (1,1).
		/// </summary>
		private Pair<int,int> SetTilePosition(OverlayPosition position, Pair<int, int> size,int stack=0)
		{
			switch (position)
			{
				case OverlayPosition.TopLeft:
					return new Pair<int, int>(2, 4 + 5 * stack);
				
				case OverlayPosition.TopRight:
					return new Pair<int, int>(GameGraphic.ScreenWidth/GameGraphic.TileSize - size.X/4, 4);
				
				case OverlayPosition.BottomLeft:
					return new Pair<int, int>(2 + 5 * stack, GameGraphic.ScreenHeight/GameGraphic.TileSize - 2 - size.Y / 2);

				case OverlayPosition.BottomRight:
					return new Pair<int, int>(GameGraphic.ScreenWidth/GameGraphic.TileSize - size.X/4, GameGraphic.ScreenHeight/GameGraphic.TileSize - 2 - size.Y / 2);
				
				default:
					return new Pair<int, int>(1,1);
			}
		}

		/// <summary>
		/// The source region on the overlay sheet starts at BitmapPosition in pixels and spans Size
		/// tiles times TileSize.
		/// </summary>
		private Rectangle GetSourceRectangle(Overlay o)
		{
			return new Rectangle(o.board.graphicMetadata.BitmapPosition.X, o.board.graphicMetadata.BitmapPosition.Y, o.board.graphicMetadata.Size.X * GameGraphic.TileSize, o.board.graphicMetadata.Size.Y * GameGraphic.TileSize);
		}

	}
}
