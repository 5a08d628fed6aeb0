/*
 * SalvaPlayer matches these rows to a player's inventory by Uid, deleting unmatched rows and
 * inserting missing ones.
 */
using SQLite;

namespace IxreNix
{
    public class PlayerInventoryData
    {
        [PrimaryKey, AutoIncrement] 
        public int ID { get; set; }
        public int PlayerDataID { get; set; }
        public int ItemID { get; set; }
        public string Uid { get; set; }
    }
}
