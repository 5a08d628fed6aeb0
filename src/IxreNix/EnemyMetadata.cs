/*
 * Turns a stored enemy row into a live Enemy. Attack, defense and movement are copied, hit points
 * are rolled by level, and damage dice come from a fixed level table. MP is set equal to the
 * rolled HP rather than rolled on its own.
 */
using System;
using SQLite;

namespace IxreNix
{
	public class EnemyMetadata
	{
		[PrimaryKey, AutoIncrement]
		public int EnemyMetadataID { get; set; }
		public string Name { get; set; }
		public int EnemyTypeID { get; set; }
		public int Level { get; set; }    
		public int Defense { get; set; }
		public int Attack { get; set; }
		public int Move { get; set; } //pode se movimentar, stopped pra no-movement

		public BoardElementMetadata boardMetadata = new BoardElementMetadata();

		public override string ToString()
		{
			return this.EnemyMetadataID.ToString();
		}
		/// <summary>
		/// The IDs cross over: the Enemy's EnemyTypeID gets this row's ID and its ClassID gets this
		/// row's EnemyTypeID. Move is cast straight to Inteligence.
		/// </summary>
		public Enemy Factory() {
			Enemy enemy = new Enemy()
			{
				Name = Name,
				board = { graphicMetadata = boardMetadata, Type = BoardElementType.Enemy },
				EnemyTypeID = EnemyMetadataID,
				ClassID = EnemyTypeID,
				Level = Level,
				Defense = Defense,
				Attack = Attack,
				Move = (Inteligence)Move,
				MaxHP = ResolveMaxHP(Level)
			};
			enemy.HP = enemy.MaxHP;
			enemy.MaxMP = enemy.MaxHP;
			enemy.MP = enemy.MaxMP;
			enemy.Damage = ResolveDamage(Level);
			return enemy;
		}
		/// <summary>
		/// Damage grows by level; levels outside 0 to 10 fall back to 1d2.
		/// </summary>
		private string ResolveDamage(int level)
		{
			switch (level)
			{
				case 0:
					return "1d2";
				case 1:
					return "1d2+1";
				case 2:
					return "1d4";
				case 3:
					return "1d4+1";
				case 4:
					return "1d6";
				case 5:
					return "1d6+1";
				case 6:
					return "1d8";
				case 7:
					return "1d8+1";
				case 8:
					return "1d10";
				case 9:
					return "1d10+1";
				case 10:
					return "1d20";
				default:
					return "1d2";
			}
		}
		/// <summary>
		/// Rolls d6 + 1 once per level plus one. If d6 returns 1 to 6, level 0 gives 2 to 7 and
		/// level 2 gives 6 to 21; a negative level gives 0.
		/// </summary>
		private int ResolveMaxHP(int level)
		{
			int maxHP = 0;
			for (int i = 0; i < level + 1; i++)
			{
				maxHP += Dice.d6() + 1;
			}
			return maxHP;
		}
	}
}
