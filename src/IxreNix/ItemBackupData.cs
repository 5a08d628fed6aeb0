/*
 * The SQLite backup row for an item lying on a map; BackupManager saves these only when the hero
 * is outside a room or shop, and RestoreItem rebuilds items from them.
 */
using SQLite;

namespace IxreNix
{
    /// <summary>
    /// Backup row of an item lying on the map.
    /// </summary>
    public class ItemBackupData
    {
        /// <summary>
        /// SQLite numbers each row on insert, so items need no key of their own.
        /// </summary>
        [PrimaryKey, AutoIncrement]
        public int ID { get; set; }
        /// <summary>
        /// RestoreItem casts ItemID to eItem and TypeID to eItemType to rebuild the item.
        /// </summary>
        public int ItemID { get; set; }
        public string Uid { get; set; }
        public string Name { get; set; }
        public int Value { get; set; }
        public int TypeID { get; set; }
        public bool TypeIsUsable { get; set; }
        public bool TypeIsEquip { get; set; }
        public string TypeName { get; set; }
        public int Map { get; set; }
        public int PositionX { get; set; }
        public int PositionY { get; set; }
    }
}
