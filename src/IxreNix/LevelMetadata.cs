/*
 * Stored row for one level of a class: HP and MP as text, the XP needed for the next level, and a
 * name.
 */
using SQLite;

namespace IxreNix
{
	public class LevelMetadata
	{
		[PrimaryKey, AutoIncrement]
		public int LevelMetadataID { get; set; }
		public int ClassID { get; set; }
		public string MaxHP { get; set; }
		public string MaxMP { get; set; }
		public int NextLevelXP { get; set; }
		public string Name { get; set; }

		public override string ToString()
		{
			return this.LevelMetadataID.ToString();
		}
	}
}
