/*
 * Base for the game's state machines: each subclass advances gameStatus in FSMTransitions,
 * starting from Init, and shares the GameCore and the current lore.
 */
namespace IxreNix
{
	public abstract class GameScreenplay
	{
		public GameScreenplayStatus gameStatus;
		public int menuStatus;
		public bool StatusChange { set; get; }

		public LoreContent currentLore = new LoreContent();
		public GameCore gameCore;

		public GameScreenplay(GameCore gameCore)
		{
			this.gameCore = gameCore;
			gameStatus = GameScreenplayStatus.Init;	
		}

		public abstract void FSMTransitions(params object[] parameters);
	}
}
