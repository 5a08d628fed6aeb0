/*
 * Chooses a pursuit move from the element's previous heading and the player's position. If the
 * player shares the element's row while it heads up or down, or its column while it heads left or
 * right, a turn toward the player is tried first. After that, the heading itself is tried, then
 * the other directions clockwise from it. A candidate is accepted when its CanMove check passes
 * and its SurroundingTransition check is false. Each candidate is written to bem.moveStatus before
 * testing, so the element keeps the last candidate tried even when an Idle heading is returned.
 */
namespace IxreNix
{
	public class BoardPathFinderPersecute
	{
		/*
		 * PURSUIT implements strategies to
		 * determine the pawn's next move on Board
		 */
		private	BoardManager	boardManager;

		public	BoardPathFinderPersecute(BoardManager boardManager)
		{
			this.boardManager = boardManager;
		}

		public	Movement	DoIt(BoardElementMobile bem)
		{
			// The first collider flagged isPlayer supplies the position being chased.
			Pair<int, int>	pp = boardManager.colliders.Find(l => l.isPlayer).worldMapPosition;

			switch(bem.previousMoveStatus)
			{
				case Movement.Up:
					// The turn needs an exact row match. A player X equal to the element's counts
					// as left.
					if (pp.Y == bem.worldMapPosition.Y)
					{
						if (pp.X > bem.worldMapPosition.X)
						{
							bem.moveStatus = Movement.Right;
							if (boardManager.CanMoveRight(bem) && !boardManager.SurroundingTransitionRight(bem))
								return (Movement.Right);
						}
						else
						{
							bem.moveStatus = Movement.Left;
							if (boardManager.CanMoveLeft(bem) && !boardManager.SurroundingTransitionLeft(bem))
								return ( Movement.Left);
						}
					}

					bem.moveStatus = Movement.Up;
					if (boardManager.CanMoveUp(bem) && !boardManager.SurroundingTransitionUp(bem))
						return ( Movement.Up);

					// For an Up heading, the fallback order is Up, Right, Down, Left; every other
					// heading rotates clockwise from itself in the same way.
					bem.moveStatus = Movement.Right;
					if (boardManager.CanMoveRight(bem) && !boardManager.SurroundingTransitionRight(bem))
						return ( Movement.Right);

					bem.moveStatus = Movement.Down;
					if (boardManager.CanMoveDown(bem) && !boardManager.SurroundingTransitionDown(bem))
						return ( Movement.Down);

					bem.moveStatus = Movement.Left;
					if (boardManager.CanMoveLeft(bem) && !boardManager.SurroundingTransitionLeft(bem))
						return ( Movement.Left);

					// When all four directions fail, the Idle variant matching the previous
					// heading is returned.
					return (Movement.IdleUp);

				case Movement.Down:
					if (pp.Y == bem.worldMapPosition.Y)
					{
						if (pp.X > bem.worldMapPosition.X)
					{
							bem.moveStatus = Movement.Right;
							if (boardManager.CanMoveRight(bem) && !boardManager.SurroundingTransitionRight(bem))
								return ( Movement.Right);
						}
						else
						{
							bem.moveStatus = Movement.Left;
							if (boardManager.CanMoveLeft(bem) && !boardManager.SurroundingTransitionLeft(bem))
								return ( Movement.Left);
						}
					}

					bem.moveStatus = Movement.Down;
					if (boardManager.CanMoveDown(bem) && !boardManager.SurroundingTransitionDown(bem))
						return ( Movement.Down);

					bem.moveStatus = Movement.Left;
					if (boardManager.CanMoveLeft(bem) && !boardManager.SurroundingTransitionLeft(bem))
						return ( Movement.Left);

					bem.moveStatus = Movement.Up;
					if (boardManager.CanMoveUp(bem) && !boardManager.SurroundingTransitionUp(bem))
						return ( Movement.Up);

					bem.moveStatus = Movement.Right;
					if (boardManager.CanMoveRight(bem) && !boardManager.SurroundingTransitionRight(bem))
						return ( Movement.Right);

					return (Movement.IdleDown);

				case Movement.Left:
					if (pp.X == bem.worldMapPosition.X)
					{
						// For horizontal headings, a player with larger Y draws a Down turn; a
						// smaller or equal Y draws an Up turn.
						if (pp.Y > bem.worldMapPosition.Y)
						{
							bem.moveStatus = Movement.Down;
							if (boardManager.CanMoveDown(bem) && !boardManager.SurroundingTransitionDown(bem))
								return ( Movement.Down);
						}
						else
						{
							bem.moveStatus = Movement.Up;
							if (boardManager.CanMoveUp(bem) && !boardManager.SurroundingTransitionUp(bem))
								return ( Movement.Up);
						}
					}

					bem.moveStatus = Movement.Left;
					if (boardManager.CanMoveLeft(bem) && !boardManager.SurroundingTransitionLeft(bem))
						return ( Movement.Left);

					bem.moveStatus = Movement.Up;
					if (boardManager.CanMoveUp(bem) && !boardManager.SurroundingTransitionUp(bem))
						return ( Movement.Up);

					bem.moveStatus = Movement.Right;
					if (boardManager.CanMoveRight(bem) && !boardManager.SurroundingTransitionRight(bem))
						return ( Movement.Right);

					bem.moveStatus = Movement.Down;
					if (boardManager.CanMoveDown(bem) && !boardManager.SurroundingTransitionDown(bem))
						return ( Movement.Down);

					return (Movement.IdleLeft);

				case Movement.Right:
					if (pp.X == bem.worldMapPosition.X)
					{
						if (pp.Y > bem.worldMapPosition.Y)
						{
							bem.moveStatus = Movement.Down;
							if (boardManager.CanMoveDown(bem) && !boardManager.SurroundingTransitionDown(bem))
								return ( Movement.Down);
						}
						else
						{
							bem.moveStatus = Movement.Up;
							if (boardManager.CanMoveUp(bem) && !boardManager.SurroundingTransitionUp(bem))
								return ( Movement.Up);
						}
					}

					bem.moveStatus = Movement.Right;
					if (boardManager.CanMoveRight(bem) && !boardManager.SurroundingTransitionRight(bem))
						return ( Movement.Right);

					bem.moveStatus = Movement.Down;
					if (boardManager.CanMoveDown(bem) && !boardManager.SurroundingTransitionDown(bem))
						return ( Movement.Down);

					bem.moveStatus = Movement.Left;
					if (boardManager.CanMoveLeft(bem) && !boardManager.SurroundingTransitionLeft(bem))
						return ( Movement.Left);

					bem.moveStatus = Movement.Up;
					if (boardManager.CanMoveUp(bem) && !boardManager.SurroundingTransitionUp(bem))
						return ( Movement.Up);

					return (Movement.IdleRight);

				// Any other previous status, such as Idle, gets the movement cast from Dice.d4's
				// result.
				default:
					return ((Movement)Dice.d4());
			}
		}
	}
}
