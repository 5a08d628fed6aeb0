/*
 * Runs the same fewest-steps queue search as the full-grid finder, but on a grid four times
 * coarser. The start is the element's compact position, and the goal is the top target divided by
 * 4. Which neighbour a cell may reach depends only on the compactTiles values of the current and
 * neighbouring cells, with a separate pair of value sets for each direction. When the goal is
 * reached, the first move goes through ResolveCantos. That method may swap it for a perpendicular
 * move, based on the element's fine offset within its 4×4 block and the map's Blocked checks.
 */
using System.Collections.Generic;
using System.Linq;

namespace IxreNix
{
	public class BoardPathFinderDijkstraCompact
	{
		/// <summary>
		/// At most 100 steps are expanded per search; after that DoIt returns Idle.
		/// </summary>
		private const int	MAXDIJKSTRA = 100;
		private	int			iteracoes;

		public BoardManager	boardManager;

		public	BoardPathFinderDijkstraCompact(BoardManager						boardManager)
		{
			this.boardManager = boardManager;
		}

		struct Passo
		{
			public int			peso;
			public	Pair<int, int>	posicao;
			public	Movement		direcao;

			public	Passo(int peso, Pair<int, int> posicao, Movement direcao)
			{
				this.peso		= peso;
				this.posicao	= posicao;
				this.direcao	= direcao;
			}
		}

		Passo								passoAtual;
		Queue<Passo>						qPassos = new Queue<Passo>();
		List<Pair<int, int>>				visitados = new List<Pair<int, int>>();

		/// <summary>
		/// A single goal in compact coordinates; no neighbourhood cells are added here.
		/// </summary>
		Pair<int, int>						target;

		private	void Inicializa(BoardElementMobile 					bem)
		{
			iteracoes = 0;
			qPassos.Clear();
			visitados.Clear();

			Pair<int, int>	pi = (Pair<int, int>)bem.compactWorldMapPosition.Clone();
			qPassos.Enqueue(new Passo(0, pi, Movement.Idle));

			// Integer division maps fine coordinates to compact ones, so a target at (13,9)
			// becomes (3,2).
			target = new Pair<int, int>(bem.target.Peek().X / 4, bem.target.Peek().Y / 4);
		}

		public Movement					DoIt(BoardElementMobile	bem)
		{
			Inicializa(bem);

			while (qPassos.Count != 0)
			{
				if (SaidaMAXDIJKSTRA())
					return Movement.Idle;

				passoAtual = qPassos.Dequeue();

				if (ResolveVisitados())
					continue ;

				// The coarse first move is corrected for the element's fine position before it is
				// returned. A start that is already the goal sends Idle through the same rules.
				if (Chegou())
					return (ResolveCantos(bem, passoAtual.direcao));
				Seek(bem);
			}
			return (Movement.Idle);
		}

		/// <summary>
		/// The rules run in sequence, and each one sees the value left by the earlier ones. For
		/// example, a Right turned into Up by the first rule can later be turned into Left by the
		/// X%4 or Up rules. Offsets come from the fine coordinates modulo 4, and the Blocked checks
		/// use the element itself.
		/// </summary>
		private	Movement					ResolveCantos(BoardElementMobile bem, Movement retval)
		{
			// At fine offset Y%4 of 3, a blocked Right or Left becomes Up.
			if (bem.worldMapPosition.Y % 4 == 3
				&&	((retval == Movement.Right && boardManager.map.BlockedRight(bem)
				||	(retval == Movement.Left && boardManager.map.BlockedLeft(bem)))))
					retval = Movement.Up;

			// At X%4 of 3, a blocked Down or Up becomes Left.
			if (bem.worldMapPosition.X % 4 == 3
				&&	((retval == Movement.Down && boardManager.map.BlockedDown(bem)
				||	(retval == Movement.Up && boardManager.map.BlockedUp(bem)))))
					retval = Movement.Left;

			// A blocked Right into a compact cell holding 12 becomes Up at Y%4 of 2 or Down at Y%4
			// of 0, and stays Right at offsets 1 and 3. A fine Y of 6 gives offset 2, so the move
			// becomes Up.
			if (retval == Movement.Right && boardManager.map.BlockedRight(bem) && boardManager.map.compactTiles[bem.compactWorldMapPosition.Y][bem.compactWorldMapPosition.X + 1] == 12)
			{
				if (bem.worldMapPosition.Y % 4 == 2)
					retval = Movement.Up;
				if (bem.worldMapPosition.Y % 4 == 0)
					retval = Movement.Down;
			}
			// Left mirrors the Right rule, using the compact cell to the left.
			if (retval == Movement.Left && boardManager.map.BlockedLeft(bem) && boardManager.map.compactTiles[bem.compactWorldMapPosition.Y][bem.compactWorldMapPosition.X - 1] == 12)
			{
				if (bem.worldMapPosition.Y % 4 == 2)
					retval = Movement.Up;
				if (bem.worldMapPosition.Y % 4 == 0)
					retval = Movement.Down;
			}
			// A blocked Down into a compact cell holding 11 becomes Left at X%4 of 2 or Right at
			// X%4 of 0.
			if (retval == Movement.Down && boardManager.map.BlockedDown(bem) && boardManager.map.compactTiles[bem.compactWorldMapPosition.Y + 1][bem.compactWorldMapPosition.X] == 11)
			{
				if (bem.worldMapPosition.X % 4 == 2)
					retval = Movement.Left;
				if (bem.worldMapPosition.X % 4 == 0)
					retval = Movement.Right;
			}
			// Up mirrors the Down rule, using the compact cell above.
			if (retval == Movement.Up && boardManager.map.BlockedUp(bem) && boardManager.map.compactTiles[bem.compactWorldMapPosition.Y - 1][bem.compactWorldMapPosition.X] == 11)
			{
				if (bem.worldMapPosition.X % 4 == 2)
					retval = Movement.Left;
				if (bem.worldMapPosition.X % 4 == 0)
					retval = Movement.Right;
			}
			return(retval);
		}

		private	void	Seek(BoardElementMobile bem)
		{
			BoardElementMobile	bem2 = bem.GenerateMovementProjection(passoAtual.posicao);

			SeekUp(bem2);
			SeekRight(bem2);
			SeekDown(bem2);
			SeekLeft(bem2);
		}

		private	void	SeekUp(BoardElementMobile bem2)
		{
			Pair<int, int>	pCurrent = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y);
			// An upward exit is only considered from a cell holding 0 or 11.
			if (boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 0 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 11)
				return ;

			Pair<int, int>	pUp = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y - 1);
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Up : passoAtual.direcao);


			// The cell above must be on the grid and hold one of the eleven listed values. It is
			// then enqueued unless it has already been expanded or queued.
			if (pUp.Y >= 0
				&&	((boardManager.map.compactTiles[pUp.Y][pUp.X] == 0)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 3)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 4)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 6)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 7)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 8)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 10)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 11)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 13)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 14)
				||	(boardManager.map.compactTiles[pUp.Y][pUp.X] == 16))
				)
				if (!visitados.Exists(vis => (vis.X == pUp.X && vis.Y == pUp.Y))
				&& !qPassos.ToList().Exists(q1 => (q1.posicao.X == pUp.X && q1.posicao.Y == pUp.Y)))
					qPassos.Enqueue(new Passo(passoAtual.peso + 1, pUp, m));
		}

		private	void	SeekDown(BoardElementMobile bem2)
		{
			Pair<int, int>	pCurrent = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y);
			// A downward exit is allowed from a cell holding any of twelve listed values. The cell
			// below must hold 0 or 11, so these sets differ from the upward ones.
			if (boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 0 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 11 &&
				boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 3 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 4 &&
				boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 6 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 7 &&
				boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 8 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 9 &&
				boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 10 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 13 &&
				boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 14 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 16)
				return ;

			Pair<int, int>	pDown = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y + 1);
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Down : passoAtual.direcao);

			// The bound is the fine height divided by 4; a height of 30 gives compact rows 0 to 6.
			if (pDown.Y < boardManager.map.mapHeight / 4
				&&	((boardManager.map.compactTiles[pDown.Y][pDown.X] == 0)
				||	(boardManager.map.compactTiles[pDown.Y][pDown.X] == 11))
				)
				if (!visitados.Exists(vis => (vis.X == pDown.X && vis.Y == pDown.Y)) && !qPassos.ToList().Exists(q1 => (q1.posicao.X == pDown.X && q1.posicao.Y == pDown.Y)))
					qPassos.Enqueue(new Passo(passoAtual.peso + 1, pDown, m));
		}

		private	void	SeekLeft(BoardElementMobile bem2)
		{
			Pair<int, int>	pCurrent = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y);
			// Sideways moves use one set for both the current and the neighbouring cell: 0, 12 or
			// 16.
			if (boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 0 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 12 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 16)
				return ;

			Pair<int, int>	pLeft = new Pair<int, int>(passoAtual.posicao.X - 1, passoAtual.posicao.Y);
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Left : passoAtual.direcao);

			if (pLeft.X >= 0
				&&	((boardManager.map.compactTiles[pLeft.Y][pLeft.X] == 0)
				||	(boardManager.map.compactTiles[pLeft.Y][pLeft.X] == 12)
				||	(boardManager.map.compactTiles[pLeft.Y][pLeft.X] == 16))
				)
				if (!visitados.Exists(vis => (vis.X == pLeft.X && vis.Y == pLeft.Y)) && !qPassos.ToList().Exists(q1 => (q1.posicao.X == pLeft.X && q1.posicao.Y == pLeft.Y)))
					qPassos.Enqueue(new Passo(passoAtual.peso + 1, pLeft, m));
		}

		private	void	SeekRight(BoardElementMobile bem2)
		{
			Pair<int, int>	pCurrent = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y);
			if (boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 0 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 12 && boardManager.map.compactTiles[pCurrent.Y][pCurrent.X] != 16)
				return ;

			Pair<int, int>	pRight = new Pair<int, int>(passoAtual.posicao.X + 1, passoAtual.posicao.Y);
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Right : passoAtual.direcao);


			// The bound is the fine width divided by 4, matching the compact column count.
			if (pRight.X < boardManager.map.mapWidth / 4
				&&	((boardManager.map.compactTiles[pRight.Y][pRight.X] == 0)
				||	(boardManager.map.compactTiles[pRight.Y][pRight.X] == 12)
				||	(boardManager.map.compactTiles[pRight.Y][pRight.X] == 16)))
				if (!visitados.Exists(vis => (vis.X == pRight.X && vis.Y == pRight.Y)) && !qPassos.ToList().Exists(q1 => (q1.posicao.X == pRight.X && q1.posicao.Y == pRight.Y)))
					qPassos.Enqueue(new Passo(passoAtual.peso + 1, pRight, m));
		}

		private	bool	SaidaMAXDIJKSTRA()
		{
			++iteracoes;
			return iteracoes > MAXDIJKSTRA;
		}

		private	bool	ResolveVisitados()
		{
			bool	r = visitados.Exists(vis => (vis.X == passoAtual.posicao.X && vis.Y == passoAtual.posicao.Y));
			if (!r)
				visitados.Add(passoAtual.posicao);
			return r;
		}

		private	bool	Chegou()
		{
			// Only compact cells are compared, so any fine position inside the target's 4×4 block
			// counts as arrival.
			return (passoAtual.posicao.X == target.X && passoAtual.posicao.Y == target.Y);
		}
	}
}
