/*
 * Stored row for an item type: its name, type ID, whether it can be used or equipped, a list of
 * attribute strings and its board graphic.
 */
using System.Collections.Generic;
using SQLite;

namespace IxreNix
{
	public class ItemMetadata
	{        
		[PrimaryKey, AutoIncrement]
		public int ItemMetadataID { get; set; }
		public string Name { get; set; }
		public int ItemTypeID { get; set; }
		public bool IsUsable { get; set; }
		public bool IsEquip { get; set; }

		public List<string> Attributes = new List<string>();
		public BoardElementMetadata boardMetadata = new BoardElementMetadata();

		public override string ToString()
		{
			return this.ItemMetadataID.ToString();
		}
	}
}
