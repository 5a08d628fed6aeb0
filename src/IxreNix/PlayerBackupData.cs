/*
 * Holds one saved snapshot of a player as a row in the backup table: stats plus board position,
 * backup position and map. PopulaPlayerBackupData fills it, and UpdatePlayer copies it back onto a
 * live Player.
 */
namespace IxreNix
{
    public class PlayerBackupData : ElementBackupData
    {
        public string Name { get; set; }
        public int MaxHP { get; set; }
        public int HP { get; set; }
        public int ClassID { get; set; }
        public int Level { get; set; }
        public int XP { get; set; }
        public int Gold { get; set; }
        public int Color { get; set; }
        public bool DungeonMaster { get; set; }
        public int BackupPositionX { get; set; }
        public int BackupPositionY { get; set; }
        public int PreviousMove { get; set; }
        /// <summary>
        /// SetBackupIntegrity sets this to true once a backup is finished. CheckBackupIntegrity
        /// reports an incomplete backup only when a row exists and this is still false.
        /// </summary>
        public bool Integrity { get; set; }

        public void UpdatePlayer(Player p)
        {
            p.ID = this.ID;
            p.HP = this.HP;
            p.MaxHP = this.MaxHP;
            p.ClassID = this.ClassID;
            p.DungeonMaster = this.DungeonMaster;
            p.Gold = this.Gold;
            p.Level = this.Level;
            p.Name = this.Name;
            p.XP = this.XP;
            p.board.worldMapPosition = new Pair<int, int>(this.PositionX, this.PositionY);
            p.board.backupWorldMapPosition = new Pair<int, int>(this.BackupPositionX, this.BackupPositionY);
            p.board.Map = this.Map;
            // The move status always restarts as Idle, while the stored PreviousMove integer is
            // cast back to Movement.
            p.board.moveStatus = Movement.Idle;
            p.board.previousMoveStatus = (Movement)this.PreviousMove;
        }
    }
}
