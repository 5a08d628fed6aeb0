/*
 * Stored NPC row with a Factory that builds an NPC carrying this row's ID, name and graphic, typed
 * as an NPC on the board.
 */
using System;
using SQLite;

namespace IxreNix
{
	public class NPCMetadata
	{
		[PrimaryKey, AutoIncrement]
		public int NPCMetadataID { get; set; }
		public string Name {get; set;}

		public BoardElementMetadata boardMetadata = new BoardElementMetadata();

		public override string ToString()
		{
			return this.NPCMetadataID.ToString();
		}

		public NPC Factory()
		{
			return new NPC()
			{
				ID = NPCMetadataID,
				Name = Name,
				board = { graphicMetadata = boardMetadata, Type = BoardElementType.NPC }
			};
		}
	}
}
