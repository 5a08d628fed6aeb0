/*
 * Stored row for a spell: the class and level that hold it, its target and effect, a value kept as
 * text, and its cost.
 */
using SQLite;

namespace IxreNix
{
	public class MagicMetadata
	{
		[PrimaryKey, AutoIncrement]
		public int MagicMetadataID { get; set; }
		public string Name { get; set; }
		public int ClassID { get; set; }
		public int LevelID { get; set; }
		public Target Target { get; set; }
		public Effect Effect { get; set; }
		public string Value { get; set; }
		public int Cost { get; set; }

		public override string ToString()
		{
			return this.MagicMetadataID.ToString();
		}
	}
}
