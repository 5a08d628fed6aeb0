namespace IxreNix
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using System.Text;
    using Android.Util;
    using SQLite;

    /// <summary>
    /// Static state means every DataBaseEngine instance shares one connection and one pending
    /// transaction marker.
    /// </summary>
    public class DataBaseEngine
    {
        protected static string pasta = System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile);

        //Propriedades de configuração da conexão
        protected static int conexaoID = 0;
        /// <summary>
        /// Created lazily by GetConexao and never closed here, so it lives for the whole process.
        /// </summary>
        protected static SQLiteConnection conexao;
        private static int transactionID = 0;

        //Metodos e funções internas do acesso ao blanco de dados
        protected static SQLiteConnection GetConexao()
        {
            // Only the first call opens the file; later calls reuse the same connection, so
            // conexaoID stays the same while the process runs.
            if (conexao == null)
                conexao = new SQLiteConnection(Path.Combine(pasta, "Dungeons.db"), true);

            //identificação única da conexão
            DataBaseEngine.conexaoID = conexao.GetHashCode();
            return conexao;
        }

        /// <summary>
        /// Inicia a criação do banco de dados e cria as respectivas tabelas, retorna false se alguma exceção
        /// acontecer.
        /// </summary>
        /// <see cref="https://github.com/praeclarum/sqlite-net"/>
        public bool CriarBancoDeDados()
        {
            // Only SQLiteException is caught; any other exception thrown by a CreateTable call
            // reaches the caller.
            try
            {
                // CreateTable on a table that already exists leaves it in place, so running this
                // at every start is expected.
                SQLiteConnection con = DataBaseEngine.GetConexao();
                con.CreateTable<PlayerData>();
                con.CreateTable<PlayerInventoryData>();
                con.CreateTable<LocationBackup>();
                con.CreateTable<PlayerBackupData>();
                con.CreateTable<PlayerInventoryBackupData>();
                con.CreateTable<EnemyBackupData>();
                con.CreateTable<OpenableBackupData>();
                con.CreateTable<ItemBackupData>();
                return true;
            }
            catch (SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
                return false;
            }
        }

        /// <summary>
        /// Carrega o player juntamente com os items que o player possui no inventário.
        /// </summary>
        public Tuple<PlayerData, List<PlayerInventoryData>> CarregaPlayer(int id)
        {
            PlayerData data = this.Carrega<PlayerData>(id);
            // Inventory rows are matched by the PlayerDataID column, not by their own ID.
            List<PlayerInventoryData> pid = this.CarregaListaKey<PlayerInventoryData>(id, "PlayerDataID");
            return new Tuple<PlayerData, List<PlayerInventoryData>>(data, pid);
        }

        /// <summary>
        /// Salva o player e seus respectivos itens do inventário.
        /// </summary>
        public void SalvaPlayer(Player player)
        {
            //inicia uma transação
            this.BeginTransaction();

            // Valora os dados sobre o player.
            PlayerData data = this.PopulaPlayerData(player);
            // Salva checks ID through Existe, so an ID that is not yet stored is inserted; with
            // AutoIncrement the stored ID may differ from player.ID.
            this.Salva<PlayerData>(data);

            //valora inventário.
            List<PlayerInventoryData> pid = this.CarregaListaKey<PlayerInventoryData>(player.ID, "PlayerDataID");

            // Remove itens antigos, isso economiza size de banco de dados.
            pid.FindAll(l => !player.inventory.Exists(ll => ll.Uid == l.Uid)).ForEach(l => this.Deleta(l));
            // The matching rows were just deleted above; dropping them from pid means only rows
            // still stored count when new items are chosen below.
            pid.RemoveAll(l => !player.inventory.Exists(ll => ll.Uid == l.Uid));


            // Adiciona novos items.
            foreach (Item item in player.inventory.FindAll(l => !pid.Exists(ll => ll.Uid == l.Uid)))
                this.Salva<PlayerInventoryData>(this.PopulaPlayerInventoryData(player, item));

            // Reached only if nothing above throws; an exception leaves the transaction open on
            // the shared connection.
            this.CommitTransaction();
            
        }

        /// <summary>
        /// Deleta o player e seus respectivos itens do inventário.
        /// </summary>
        /// <param name="id"></param>
        public void DeletaPlayer(int id)
        {
            // Loading, item deletes and player delete run in one transaction, so inventory is
            // removed before its owning row.
            this.BeginTransaction();
            Tuple<PlayerData, List<PlayerInventoryData>> t = this.CarregaPlayer(id);

            foreach (PlayerInventoryData l in t.Item2)
                this.Deleta<PlayerInventoryData>(l);
            // If no player has this id, Item1 is null and is passed to Deleta as it is.
            this.Deleta<PlayerData>(t.Item1);
            this.CommitTransaction();
        }

        /// <summary>
        /// Popula os dados de limpo mas precisa da classe e inventário.
        /// </summary>
        private PlayerData PopulaPlayerData(Player player)
        {
            // Uid on PlayerData is not filled here and keeps its default value.
            PlayerData data = new PlayerData
            {
                ID = player.ID,
                Name = player.Name,
                HP = player.HP,
                MaxHP = player.MaxHP,
                ClassID = player.ClassID,
                Level = player.Level,
                XP = player.XP,
                Gold = player.Gold,
                Color = player.board.graphicMetadata.Color,
                DungeonMaster = player.DungeonMaster,
            };
            return data;
        }

        /// <summary>
        /// Retorna o último id colocado em player ou 0 para o player Dungeon master caso não tenha.
        /// </summary>
        public int LastID()
        {
            List<PlayerData> data = this.CarregaListaPlayers();
            // Returns 0 for an empty table; with IDs 1, 4 and 7 stored it returns 7.
            return data.Count == 0 ? 0 : data.Max(l => l.ID);
        }

        /// <summary>
        /// Popula os dados sobre o inventário.
        /// </summary>
        private PlayerInventoryData PopulaPlayerInventoryData(Player player, Item item)
        {
            PlayerInventoryData data = new PlayerInventoryData
            {
                PlayerDataID = player.ID,
                ItemID = item.ID,
                Uid = item.Uid,
            };
            return data;
        }

        /// <summary>
        /// Carrega a lista de todos os players presentes na lista.
        /// </summary>
        public List<PlayerData> CarregaListaPlayers()
        {
            return this.CarregaLista<PlayerData>();
        }

        /// <summary>
        /// Popula os dados para o backup do player e inventório.
        /// </summary>
        /// <param name="player"></param>
        /// <returns></returns>
        public PlayerBackupData PopulaPlayerBackupData(Player player)
        {
            // Map and PreviousMove are not filled here; UpdatePlayer later reads both from the
            // stored row.
            PlayerBackupData data = new PlayerBackupData()
            {
                ID = player.ID,
                PositionX = player.board.worldMapPosition.X,
                PositionY = player.board.worldMapPosition.Y,
                BackupPositionX = player.board.backupWorldMapPosition.X,
                BackupPositionY = player.board.backupWorldMapPosition.Y,
                Name = player.Name,
                HP = player.HP,
                MaxHP = player.MaxHP,
                ClassID = player.ClassID,
                Level = player.Level,
                XP = player.XP,
                Gold = player.Gold,
                Color = player.board.graphicMetadata.Color,
                DungeonMaster = player.DungeonMaster,   
            };
            return data;
        }

        /// <summary>
        /// Popula os dados sobre o inventário do Backup.
        /// </summary>
        public PlayerInventoryBackupData PopulaPlayerInventoryBackupData(Player player, Item item)
        {
            PlayerInventoryBackupData data = new PlayerInventoryBackupData
            {
                PlayerDataID = player.ID,
                ItemID = item.ID,
                Uid = item.Uid,
            };
            return data;
        }

        /// <summary>
        /// Com base no Enemy passado por lista, popula os dados para o Backup.
        /// </summary>
        /// <param name="enemy"></param>
        /// <returns></returns>
        public EnemyBackupData PopulaEnemyData(Enemy enemy)
        {
            // Move is stored as its integer value so the enum can be rebuilt on load.
            EnemyBackupData data = new EnemyBackupData()
            {
                Level = enemy.Level,
                MaxHP = enemy.MaxHP,
                HP = enemy.HP,
                Attack = enemy.Attack,
                ClassID = enemy.ClassID,
                Damage = enemy.Damage,
                Defense = enemy.Defense,
                EnemyTypeID = enemy.EnemyTypeID,
                Move = (int)enemy.Move,
                Name = enemy.Name,
                PositionX = enemy.board.worldMapPosition.X,
                PositionY = enemy.board.worldMapPosition.Y,
            };
            return data;
        }

        /// <summary>
        /// Com base no Backup passado, popula os dados necessários.
        /// </summary>
        /// <param name="openable"></param>
        /// <returns></returns>
        public OpenableBackupData PopulaOpenableData(Openable openable)
        {
            // The openable type enum is stored as an int.
            OpenableBackupData data = new OpenableBackupData()
            {
                TypeID = (int)openable.type,
                Hits = openable.hits,
                LockID = openable.LockID,
                Map = openable.board.Map,
                PositionX = openable.board.worldMapPosition.X,
                PositionY = openable.board.worldMapPosition.Y,
            };
            return data;
        }

        /// <summary>
        /// Com base no item passado por lista, popula os dados necessários para o backup.
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public ItemBackupData PopulaItemData(Item item)
        {
            ItemBackupData data = new ItemBackupData();
            data.ItemID = item.ID;
            data.Uid = item.Uid;
            data.Name = item.Name;
            data.Value = item.Value;
            data.TypeID = item.itemType.ItemTypeID;
            data.TypeIsUsable = item.itemType.IsUsable;
            data.TypeIsEquip = item.itemType.IsEquip;
            data.TypeName = item.itemType.Name;
            data.Map = item.board.Map;
            data.PositionX = item.board.worldMapPosition.X;
            data.PositionY = item.board.worldMapPosition.Y;
            return data;
        }

        /// <summary>
        /// Salva o player e o respectivo inventário no banco de dados Backup
        /// </summary>
        /// <param name="data"></param>
        /// <param name="pid"></param>
        public void SalvaPlayerBackup(PlayerBackupData data, List<PlayerInventoryBackupData> pid)
        {
            // Every row goes through Salva, which inserts or updates by ID; no transaction is
            // opened here.
            this.Salva<PlayerBackupData>(data);
            
            foreach(PlayerInventoryBackupData l in pid)
                this.Salva<PlayerInventoryBackupData>(l);
        }

        /// <summary>
        /// Salva os dados do teleporte.
        /// </summary>
        /// <param name="bd"></param>
        public void SalvaLocationBackup(LocationBackup bd)
        {
            this.Salva<LocationBackup>(bd);
        }

        /// <summary>
        /// Salva o Enemy ou Enemys.
        /// </summary>
        public void SalvaEnemyBackup(List<EnemyBackupData> enemies)
        {   
            foreach (EnemyBackupData l in enemies)
                this.Salva<EnemyBackupData>(l);
        }

        /// <summary>
        /// Salva o Openable que pode estar destruído ou aberto.
        /// </summary>
        /// <param name="openables"></param>
        public void SalvaOpenableBackup(List<OpenableBackupData> openables)
        {
            foreach (OpenableBackupData l in openables)
                this.Salva<OpenableBackupData>(l);
        }

        /// <summary>
        /// Salva os dados sobre o item.
        /// </summary>
        /// <param name="items"></param>
        public void SalvaItemBackup(List<ItemBackupData> items)
        {
            foreach (ItemBackupData l in items)
                this.Salva<ItemBackupData>(l);
        }

        /// <summary>
        /// Define que o BackupLocation não foi apenas criado mas que deu a integridade para o seu próprio Backup.
        /// </summary>
        /// <param name="data"></param>
        public void SetBackupIntegrity(PlayerBackupData data)
        {
            // The backup counts as finished only after this flag is written, so call it last,
            // after every other table of the backup is saved.
            data.Integrity = true;
            this.Salva<PlayerBackupData>(data);
        }

        /// <summary>
        /// Verifica se existem dados salvos e se eles não foram concluídos.
        /// </summary>
        /// <returns></returns>
        public bool CheckBackupIntegrity()
        {
            PlayerBackupData data = this.CarregaPlayerBackup();
            // True when there is no backup at all or the last one finished; false means a backup
            // started but never reached SetBackupIntegrity.
            return data == null || data.Integrity;
        }

        /// <summary>
        /// Apaga todo conteúdo presente nas tabelas de backup.
        /// </summary>
        public void LimpaBackup()
        {
            // The LocationBackup table is not cleared here.
            this.Limpa2<PlayerBackupData>();
            this.Limpa2<PlayerInventoryBackupData>();
            this.Limpa2<EnemyBackupData>();
            this.Limpa2<OpenableBackupData>();
            this.Limpa2<ItemBackupData>();
        }

        /// <summary>
        /// Carrega um player com informações de backup, ele pode retornar nulo
        /// </summary>
        public PlayerBackupData CarregaPlayerBackup()
        {
            List<PlayerBackupData> listaData = this.CarregaLista<PlayerBackupData>();
            // Only the first stored row is used, even if more are present; a SQLiteException
            // inside CarregaLista makes listaData null.
            return listaData.Count > 0 ? listaData.First() : null;
        }

        /// <summary>
        /// Carrega o BackupLocation
        /// </summary>
        public LocationBackup CarregaLocationBackup()
        {
            List<LocationBackup> listaData = this.CarregaLista<LocationBackup>();
            return listaData.Count > 0 ? listaData.First() : null;
        }
        
        /// <summary>
        /// Carrega a lista do backup do inventário do player.
        /// </summary>
        public List<PlayerInventoryBackupData> CarregaPlayerInventoryBackupData()
        {
            return this.CarregaLista<PlayerInventoryBackupData>();
        }

        /// <summary>
        /// Carrega o backup dos Enemys.
        /// </summary>
        public List<EnemyBackupData> CarregaEnemyBackup()
        {
            return this.CarregaLista<EnemyBackupData>();
        }

        /// <summary>
        /// Carrega as informações sobre os Openable que podem estar abertos ou destruídos.
        /// </summary>
        public List<OpenableBackupData> CarregaOpenableBackup()
        {
            return this.CarregaLista<OpenableBackupData>();
        }

        /// <summary>
        /// Carrega as informações sobre os itens escondidos ou não.
        /// </summary>
        /// <returns></returns>
        public List<ItemBackupData> CarregaItemBackup()
        {
            return this.CarregaLista<ItemBackupData>();
        }

        /// <summary>
        /// Inicia uma transação no banco de dados também definido a sua chave.
        /// </summary>
        public void BeginTransaction()
        {
            SQLiteConnection con = DataBaseEngine.GetConexao();
            // Records which connection opened the transaction so CommitTransaction can check it.
            transactionID = DataBaseEngine.conexaoID;
            con.BeginTransaction();
        }

        /// <summary>
        /// Realiza a finalização da transação, caso a transação principal já tenha inciado, faz commit, caso não desfaz a 
        /// transação.
        /// </summary>
        public void CommitTransaction()
        {
            SQLiteConnection con = DataBaseEngine.GetConexao();
            // Commits only when the identifier saved at BeginTransaction matches the current
            // connection; otherwise the work is rolled back.
            if (transactionID == DataBaseEngine.conexaoID)
                con.Commit();
            else
                con.Rollback();
        }

        /// <summary>
        /// Carrega um T respectivo com base no Id passado, caso o Id não exista retorna nulo.
        /// Exemplo: Carrega<Player>(100);
        /// </summary>
        private T Carrega<T>(int Id) where T : new()
        {
            try
            {
                // The table name is taken from the type name, so each class must map to a table of
                // the same name.
                string table = typeof(T).Name;
                List<T> data = DataBaseEngine.GetConexao().Query<T>("SELECT * FROM " + table + " WHERE Id=?", Id);
                if (data.Count > 0)
                    return data.First();
            }
            catch(SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
            }
            // For a missing row or a logged SQLiteException the result is the default value, which
            // is null for these classes.
            return default(T);
        }

        /// <summary>
        /// Verifica se o player existe, caso ele exista retorna true.
        /// </summary>
        private bool Existe<T>(int Id) where T : new()
        {
            try
            {
                string table = typeof(T).Name;
                List<T> data = DataBaseEngine.GetConexao().Query<T>("SELECT * FROM " + table + " WHERE Id=?", Id);
                return data.Count > 0;
            }
            catch(SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
            }
            return false;
        }

        /// <summary>
        /// Carrega a lista do T Exemplo: Player esse métodos
        /// retorna todos os resultados presente na tabela passada.
        /// </summary>
        private List<T> CarregaLista<T>() where T : new()
        {
            try
            {
                // Returns null on failure, not an empty list, so callers that use Count or foreach
                // need a table that exists.
                return DataBaseEngine.GetConexao().Table<T>().ToList<T>();
            }
            catch(SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
                return null;
            }
        }

        /// <summary>
        /// Carrega a lista do T cujo campo chave passado tem o id informado.
        /// </summary>
        private List<T> CarregaListaKey<T>(int id, string key) where T : new()
        {
            try
            {
                string table = typeof(T).Name;
                // The key name is placed directly into the SQL text; only the id is a bound
                // parameter.
                return DataBaseEngine.GetConexao().Query<T>(string.Format("SELECT * FROM {0} WHERE {1}=?", table, key), id).ToList<T>();
            }
            catch(SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
                return null;
            }
        }

        /// <summary>
        /// Salva o Data e caso o T, já tenha sido salvo ele atualiza.
        /// </summary>
        private bool Salva<T>(T data) where T : new()
        {
            // Every T passed here must have an int property named exactly "ID", or reflection
            // throws outside the catch blocks.
            int id = (int)typeof(T).GetProperty("ID").GetValue(data);
            if (this.Existe<T>(id))
                return this.Atualiza<T>(data, id);
            return this.Insere<T>(data);
        }

        /// <summary>
        /// Tenta inserir o T no banco de dados.
        /// </summary>
        private bool Insere<T>(T data)
        {
            try
            {
                // With AutoIncrement on ID, SQLite-net assigns a new key on insert rather than
                // keeping the value supplied.
                DataBaseEngine.GetConexao().Insert(data);
                return true;
            }
            catch(SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
                return false;
            }
        }

        /// <summary>
        /// Com base no Id e no T tenta realizar a atualização do jogador.
        /// </summary>
        private bool Atualiza<T>(T data, int id) where T : new()
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("UPDATE ");

                //Obtem apropriedade da classe levando em consideração os atributos da classe.
                Type jogador = typeof(T);
                // Every public property becomes a column to set, so each one must exist as a
                // column of the table.
                PropertyInfo[] dadosJogador = jogador.GetProperties();

                sb.Append(jogador.Name);
                sb.Append(" SET ");

                List<object> dados = new List<object>();

                foreach(PropertyInfo dado in dadosJogador)
                {
                    // The comparison is case sensitive, so a key property named "Id" would be
                    // included in SET.
                    if (dado.Name != "ID")
                    {
                        sb.Append(string.Format("{0}=?, ", dado.Name));
                        dados.Add(dado.GetValue(data));
                    }
                }

                // The id is an int, so placing it straight into the text cannot break the
                // statement.
                sb.Append(string.Format(" WHERE ID = {0} ", id.ToString()));

                SQLiteConnection con = DataBaseEngine.GetConexao();
                string update = sb.ToString();
                
                //Remove a ultima ", " gerada na query.
                update = update.Remove(update.LastIndexOf(", "), 2);

                //Executa o sql.
                con.Query<T>(update, dados.ToArray());
                return true;
            }
            catch(SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
                return false;
            }
        }

        /// <summary>
        /// Tenta deletar o Data independente do seu tipo, caso aconteça algum erro retorne false.
        /// </summary>
        private bool Deleta<T>(T data)
        {
            try
            {
                // Delete goes by primary key, so the object needs a valid key.
                DataBaseEngine.GetConexao().Delete(data);
                return true;
            }
            catch(SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
                return false;
            }
        }

        /// <summary>
        /// Limpa todos os dados daquela tabela.
        /// </summary>
        private void Limpa<T>() where T : new()
        {
            // Deletes row by row; Limpa2 removes the whole table with one statement.
            List<T> data = this.CarregaLista<T>();
            foreach (T l in data)
                this.Deleta<T>(l);
        }

        /// <summary>
        /// Limpa com base no nome da tabela.
        /// </summary>
        private bool Limpa2<T>() where T : new()
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("DELETE FROM ");

                //Obtem apropriedade da classe levando em consideração os atributos da classe.
                Type type = typeof(T);
                PropertyInfo[] dados = type.GetProperties();

                sb.Append(type.Name);

                SQLiteConnection con = DataBaseEngine.GetConexao();
                string update = sb.ToString();

                //Executa o sql.
                con.Query<T>(update, new object[] {});
                return true;
            }
            catch (SQLiteException e)
            {
                Log.Info("SQLiteEx", e.Message);
                return false;
            }
        }
    }
}
