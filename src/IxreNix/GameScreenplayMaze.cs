/*
 * A shorter state machine: Start, StartMenu and ClassMenu lead through Class to InitGame and
 * MapAction, one step per call, reading only the menu choice from the parameters. Entering Class
 * starts the game with the chosen class; other states take no entry action.
 */
namespace IxreNix
{
	public class GameScreenplayMaze : GameScreenplay
	{
		public GameScreenplayMaze(GameCore gameCore) : base(gameCore)
		{        
		}

		/// <summary>
		/// Only parameters[0] is read, and it must be a boxed int. ClassMenu waits while the choice
		/// is Cancel; ContinueGame, SetName, SetColor and MapAction, like any unlisted state, stay
		/// where they are.
		/// </summary>
		public override void FSMTransitions(params object[] parameters)
		{
			menuStatus = (int)parameters[0];
			GameScreenplayStatus status = gameStatus;
			switch (gameStatus)
			{
				case GameScreenplayStatus.Start:
					gameStatus = GameScreenplayStatus.StartMenu;
					break;
				case GameScreenplayStatus.StartMenu:
					gameStatus = GameScreenplayStatus.ClassMenu;
					break;
				case GameScreenplayStatus.ClassMenu:
					if (menuStatus != (int)GameMenuStatus.Cancel)
					{
						gameStatus = GameScreenplayStatus.Class;
					}
					break;
				case GameScreenplayStatus.Class:
					gameStatus = GameScreenplayStatus.InitGame;
					break;
				case GameScreenplayStatus.InitGame:
					gameStatus = GameScreenplayStatus.MapAction;
					break;
				case GameScreenplayStatus.ContinueGame:
					break;
				case GameScreenplayStatus.SetName:
					break;
				case GameScreenplayStatus.SetColor:
					break;
				case GameScreenplayStatus.MapAction:
					break;
			}

			if (gameStatus != status)
			{
				StatusChange = true;
				FSMStateActions();
			}
		}

		private void FSMStateActions()
		{
			switch (gameStatus)
			{
				case GameScreenplayStatus.Class:
					gameCore.StartGame(menuStatus);
					break;
			}

		}
	}
}
