/*
 * Declares Boss as an Enemy with a settable integer ID.
 */
namespace IxreNix
{
	public class Boss: Enemy
	{
		public	int ID { get; set; }
		public Boss(GameCore gameCore){}
	}
}
