/*
 * Row type for the saved player table, filled by PopulaPlayerData and read back through
 * CarregaPlayer. Salva and Atualiza find its ID key by reflection.
 */
using System;
using SQLite;

namespace IxreNix
{
    public class PlayerData
    {
        [PrimaryKey, AutoIncrement] 
        public int ID { get; set; }
        public string Name { get; set; }
        public int MaxHP { get; set; }
        public int HP { get; set; }
        public int ClassID { get; set; }
        public int Level { get; set; }
        public int XP { get; set; }
        public int Gold { get; set; }
        public Guid Uid { get; set; }
        public int Color { get; set; }
        public bool DungeonMaster { get; set; }
    }
}
