/*
 * Links one inventory item, by ItemID and Uid, to a backed-up player through PlayerDataID.
 */
using SQLite;

namespace IxreNix
{
    public class PlayerInventoryBackupData
    {
        [PrimaryKey, AutoIncrement]
        public int ID { get; set; }
        public int PlayerDataID { get; set; }
        public int ItemID { get; set; }
        public string Uid { get; set; }
    }
}
