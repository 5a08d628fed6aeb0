/*
 * Holds a boss's stored stats as dice text and turns them into a live Boss. Factory rolls each
 * stat once, fills HP and MP to their rolled maximums, and places the boss, unmoving, at world
 * position (0, 0) on the boss map.
 */
using System;
using SQLite;

namespace IxreNix
{
	public class BossMetadata
	{
		[PrimaryKey, AutoIncrement]
		public int BossMetadataID { get; set; }
		public string Name { get; set; }
		public int Level { get; set; }    
		public string MaxHP { get; set; }
		public string MaxMP { get; set; }
		public string Attack { get; set; }
		public string Defense { get; set; }
		public string Damage { get; set; }
		public BoardElementMetadata boardMetadata = new BoardElementMetadata();

		public override string ToString()
		{
			return this.BossMetadataID.ToString();
		}
		/// <summary>
		/// Each call rolls fresh values, so two bosses built from the same row can differ. HP and
		/// MP are set after the initializer because they copy the maxima just rolled.
		/// </summary>
		public Boss Factory(GameCore gameCore)
		{
			Boss boss = new Boss(gameCore)
			{
				ID = BossMetadataID,
				Name = Name,
				board = { graphicMetadata = boardMetadata },
				Level = Level,
				MaxHP = Dice.ResolveDice(MaxHP)
			};
			boss.HP = boss.MaxHP;
			boss.MaxMP = Dice.ResolveDice(MaxMP);
			boss.MP = boss.MaxMP;
			boss.Attack = Dice.ResolveDice(Attack);
			boss.Defense = Dice.ResolveDice(Defense);
			boss.Damage = Damage;
			boss.Move = Inteligence.stopped;
			boss.board.Type = BoardElementType.Boss;
			boss.board.Map = (int)MapsNome.MapBoss;
			boss.board.worldMapPosition = new Pair<int, int>(0, 0);
			return boss;
		}
	}
}
