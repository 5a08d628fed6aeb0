/*
 * Decides a move by checking whether an L-shaped path from the element to its top target is clear,
 * testing one unit step at a time with BoardManager's CanMove checks. DoIt saves the position,
 * size and map in fields. The Handle methods walk from cp and advance it, so the second leg starts
 * where the first ended. Horizontal-then-vertical is tried first and yields the horizontal move;
 * otherwise vertical-then-horizontal yields the vertical move, and if neither is clear the result
 * is Idle.
 */
using System;

namespace IxreNix
{
	public class BoardPathFinderManhatan
	{
		private	BoardManager	boardManager;
		private	Pair<int, int>	cp;
		private Pair<int, int>	cs;
		private	int				cmap;

		public	BoardPathFinderManhatan(BoardManager boardManager)
		{
			this.boardManager = boardManager;
		}

		/// <summary>
		/// A negative difference means the target has the larger X: difX = 7 - 10 = -3 calls
		/// HandleRight.
		/// </summary>
		private	Movement		HandleHorizontal(int difX)
		{
			if (difX < 0)
				return (HandleRight(difX));
			else if (difX > 0)
				return (HandleLeft(difX));
			return (Movement.Idle);

		}

		private	Movement		HandleVertical(int difY)
		{
			if (difY < 0)
				return (HandleDown(difY));
			else if (difY > 0)
				return (HandleUp(difY));
			return (Movement.Idle);
		}

		private	Movement		HandleDown(int difY)
		{
			// Each step tests a fresh element at cp with the saved size and map. The first failing
			// step returns Idle and leaves cp where it stopped.
			int	mod = Math.Abs(difY);
			for (int i = 0; i < mod; ++i)
			{
				BoardElementMobile	bem = new BoardElementMobile();
				bem.graphicMetadata.Size = cs;
				bem.worldMapPosition = new Pair<int, int>(cp.X, cp.Y);
				bem.Map = cmap;
				if (! boardManager.CanMoveDown(bem))
					return (Movement.Idle);
				cp.Y += 1;
			}
			return (Movement.Down);
		}

		private	Movement		HandleUp(int difY)
		{
			int	mod = Math.Abs(difY);
			for (int i = 0; i < mod; ++i)
			{
				BoardElementMobile	bem = new BoardElementMobile();
				bem.graphicMetadata.Size = cs;
				bem.worldMapPosition = new Pair<int, int>(cp.X, cp.Y);
				bem.Map = cmap;
				if (! boardManager.CanMoveUp(bem))
					return (Movement.Idle);
				cp.Y -= 1;
			}
			return (Movement.Up);
		}

		private	Movement		HandleLeft(int difX)
		{
			int	mod = Math.Abs(difX);
			for (int i = 0; i < mod; ++i)
			{
				BoardElementMobile	bem = new BoardElementMobile();
				bem.graphicMetadata.Size = cs;
				bem.worldMapPosition = new Pair<int, int>(cp.X, cp.Y);
				bem.Map = cmap;
				if (! boardManager.CanMoveLeft(bem))
					return (Movement.Idle);
				cp.X -= 1;
			}
			return (Movement.Left);
		}

		private	Movement		HandleRight(int difX)
		{
			int	mod = Math.Abs(difX);
			for (int i = 0; i < mod; ++i)
			{
				BoardElementMobile	bem = new BoardElementMobile();
				bem.graphicMetadata.Size = cs;
				bem.worldMapPosition = new Pair<int, int>(cp.X, cp.Y);
				bem.Map = cmap;
				if (! boardManager.CanMoveRight(bem))
					return (Movement.Idle);
				cp.X += 1;
			}
			return (Movement.Right);
		}

		public Movement		DoIt(BoardElementMobile	bem)
		{
			this.cp = (Pair<int, int>)bem.worldMapPosition.Clone();
			this.cs = (Pair<int, int>)bem.graphicMetadata.Size.Clone();
			this.cmap = bem.Map;

			Movement	m1, m2;
			// Differences are current minus target. For example, from (10,5) to (7,8), difX is 3
			// (Left) and difY is -3 (Down), so a clear walk via (7,5) returns Left.
			int		difX = cp.X - bem.target.Peek().X;
			int		difY = cp.Y - bem.target.Peek().Y;

			if (difX == 0 && difY == 0)
				return (Movement.Idle);
			else if (difX == 0)
				return (HandleVertical(difY));
			else if (difY == 0)
				return (HandleHorizontal(difX));

			m1 =  HandleHorizontal(difX);
			m2 = HandleVertical(difY);
			if (m1 != Movement.Idle && m2 != Movement.Idle)
				return (m1);

			// cp must be restored because the first attempt moved it.
			cp = (Pair<int, int>)bem.worldMapPosition.Clone();
			m2 = HandleVertical(difY);
			m1 =  HandleHorizontal(difX);

			if (m1 != Movement.Idle && m2 != Movement.Idle)
				return (m2);

			return (Movement.Idle);
		}
	}
}
