using SQLite;

namespace IxreNix
{
    /// <summary>
    /// Backup row of an element with an id of its own (the hero's ID), which is kept as the key.
    /// </summary>
    public class ElementBackupData
    {
        [PrimaryKey]
        public int ID { get; set; }
        public int PositionX { get; set; }
        public int PositionY { get; set; }
        public int Map { get; set; }
    }
}
