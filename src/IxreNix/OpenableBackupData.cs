using SQLite;

namespace IxreNix
{
    /// <summary>
    /// Backup row of a door, wall, chest or lock still standing.
    /// </summary>
    public class OpenableBackupData
    {
        [PrimaryKey, AutoIncrement]
        public int ID { get; set; }
        public int TypeID { get; set; }
        public int Hits { get; set; }
        public int LockID { get; set; }
        public int Map { get; set; }
        public int PositionX { get; set; }
        public int PositionY { get; set; }
    }
}
