/*
 * Stored row for a player class: base attack and defense, gold as text, a board graphic and its
 * per-level table; ToString gives only the ID.
 */
using System.Collections.Generic;
using SQLite;

namespace IxreNix
{
	public class ClassMetadata
	{
		[PrimaryKey, AutoIncrement]
		public int ClassMetadataID { get; set; }
		public string Name { get; set; }
		public int BaseDefense { get; set; }
		public int BaseAttack { get; set; }
		public string Gold { get; set; }
		public BoardElementMetadata boardMetadata = new BoardElementMetadata();
		public List<LevelMetadata> levels = new List<LevelMetadata>();

		public override string ToString()
		{
			return this.ClassMetadataID.ToString();
		}
	}
}
