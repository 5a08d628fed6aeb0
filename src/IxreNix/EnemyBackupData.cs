using SQLite;

namespace IxreNix
{
    /// <summary>
    /// Backup row of an enemy on the hero's map; EnemyTypeID holds the enemy's metadata id, as
    /// Enemy does.
    /// </summary>
    public class EnemyBackupData
    {
        [PrimaryKey, AutoIncrement]
        public int ID { get; set; }
        public int Level { get; set; }
        public int MaxHP { get; set; }
        public int HP { get; set; }
        public int Attack { get; set; }
        public int ClassID { get; set; }
        public string Damage { get; set; }
        public int Defense { get; set; }
        public int EnemyTypeID { get; set; }
        public int Move { get; set; }
        public string Name { get; set; }
        public int PositionX { get; set; }
        public int PositionY { get; set; }
    }
}
