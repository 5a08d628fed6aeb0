/*
 * Finds the first move that takes a mobile element from its world position toward a goal: the cell
 * on top of its target stack, or a cell beside the neighbourhood position BoardManager picks (an
 * Openable in the Room map, an NPC elsewhere). DoIt seeds a FIFO queue with the start and dequeues
 * one step at a time. Each step is recorded as visited, and its stored direction is returned if it
 * sits on a goal; otherwise its open neighbours are enqueued. Every step carries the first move
 * out of the start, so no path is ever rebuilt. The queue, visited list, goals and counter are
 * fields that every DoIt call resets.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace IxreNix
{
	public class BoardPathFinderDijkstra
	{
		/// <summary>
		/// Caps the dequeues per search: the counter is checked before each dequeue, so at most 500
		/// steps are expanded before DoIt gives up with Idle.
		/// </summary>
		private const int	MAXDIJKSTRA = 500;
		private	int			iteracoes;

		public BoardManager	boardManager;

		public	BoardPathFinderDijkstra(BoardManager						boardManager)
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
		/// Goals for Chegou: the target, plus four cells beside the neighbourhood position when one
		/// is found.
		/// </summary>
		List<Pair<int, int>>				lPosicoesTarget = new List<Pair<int, int>>();

		/// <summary>
		/// Clears what an earlier search left, seeds the queue with the start at weight 0 and Idle,
		/// and makes the target on top of the stack a goal.
		/// </summary>
		private	void Inicializa(BoardElementMobile 					bem)
		{
			iteracoes = 0;
			qPassos.Clear();
			visitados.Clear();
			lPosicoesTarget.Clear();

			Pair<int, int>	pi = (Pair<int, int>)bem.worldMapPosition.Clone();
			qPassos.Enqueue(new Passo(0, pi, Movement.Idle));

			lPosicoesTarget.Add((Pair<int, int>)bem.target.Peek().Clone());
			ResolveVizinhanca(bem);
		}

		void	ResolveVizinhanca(BoardElementMobile bem)
		{
			if (bem.Map == (int)MapsNome.Room)
			{
				Pair<int, int>	pvain = boardManager.AdjustTargetToNeighbourhood(BoardElementType.Openable);
				// A -1 in either coordinate means no neighbourhood position, so the target remains
				// the only goal.
				if (pvain.X != -1 && pvain.Y != -1)
					AdicionaVizinhanca(bem, pvain);
			}
			else
			{
				Pair<int, int>	pvain = boardManager.AdjustTargetToNeighbourhood(BoardElementType.NPC);
				if (pvain.X != -1 && pvain.Y != -1)
					AdicionaVizinhanca(bem, pvain);
			}
		}

		/// <summary>
		/// Adds the four cells one element size away from p1. For p1 (10,20) and size (2,3) these
		/// are (10,17), (10,23), (8,20) and (12,20).
		/// </summary>
		void	AdicionaVizinhanca(BoardElementMobile bem, Pair<int, int> p1)
		{
			lPosicoesTarget.Add(new Pair<int, int>(p1.X, p1.Y - bem.graphicMetadata.Size.Y));
			lPosicoesTarget.Add(new Pair<int, int>(p1.X, p1.Y + bem.graphicMetadata.Size.Y));
			lPosicoesTarget.Add(new Pair<int, int>(p1.X - bem.graphicMetadata.Size.X, p1.Y));
			lPosicoesTarget.Add(new Pair<int, int>(p1.X + bem.graphicMetadata.Size.X, p1.Y));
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

				// Steps leave the FIFO queue in order of step count, so the first step found on a
				// goal has the fewest steps. A start that is already a goal returns its Idle
				// direction.
				if (Chegou())
					return (passoAtual.direcao);

				Seek(bem);
			}
			return (Movement.Idle);
		}

		/// <summary>
		/// One projection per dequeued position is shared by the four checks. These enqueue in the
		/// order up, right, down, left, and that order breaks ties between equally short routes.
		/// </summary>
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
			Pair<int, int>	pUp = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y - 1);
			// Only neighbours of the start take a fresh direction; deeper steps inherit their
			// parent's. For example, (5,5) to (5,4) stores Up, and every step reached through
			// (5,4) also stores Up.
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Up : passoAtual.direcao);


			// The neighbour must be on the map, not yet expanded or queued, not blocked for the
			// projection, and free of projected Openable collisions.
			if (pUp.Y >= 0 && !visitados.Exists(vis => (vis.X == pUp.X && vis.Y == pUp.Y))
				&& !qPassos.ToList().Exists(q1 => (q1.posicao.X == pUp.X && q1.posicao.Y == pUp.Y)) && !boardManager.map.BlockedUp(bem2) && !CheckProjectedCollisions(bem2, Movement.Up))
				qPassos.Enqueue(new Passo(passoAtual.peso + 1, pUp, m));
		}

		private	void	SeekDown(BoardElementMobile bem2)
		{
			Pair<int, int>	pDown = new Pair<int, int>(passoAtual.posicao.X, passoAtual.posicao.Y + 1);
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Down : passoAtual.direcao);

			if (pDown.Y < boardManager.map.mapHeight && !boardManager.map.BlockedDown(bem2) && !visitados.Exists(vis => (vis.X == pDown.X && vis.Y == pDown.Y))
				&& !qPassos.ToList().Exists(q1 => (q1.posicao.X == pDown.X && q1.posicao.Y == pDown.Y)) && !CheckProjectedCollisions(bem2, Movement.Down))
				qPassos.Enqueue(new Passo(passoAtual.peso + 1, pDown, m));
		}

		private	void	SeekLeft(BoardElementMobile bem2)
		{
			Pair<int, int>	pLeft = new Pair<int, int>(passoAtual.posicao.X - 1, passoAtual.posicao.Y);
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Left : passoAtual.direcao);

			if (pLeft.X >= 0 && !boardManager.map.BlockedLeft(bem2) && !visitados.Exists(vis => (vis.X == pLeft.X && vis.Y == pLeft.Y))
				&& !qPassos.ToList().Exists(q1 => (q1.posicao.X == pLeft.X && q1.posicao.Y == pLeft.Y)) && !CheckProjectedCollisions(bem2, Movement.Left))
				qPassos.Enqueue(new Passo(passoAtual.peso + 1, pLeft, m));
		}

		private	void	SeekRight(BoardElementMobile bem2)
		{
			Pair<int, int>	pRight = new Pair<int, int>(passoAtual.posicao.X + 1, passoAtual.posicao.Y);
			Movement		m = (passoAtual.direcao == Movement.Idle ? Movement.Right : passoAtual.direcao);


			if (pRight.X < boardManager.map.mapWidth && !boardManager.map.BlockedRight(bem2) && !visitados.Exists(vis => (vis.X == pRight.X && vis.Y == pRight.Y))
				&& !qPassos.ToList().Exists(q1 => (q1.posicao.X == pRight.X && q1.posicao.Y == pRight.Y)) && !CheckProjectedCollisions(bem2, Movement.Right))
				qPassos.Enqueue(new Passo(passoAtual.peso + 1, pRight, m));
		}

		/// <summary>
		/// Clones the projection and sets its moveStatus to m. It returns true when its square
		/// intersects the square of any Openable collider in the Room map that is not at the same
		/// position. Outside the Room map it returns false.
		/// </summary>
		private	bool	CheckProjectedCollisions(BoardElementMobile bem, Movement m)
		{
			BoardElementMobile	bem2 = (BoardElementMobile)bem.Clone();

			bem2.moveStatus = m;
			bool	r = false;

			if (bem2.Map == (int)MapsNome.Room)
				foreach (var	b in boardManager.colliders.Where(b => b.Map == bem2.Map && !b.isPlayer && bem2.Map == (int)MapsNome.Room && b.Type == BoardElementType.Openable && b.Type != BoardElementType.Enemy && b.Type != BoardElementType.Boss))
					r |= !bem2.SamePosition(b) && bem2.Square().Intersects(b.Square());

			return (r);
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
			return lPosicoesTarget.Exists(l => (passoAtual.posicao.X == l.X && passoAtual.posicao.Y == l.Y));
		}
	}
}
