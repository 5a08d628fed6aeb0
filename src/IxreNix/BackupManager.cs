using System.Linq;

namespace IxreNix
{
    /// <summary>
    /// Writes the game under way to the backup tables and brings it back for "continue". A room or
    /// the shop is not kept: a backup taken there puts the hero back at its door, with the map's
    /// enemies and openables as they were on entering.
    /// </summary>
    public class BackupManager
    {
        private readonly GameCore gameCore;

        public BackupManager(GameCore gameCore)
        {
            this.gameCore = gameCore;
        }

        /// <summary>
        /// The old backup is cleared first and the integrity flag is set last, so a backup cut
        /// short is found by CheckBackupIntegrity and thrown away.
        /// </summary>
        public void BackupGame()
        {
            DataBaseEngine db = gameCore.db;
            Player player = gameCore.player;
            bool inRoom = player.board.Map == (int)MapsNome.Room || player.board.Map == (int)MapsNome.Shop;

            db.BeginTransaction();
            db.LimpaBackup();

            PlayerBackupData data = db.PopulaPlayerBackupData(player);
            data.Map = player.board.Map;
            data.PreviousMove = (int)player.board.previousMoveStatus;
            if (inRoom)
            {
                data.Map = player.board.PreviousMap;
                data.PositionX = player.board.backupWorldMapPosition.X;
                data.PositionY = player.board.backupWorldMapPosition.Y;
            }
            db.SalvaPlayerBackup(data, player.inventory.ConvertAll(i => db.PopulaPlayerInventoryBackupData(player, i)));

            db.SalvaEnemyBackup((inRoom ? gameCore.previousRoomEnemies.ToList() : gameCore.enemies).ConvertAll(db.PopulaEnemyData));
            db.SalvaOpenableBackup((inRoom ? gameCore.previousRoomOpenables.ToList() : gameCore.openables).ConvertAll(db.PopulaOpenableData));
            if (!inRoom)
                db.SalvaItemBackup(gameCore.drops.ConvertAll(db.PopulaItemData));

            db.SetBackupIntegrity(data);
            db.CommitTransaction();
        }

        public void ClearBackup()
        {
            gameCore.db.LimpaBackup();
        }

        /// <summary>
        /// Sets the hero up from the backup, loads the hero's map and puts back its enemies,
        /// openables and the items lying on it; NPCs and bosses go where their quests place them.
        /// </summary>
        public void RestoreGame()
        {
            DataBaseEngine db = gameCore.db;
            Player player = gameCore.player;
            BoardMap map = gameCore.boardManager.map;

            PlayerBackupData data = db.CarregaPlayerBackup();
            player.SetupContinueGame(data, db.CarregaPlayerInventoryBackupData());
            data.UpdatePlayer(player);
            player.board.PreviousMap = player.board.Map;

            map.LoadMapFile("MAP" + player.board.Map + ".txt");
            map.SetRoomsInfo();
            gameCore.itemSpot = null;

            gameCore.enemies = db.CarregaEnemyBackup().ConvertAll(e => RestoreEnemy(e, map.CurrentMap));
            gameCore.openables = db.CarregaOpenableBackup().ConvertAll(RestoreOpenable);
            gameCore.drops = db.CarregaItemBackup().ConvertAll(RestoreItem);
            gameCore.ResetNPCsPositions();
            gameCore.ResetBossesPositions();
        }

        private static Enemy RestoreEnemy(EnemyBackupData e, int currentMap)
        {
            Enemy enemy = GameContent.dEnemiesMetadata[e.EnemyTypeID].Factory();
            enemy.Name = e.Name;
            enemy.Level = e.Level;
            enemy.MaxHP = e.MaxHP;
            enemy.HP = e.HP;
            enemy.Attack = e.Attack;
            enemy.Defense = e.Defense;
            enemy.Damage = e.Damage;
            enemy.ClassID = e.ClassID;
            enemy.Move = (Inteligence)e.Move;
            enemy.board.Map = currentMap;
            enemy.board.SetWorldAndMapPosition(new Pair<int, int>(e.PositionX, e.PositionY));
            return enemy;
        }

        /// <summary>
        /// Doors, walls and chests take openables metadata 0, 1 and 2, as when they were made;
        /// locks take the metadata of their LockID.
        /// </summary>
        private static Openable RestoreOpenable(OpenableBackupData o)
        {
            Openable openable = new Openable((OpenableType)o.TypeID) { hits = o.Hits, LockID = o.LockID };
            openable.board.graphicMetadata = openable.type == OpenableType.KeyLock
                ? GameContent.openablesMetadata.Find(l => l.LockID == o.LockID).boardMetadata
                : GameContent.openablesMetadata[o.TypeID].boardMetadata;
            openable.board.Type = BoardElementType.Openable;
            openable.board.Map = o.Map;
            openable.board.SetWorldAndMapPosition(new Pair<int, int>(o.PositionX, o.PositionY));
            return openable;
        }

        private static Item RestoreItem(ItemBackupData i)
        {
            Item item = ItemFactory.GenerateItemFromBackup(new Pair<int, int>(i.PositionX, i.PositionY), (eItem)i.ItemID, (eItemType)i.TypeID);
            item.Name = i.Name;
            item.Value = i.Value;
            item.board.Map = i.Map;
            return item;
        }
    }
}
