/*
 * Saves and restores a game as XML in the application's base directory. SavePlayerFile copies the
 * player's stats, inventory ids and Uids, equipped Uids, quest states, viewed lores and map
 * position from a GameCore into this object's public fields, then serializes it. LoadPlayerFile
 * deserializes a new SaveGame, which has no GameCore. SetupLoadPlayer on that instance then writes
 * the saved values back into a GameCore, rebuilding items, level, spells, equipment and quests in
 * an order where each step uses the one before.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;

namespace IxreNix
{
    /// <summary>
    /// The whole object is serialized by XmlSerializer, so only public fields (savePlayer,
    /// inventory, equipment, quests, lores, mapPosition) reach the file; gc, path and ser are
    /// private and are not written.
    /// </summary>
    [Serializable]
    public class SaveGame
    {
        /// <summary>
        /// Set by the GameCore constructor or by SetupLoadPlayer; SavePlayerFile and SetupQuests
        /// read it.
        /// </summary>
        GameCore gc;
        string path = AppDomain.CurrentDomain.BaseDirectory;
        public SavePlayer savePlayer = new SavePlayer();
        public List<SaveItem> inventory = new List<SaveItem>();
        public List<string> equipment = new List<string>();
        public List<QuestStatus> quests = new List<QuestStatus>();
        public List<SaveLore> lores = new List<SaveLore>();
        public SaveMapPosition mapPosition = new SaveMapPosition();
        /// <summary>
        /// Created from this type in both constructors and used for both saving and loading.
        /// </summary>
        XmlSerializer ser;

        /// <summary>
        /// XmlSerializer creates loaded instances through this constructor.
        /// </summary>
        public SaveGame()
        {
            ser = new XmlSerializer(this.GetType());
        }

        public SaveGame(GameCore gc)
        {
            this.gc = gc;
            ser = new XmlSerializer(this.GetType());
        }

        /// <summary>
        /// Requires an instance built with the GameCore constructor. The lists are appended to, not
        /// cleared, so they hold everything gathered by calls on this instance.
        /// </summary>
        public void SavePlayerFile(string filename)
        {
            savePlayer.Name = gc.player.Name;
            savePlayer.ClassID = gc.player.ClassID;
            savePlayer.Gold = gc.player.Gold;
            savePlayer.XP = gc.player.XP;
            savePlayer.MaxHP = gc.player.MaxHP;
            savePlayer.HP = gc.player.HP;
            savePlayer.MaxMP = gc.player.MaxMP;
            savePlayer.MP = gc.player.MP;

            for (int i = 0; i < gc.player.inventory.Count; i++)
            {
                inventory.Add(new SaveItem(gc.player.inventory[i].ID, gc.player.inventory[i].Uid));
            }
            // Each item keeps its Uid in Info, and equipment holds the Uid of the item in each
            // slot, null for an empty one, in allEquip order, so load finds the worn items again.
            equipment = gc.player.equip.allEquip.ConvertAll(e => e == null ? null : e.Uid);

            foreach (var q in gc.quests)
            {
                QuestStatus qs = new QuestStatus();
                qs.QuestID = q.QuestID;
                qs.Status = q.Status;
                qs.Complete = q.Complete;
                quests.Add(qs);

                // Only lores marked viewed are recorded, by id; SetupQuests treats every other
                // lore as unviewed.
                foreach (var l in q.questLores)
                {
                    if (l.viewed)
                    {
                        SaveLore sl = new SaveLore();
                        sl.LoreID = l.LoreID;
                        lores.Add(sl);
                    }
                }
            }

            mapPosition.PreviousMap = gc.player.board.PreviousMap;
            mapPosition.CurrentMap = gc.player.board.Map;
            mapPosition.Position = gc.player.board.worldMapPosition;

            // The file name is appended directly to the base directory path.
            TextWriter SaveFileStream = new StreamWriter(path + filename);
            ser.Serialize(SaveFileStream, this);
            SaveFileStream.Close();
        }

        /// <summary>
        /// Returns a new SaveGame rather than filling this one; the caller then calls
        /// SetupLoadPlayer on the result. DTDs are prohibited and no resolver is set, so a file
        /// containing a DTD makes the reader throw.
        /// </summary>
        public SaveGame LoadPlayerFile(string filename)
        {
            using FileStream ReadFileStream = new FileStream(path + filename, FileMode.Open, FileAccess.Read, FileShare.Read);
            using XmlReader reader = XmlReader.Create(ReadFileStream, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null });
            SaveGame sg = (SaveGame)ser.Deserialize(reader);
            ReadFileStream.Close();
            return sg;
        }

        public void SetupLoadPlayer(GameCore gc)
        {
            this.gc = gc;
            gc.player.Alive = true;
            gc.player.ClassID = savePlayer.ClassID;
            // Class metadata supplies the sprite settings and base stats; the saved values cover
            // only HP, MP, XP and gold.
            ClassMetadata classMetadata = GameContent.classes[savePlayer.ClassID];
            LevelMetadata lm = GameContent.classes[savePlayer.ClassID].levels.Find(l => l.LevelMetadataID == 1);

            gc.player.ClassID = classMetadata.ClassMetadataID;
            gc.player.board.graphicMetadata.Size = new Pair<int, int>(classMetadata.boardMetadata.Size);
            gc.player.board.graphicMetadata.Speed = classMetadata.boardMetadata.Speed;
            gc.player.board.graphicMetadata.BitmapPosition = new Pair<int, int>(classMetadata.boardMetadata.BitmapPosition.X, classMetadata.boardMetadata.BitmapPosition.Y);
            gc.player.board.graphicMetadata.Directional = classMetadata.boardMetadata.Directional;
            gc.player.board.graphicMetadata.Animated = classMetadata.boardMetadata.Animated;
            gc.player.board.graphicMetadata.Frames = classMetadata.boardMetadata.Frames;
            gc.player.board.Type = BoardElementType.Player;

            gc.player.MaxHP = savePlayer.MaxHP;
            gc.player.HP = savePlayer.HP;
            gc.player.MaxMP = savePlayer.MaxMP;
            gc.player.MP = savePlayer.MP;
            gc.player.Level = lm.LevelMetadataID;
            gc.player.XP = savePlayer.XP;
            gc.player.Gold = savePlayer.Gold;
            gc.player.BaseAttack = GameContent.classes[savePlayer.ClassID].BaseAttack;
            gc.player.BaseDefense = GameContent.classes[savePlayer.ClassID].BaseDefense;
            // Attack and Defense restart from the class base values before equipment is restored
            // below.
            gc.player.Attack = gc.player.BaseAttack;
            gc.player.Defense = gc.player.BaseDefense;

            // Walks the level table until the first level whose NextLevelXP exceeds the saved XP.
            // Example: thresholds 100, 250, 500 and XP 300 stop at index 2. XP at or above the
            // last threshold stops at the last level.
            int j = 0;

            while (j < GameContent.classes[savePlayer.ClassID].levels.Count - 1 && GameContent.classes[savePlayer.ClassID].levels[j].NextLevelXP <= gc.player.XP) { j++; };

            gc.player.Level = GameContent.classes[savePlayer.ClassID].levels[j].LevelMetadataID;
            gc.player.NextLevelXP = GameContent.classes[savePlayer.ClassID].levels[j].NextLevelXP;

            // Items are rebuilt from their ids and given back their saved Uids, which the
            // equipment lookup below depends on.
            foreach (var i in inventory)
            {
                Item saved = ItemFactory.GenerateItemFromSaveFile(i.ItemID);
                saved.Uid = i.Info;
                gc.player.inventory.Add(saved);
            }

            // Adds only spells whose LevelID equals the level just computed, so Level must be set
            // first.
            gc.player.magics.AddRange(GameContent.magics.FindAll(m => m.ClassID == gc.player.ClassID && m.LevelID == gc.player.Level));

            // Runs after gc is set above, since SetupQuests reads gc.quests and gc.bosses.
            SetupQuests();

            gc.player.board.PreviousMap = mapPosition.PreviousMap;
            gc.player.board.Map = mapPosition.CurrentMap;
            gc.player.board.SetWorldAndMapPosition(mapPosition.Position);

            // Equipment slots are matched by their saved Uids against the rebuilt inventory;
            // allEquip indices are 0 head, 1 body, 2 right hand, 3 left hand.
            Item item = gc.player.inventory.Find(i => i.Uid == equipment[(int)eEquip.Body]);
            if (item != null)
            {
                gc.player.equip.Body = (Armor)item;
                gc.player.equip.allEquip[(int)eEquip.Body] = item;
            }

            item = gc.player.inventory.Find(i => i.Uid == equipment[(int)eEquip.Head]);
            if (item != null)
            {
                gc.player.equip.Head = (Helmet)item;
                gc.player.equip.allEquip[(int)eEquip.Head] = item;
            }

            item = gc.player.inventory.Find(i => i.Uid == equipment[(int)eEquip.LeftHand]);
            if (item != null)
            {
                gc.player.equip.LeftHand = (Shield)item;
                gc.player.equip.allEquip[(int)eEquip.LeftHand] = item;
            }

            item = gc.player.inventory.Find(i => i.Uid == equipment[(int)eEquip.RightHand]);
            if (item != null)
            {
                gc.player.equip.RightHand = (Weapon)item;
                gc.player.equip.allEquip[(int)eEquip.RightHand] = item;
            }
        }

        void SetupQuests()
        {
            foreach (var qs in quests)
            {
                // Each saved quest id must exist in gc.quests, because the found quest is used
                // without a null check.
                Quest quest = gc.quests.Find(q => q.QuestID == qs.QuestID);
                quest.Status = qs.Status;
                quest.Complete = qs.Complete;
            }

            foreach (var quest in gc.quests)
            {
                // A boss is removed when a quest transition naming it has a QuestStatus below the
                // quest's restored status; e.g. status 3 and a transition at 2 with EntityId 7
                // remove every boss with ID 7.
                foreach (var qt in quest.questTrasitions.Where(qt1 => qt1.Entity == "BOSS" && qt1.QuestStatus < quest.Status))
                {
                    gc.bosses.RemoveAll(b => b.ID == qt.EntityId);
                }

                foreach (var ql in quest.questLores)
                {
                    // Sets viewed to true or false for every lore, so the saved list fully decides
                    // it.
                    ql.viewed = lores.Exists(l => l.LoreID == ql.LoreID);
                }
            }
        }
    }
}
