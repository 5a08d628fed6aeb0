/*
 * Stored row for an openable board element: name, lock ID and graphic; its ID is both
 * auto-incremented and unique.
 */
using SQLite;

namespace IxreNix
{
	public class OpenableMetadata
	{
		[PrimaryKey, AutoIncrement]
		[Unique]
		public int OpenableMetadataID { get; set; }
		public string Name { get; set; }
		public int LockID { get; set; }

		public BoardElementMetadata boardMetadata = new BoardElementMetadata();

		public override string ToString()
		{
			return this.OpenableMetadataID.ToString();
		}
	}
}
