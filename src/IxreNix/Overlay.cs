/*
 * A touch button drawn over the board; its type picks both its sprite cell and its screen corner.
 * Active starts true and stays so until something sets it false; the map step then removes
 * inactive overlays and treats them as presses.
 */
namespace IxreNix
{
	public class Overlay
	{
		public OverlayType type;
		public bool Active
		{
			get;
			set; //in touch
		}
		public OverlayPosition position;
		public BoardElement board;

		public Overlay(OverlayType type)
		{
			this.type = type;
			Active = true;
			board = new BoardElement();
			board.graphicMetadata = new BoardElementMetadata();
			board.graphicMetadata.Size  = new Pair<int,int> (8, 8);
			// Sprites sit in a 13-column grid of 8-tile cells with a 2-unit gap and a 1-unit
			// border. Type 15 gives column 2 and row 1, so x = 2*TileSize*8 + 5 and y = TileSize*8
			// + 3.
			int col = (int)type % 13;
			int x = col * GameGraphic.TileSize * 8;
            x += 1 + col * 2;
			int lin = (int)type / 13;
			int y = lin * GameGraphic.TileSize * 8;
			y += 1 + lin * 2;
			board.graphicMetadata.BitmapPosition = new Pair<int, int>(x,y);
			board.graphicMetadata.Frames = 1;
			board.graphicMetadata.Animated = false;
			position = SetPosition();
		}

		private OverlayPosition SetPosition()
		{
			switch (type)
			{
				case OverlayType.info:
					return OverlayPosition.BottomLeft;
				case OverlayType.attack:
					return OverlayPosition.BottomRight;
				case OverlayType.door:
					return OverlayPosition.BottomRight;
				case OverlayType.magic:
					return OverlayPosition.BottomRight;
				case OverlayType.buy:
					return OverlayPosition.TopLeft;
				case OverlayType.chest:
					return OverlayPosition.TopLeft;
				case OverlayType.right:
					return OverlayPosition.TopRight;
				case OverlayType.data:
					return OverlayPosition.BottomLeft;
				case OverlayType.use:
					return OverlayPosition.BottomLeft;
				case OverlayType.drop:
					return OverlayPosition.BottomLeft;
				default:
					return OverlayPosition.BottomLeft;
			}
		}
	}
}
