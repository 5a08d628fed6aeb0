/*
 * Parses line-based game content files into shared static registries of classes, enemies, bosses,
 * NPCs, items, magic, spawns and item spots, and into quests held by a GameCore. LoadContentFile
 * reads each line, drops anything after '#', splits off the leading keyword and passes the rest
 * through LoadContent to a parser for that keyword. Records with IDs come from ResolveEntity,
 * which returns the matching list entry or creates and registers a new one. A record can therefore
 * be referenced before the line that defines it, and a later line with the same ID updates it.
 * Quest data goes to the GameCore held in a static field, which LoadContentFile sets before any
 * line is parsed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using SQLite;
namespace IxreNix
{
    public static class GameContent
    {
        /// <summary>
        /// Global registries filled by the parsers below. Because they are static, every loaded
        /// file adds to the same lists. Loading a file again updates ID-keyed entries but appends
        /// its spawns and item spots a second time.
        /// </summary>
        public static List<ClassMetadata> classes = new List<ClassMetadata>();
        public static List<EnemyType> enemiesTypes = new List<EnemyType>();
        public static List<EnemyMetadata> enemiesMetadata = new List<EnemyMetadata>();
        public static List<BossMetadata> bossesMetadata = new List<BossMetadata>();
        public static List<NPCMetadata> nPCsMetadata = new List<NPCMetadata>();
        public static List<OpenableMetadata> openablesMetadata = new List<OpenableMetadata>();
        public static List<ItemMetadata> itemsMetadata = new List<ItemMetadata>();
        public static List<ItemType> itemTypes = new List<ItemType>();
        public static List<MagicMetadata> magics = new List<MagicMetadata>();
        public static List<ItemSpot> itemSpots = new List<ItemSpot>();
        public static List<Spawn> spawns = new List<Spawn>();

        /// <summary>
        /// Builds a new dictionary from enemiesMetadata on every read, so each access costs a full
        /// pass over the list. ToDictionary throws ArgumentException if two entries share an
        /// EnemyMetadataID.
        /// </summary>
        public static Dictionary<int, EnemyMetadata> dEnemiesMetadata
        {
            get
            {
                return enemiesMetadata.ToDictionary(l => l.EnemyMetadataID);
            }
        }
        /// <summary>
        /// Rebuilt on every read like dEnemiesMetadata, keyed by ItemMetadataID, and it throws on
        /// duplicate IDs.
        /// </summary>
        public static Dictionary<int, ItemMetadata> dItemsMetadata
        {
            get
            {
                return itemsMetadata.ToDictionary(l => l.ItemMetadataID);
            }
        }
        /// <summary>
        /// Rebuilt on every read, keyed by ItemTypeID, and it throws on duplicate IDs.
        /// </summary>
        public static Dictionary<int, ItemType> dItemTypes
        {
            get
            {
                return itemTypes.ToDictionary(l => l.ItemTypeID);
            }
        }

        /// <summary>
        /// Set by LoadContentFile and read by the quest-related parsers, which add to its quests
        /// list. It keeps the last GameCore passed in.
        /// </summary>
        private static GameCore gameCore;
        /// <summary>
        /// Returns the entry of l whose ID is id, or creates one, adds it to l and returns it. This
        /// lets lines in any order refer to the same object.
        /// </summary>
        private static object ResolveEntity<T>(int id, List<T> l)
        {
            Type type = typeof(T);
            // Matching compares ToString() output with the decimal text of id. An existing entry
            // is found only when T's ToString() yields that text; otherwise each line with that ID
            // creates another object.
            object e = l.Find(o => o.ToString() == id.ToString());
            if (e == null)
            {
                // Creates T with its parameterless constructor, then sets the property named after
                // the type plus "ID": for example, an EnemyMetadata gets EnemyMetadataID = id. A
                // type without such a settable int property makes InvokeMember throw.
                e = type.InvokeMember(null, System.Reflection.BindingFlags.CreateInstance, null, null, null);
                type.InvokeMember(type.Name + "ID", System.Reflection.BindingFlags.SetProperty, null, e, new object[] { id });
                l.Add((T)e);
            }
            return e;
        }
        /// <summary>
        /// Format: quest id, then a quoted name. Everything from the first double quote to the end
        /// of the line, with all quotes removed, becomes the name: 4 "Lost Sword" gives Lost Sword.
        /// A line with no quote makes Substring(-1) throw.
        /// </summary>
        private static void LoadContentQUEST(string content)
        {
            Quest quest = (Quest)ResolveEntity(Convert.ToInt32(content.Trim().Split(' ')[0]), gameCore.quests);
            quest.Name = content.Substring(content.IndexOf("\"")).Replace("\"", String.Empty);
        }
        /// <summary>
        /// Same id-plus-quoted-name format as LoadContentQUEST, stored in enemiesTypes.
        /// </summary>
        private static void LoadContentENEMYTYPE(string content)
        {
            EnemyType enemyType = (EnemyType)ResolveEntity(Convert.ToInt32(content.Trim().Split(' ')[0]), enemiesTypes);
            enemyType.Name = content.Substring(content.IndexOf("\"")).Replace("\"", String.Empty);
        }
        /// <summary>
        /// Tokens are boss id, quest id, status, map, x and y. For example, 5 2 1 3 10 12 places
        /// boss 5 for quest 2 at status 1 on map 3, cell (10, 12). The quest is created if no QUEST
        /// line has defined it yet, and each line appends a new entry, so repeated lines give
        /// duplicates.
        /// </summary>
        private static void LoadContentBOSSPOSITION(string content)
        {
            String[] strings = content.Trim().Split(' ');

            Quest quest = (Quest)ResolveEntity(Convert.ToInt32(strings[1]), gameCore.quests);
            QuestBossPosition questBossPosition = new QuestBossPosition();
            questBossPosition.BossID = Convert.ToInt32(strings[0]);
            questBossPosition.Status = Convert.ToInt32(strings[2]);
            questBossPosition.Map = Convert.ToInt32(strings[3]);
            questBossPosition.MapPosition = new Pair<int, int>(Convert.ToInt32(strings[4]), Convert.ToInt32(strings[5]));
            quest.questBossPositions.Add(questBossPosition);
        }
        /// <summary>
        /// Tokens are id, a quoted name that may span several tokens, then enemy type id, level,
        /// defense, attack and move, all parsed as integers.
        /// </summary>
        public static void LoadContentENEMY(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            EnemyMetadata enemy = (EnemyMetadata)ResolveEntity(Convert.ToInt32(strings[i++].Trim()), enemiesMetadata);
            string name = "";
            // Joins tokens with quotes stripped until one ends in a quote: "Dark and Knight" give
            // Dark Knight. An unterminated name runs past the last token and throws
            // IndexOutOfRangeException. A doubled space leaves an extra space inside the name.
            do
            {
                name += strings[i].Trim().Replace("\"", String.Empty) + " ";
            } while (!strings[i++].Trim().EndsWith("\""));
            enemy.Name = name.Trim();
            enemy.EnemyTypeID = Convert.ToInt32(strings[i++].Trim());
            enemy.Level = Convert.ToInt32(strings[i++].Trim());
            enemy.Defense = Convert.ToInt32(strings[i++].Trim());
            enemy.Attack = Convert.ToInt32(strings[i++].Trim());
            enemy.Move = Convert.ToInt32(strings[i++].Trim());

        }
        /// <summary>
        /// Tokens are id, quoted name, base attack, base defense, then Gold, which is kept as raw
        /// text.
        /// </summary>
        public static void LoadContentCLASS(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            ClassMetadata classMetadata = (ClassMetadata)ResolveEntity(Convert.ToInt32(strings[i++].Trim()), classes);
            string name = "";
            do
            {
                name += strings[i].Trim().Replace("\"", String.Empty) + " ";
            } while (!strings[i++].Trim().EndsWith("\""));
            classMetadata.Name = name.Trim();
            classMetadata.BaseAttack = Convert.ToInt32(strings[i++].Trim());
            classMetadata.BaseDefense = Convert.ToInt32(strings[i++].Trim());
            classMetadata.Gold = strings[i++].Trim();

        }
        /// <summary>
        /// Tokens are level id, class id, MaxHP, MaxMP, NextLevelXP, then an optional quoted name.
        /// </summary>
        public static void LoadContentLEVEL(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            int levelID = Convert.ToInt32(strings[i++].Trim());
            int classID = Convert.ToInt32(strings[i++].Trim());
            ClassMetadata classMetadata = (ClassMetadata)ResolveEntity(classID, classes);
            // Levels are looked up in the class's own levels list, so the same level id under two
            // classes gives two separate LevelMetadata objects. The class is created first if no
            // CLASS line has defined it yet.
            LevelMetadata levelMetadata = (LevelMetadata)ResolveEntity(levelID, classMetadata.levels);
            levelMetadata.ClassID = classID;
            // MaxHP and MaxMP are stored as unparsed text; only NextLevelXP is converted to a
            // number.
            levelMetadata.MaxHP = strings[i++].Trim();
            levelMetadata.MaxMP = strings[i++].Trim();
            levelMetadata.NextLevelXP = Convert.ToInt32(strings[i++].Trim());
            // The name is optional: a line that ends after NextLevelXP leaves Name unset.
            if (strings.Length > i)
            {
                string name = "";
                do
                {
                    name += strings[i].Trim().Replace("\"", String.Empty) + " ";
                } while (!strings[i++].Trim().EndsWith("\""));
                levelMetadata.Name = name.Trim();
            }
        }

        /// <summary>
        /// Same token order as BOSSPOSITION with an NPC id first; each line appends a new entry to
        /// the quest's NPC positions.
        /// </summary>
        private static void LoadContentNPCPOSITION(string content)
        {
            String[] strings = content.Trim().Split(' ');

            Quest quest = (Quest)ResolveEntity(Convert.ToInt32(strings[1]), gameCore.quests);
            QuestNPCPosition questNPCPosition = new QuestNPCPosition();
            questNPCPosition.NPCID = Convert.ToInt32(strings[0]);
            questNPCPosition.Status = Convert.ToInt32(strings[2]);
            questNPCPosition.Map = Convert.ToInt32(strings[3]);
            questNPCPosition.MapPosition = new Pair<int, int>(Convert.ToInt32(strings[4]), Convert.ToInt32(strings[5]));
            quest.questNPCPositions.Add(questNPCPosition);
        }

        /// <summary>
        /// Tokens are quest id, quest status, an entity word kept as text, entity id and an
        /// optional entity status. Without the fifth token, EntityStatus keeps the value
        /// QuestTransition starts with.
        /// </summary>
        private static void LoadContentQUESTTRANSITION(string content)
        {
            String[] strings = content.Trim().Split(' ');

            Quest quest = (Quest)ResolveEntity(Convert.ToInt32(strings[0]), gameCore.quests);
            QuestTransition transition = new QuestTransition();
            transition.QuestStatus = Convert.ToInt32(strings[1]);
            transition.Entity = strings[2];
            transition.EntityId = Convert.ToInt32(strings[3]);
            if (strings.Length > 4)
            {
                transition.EntityStatus = Convert.ToInt32(strings[4]);
            }
            quest.questTrasitions.Add(transition);
        }

        /// <summary>
        /// Id plus quoted name, parsed as in LoadContentQUEST. The id is also copied into
        /// boardMetadata.ID, so a newly created NPCMetadata must already hold a boardMetadata
        /// object or this throws NullReferenceException.
        /// </summary>
        private static void LoadContentNPC(string content)
        {
            int id = Convert.ToInt32(content.Trim().Split(' ')[0]);
            NPCMetadata npc = (NPCMetadata)ResolveEntity(id, nPCsMetadata);
            npc.boardMetadata.ID = id;
            npc.Name = content.Substring(content.IndexOf("\"")).Replace("\"", String.Empty);
        }
        /// <summary>
        /// Tokens are id, quoted name, class id, level id, effect, target, value (kept as text) and
        /// cost.
        /// </summary>
        private static void LoadContentMAGIC(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            MagicMetadata magic = (MagicMetadata)ResolveEntity(Convert.ToInt32(strings[i++].Trim()), magics);
            string name = "";
            do
            {
                name += strings[i].Trim().Replace("\"", String.Empty) + " ";
            } while (!strings[i++].Trim().EndsWith("\""));

            magic.Name = name.Trim();
            magic.ClassID = Convert.ToInt32(strings[i++].Trim());
            magic.LevelID = Convert.ToInt32(strings[i++].Trim());
            // Effect and Target are parsed by enum member name, ignoring case; an unknown name
            // throws ArgumentException.
            magic.Effect = (Effect)Enum.Parse(typeof(Effect), strings[i++].Trim(), true);
            magic.Target = (Target)Enum.Parse(typeof(Target), strings[i++].Trim(), true);
            magic.Value = strings[i++].Trim();
            magic.Cost = Convert.ToInt32(strings[i++].Trim());
        }
        /// <summary>
        /// Tokens are id, quoted name and two boolean flags for usable and equippable.
        /// </summary>
        private static void LoadContentITEMTYPE(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            ItemType itemType = (ItemType)ResolveEntity(Convert.ToInt32(strings[i++].Trim()), itemTypes);
            string name = "";
            do
            {
                name += strings[i].Trim().Replace("\"", String.Empty) + " ";
            } while (!strings[i++].Trim().EndsWith("\""));

            itemType.Name = name.Trim();
            // Convert.ToBoolean accepts only "true" or "false" text in any letter case; 1 or yes
            // throws FormatException.
            itemType.IsUsable = Convert.ToBoolean(strings[i++].Trim());
            itemType.IsEquip = Convert.ToBoolean(strings[i++].Trim());

        }
        /// <summary>
        /// Tokens are id, quoted name, item type id, then any number of attribute tokens.
        /// </summary>
        private static void LoadContentITEM(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            ItemMetadata item = (ItemMetadata)ResolveEntity(Convert.ToInt32(strings[i++].Trim()), itemsMetadata);
            string name = "";
            do
            {
                name += strings[i].Trim().Replace("\"", String.Empty) + " ";
            } while (!strings[i++].Trim().EndsWith("\""));

            item.Name = name.Trim();
            item.ItemTypeID = Convert.ToInt32(strings[i++].Trim());
            // Every remaining token, including empty ones from doubled spaces, is added in order
            // to Attributes as raw text.
            while (i < strings.Length)
            {
                item.Attributes.Add(strings[i++].Trim());
            }
        }
        /// <summary>
        /// Tokens are id, quoted name, level, then max HP, max MP, attack, defense and damage. The
        /// id is also copied into boardMetadata.ID.
        /// </summary>
        private static void LoadContentBOSS(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            int id = Convert.ToInt32(strings[i++].Trim());
            BossMetadata boss = (BossMetadata)ResolveEntity(id, bossesMetadata);
            boss.boardMetadata.ID = id;
            string name = "";
            do
            {
                name += strings[i].Trim().Replace("\"", String.Empty) + " ";
            } while (!strings[i++].Trim().EndsWith("\""));
            boss.Name = name.Trim();
            boss.Level = Convert.ToInt32(strings[i++].Trim());
            // These stats stay as text; only Level is parsed as a number.
            boss.MaxHP = strings[i++].Trim();
            boss.MaxMP = strings[i++].Trim();
            boss.Attack = strings[i++].Trim();
            boss.Defense = strings[i++].Trim();
            boss.Damage = strings[i++].Trim();
        }
        /// <summary>
        /// Tokens are id, quoted name and an optional lock id. Without the lock token, LockID keeps
        /// its previous value.
        /// </summary>
        private static void LoadContentOPENABLE(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            OpenableMetadata openable = (OpenableMetadata)ResolveEntity(Convert.ToInt32(strings[i++].Trim()), openablesMetadata);

            openable.Name = content.Substring(content.IndexOf("\"")).Replace("\"", String.Empty);
            string name = "";
            do
            {
                name += strings[i].Trim().Replace("\"", String.Empty) + " ";
            } while (!strings[i++].Trim().EndsWith("\""));

            openable.Name = name.Trim();
            if (i < strings.Length)
            {
                openable.LockID = Convert.ToInt32(strings[i++].Trim());
            }
        }
        /// <summary>
        /// Splits lore text into pages at '$' and each page into paragraphs at '@', after trimming
        /// and removing quotes. For example, "Hi@There$Bye" gives two pages, [Hi, There] and [Bye].
        /// Empty segments become empty paragraphs, so a trailing '$' adds a page with one empty
        /// paragraph.
        /// </summary>
        private static LoreContent ResolveLorePages(string loreContent)
        {
            LoreContent loreDB = new LoreContent();
            string[] pagesStrings = loreContent.Split('$');

            loreDB.pages = new List<LorePage>();
            foreach (string page in pagesStrings)
            {
				LorePage lorePage = new LorePage ();
                lorePage.paragraphs = new List<string>();
                lorePage.paragraphs.AddRange(page.Trim().Replace("\"", String.Empty).Split('@'));
                loreDB.pages.Add(lorePage);
            }
            
            return loreDB;
        }
        /// <summary>
        /// Format: lore id, NPC id, quest id, status, then the lore body. The new QuestLore is
        /// appended to the quest, which is created if needed, and starts as not viewed.
        /// </summary>
        private static void LoadContentLORE(string content)
        {
            content = content.Trim();

            QuestLore questLore = new QuestLore();
            // The first four spaces bound the four numeric fields, so exactly one space must
            // separate each pair. Everything after the fourth space is the lore body, which may
            // itself contain spaces.
            int p1 = content.IndexOf(' ');
            int p2 = content.IndexOf(' ', p1 + 1);
            int p3 = content.IndexOf(' ', p2 + 1);
            int p4 = content.IndexOf(' ', p3 + 1);
            questLore.LoreID = Convert.ToInt32(content.Substring(0, p1));
            // Each substring here starts at the space before its number; Convert.ToInt32 accepts
            // that leading white space.
            questLore.NPCID = Convert.ToInt32(content.Substring(p1, p2 - p1));
            Quest quest = (Quest)ResolveEntity(Convert.ToInt32(content.Substring(p2, p3 - p2)), gameCore.quests);
            questLore.Status = Convert.ToInt32(content.Substring(p3, p4 - p3));
            questLore.viewed = false;
            questLore.loreContent = ResolveLorePages(content.Substring(p4+1));

            quest.questLores.Add(questLore);
        }

        /// <summary>
        /// Keyword matching is case-sensitive. A keyword with no case, including an empty one, is
        /// ignored without error.
        /// </summary>
        private static void LoadContent(string fieldname, string content)
        {
            switch (fieldname)
            {
                case "BOSS":
                    {
                        LoadContentBOSS(content);
                        break;
                    }
                case "ENEMY":
                    {
                        LoadContentENEMY(content);
                        break;
                    }
                case "ENEMYTYPE":
                    {
                        LoadContentENEMYTYPE(content);
                        break;
                    }
                case "OPENABLE":
                    {
                        LoadContentOPENABLE(content);
                        break;
                    }
                case "CLASS":
                    {
                        LoadContentCLASS(content);
                        break;
                    }
                case "ITEMTYPE":
                    {
                        LoadContentITEMTYPE(content);
                        break;
                    }
                case "ITEM":
                    {
                        LoadContentITEM(content);
                        break;
                    }
                case "LEVEL":
                    {
                        LoadContentLEVEL(content);
                        break;
                    }
                case "NPC":
                    {
                        LoadContentNPC(content);
                        break;
                    }
                case "MAGIC":
                    {
                        LoadContentMAGIC(content);
                        break;
                    }
                case "LORE":
                    {
						LoadContentLORE (content);
                        break;
                    }
                case "QUEST":
                    {
                        LoadContentQUEST(content);
                        break;
                    }
                case "QUESTTRANSITION":
                    {
                        LoadContentQUESTTRANSITION(content);
                        break;
                    }
                case "NPCPOSITION" :
                    {
                        LoadContentNPCPOSITION(content);
                        break;
                    }
                case "BOSSPOSITION":
                    {
                        LoadContentBOSSPOSITION(content);
                        break;
                    }
                case "ITEMSPOT":
                    {
                        LoadContentITEMSPOT(content);
                        break;
                    }
                // LOCK lines are accepted, but LoadContentLOCK stores nothing from them.
                case "LOCK":
                    {
                        LoadContentLOCK(content);
                        break;
                    }
                case "SPAWN":
                    {
                        LoadContentSPAWN(content);
                        break;
                    }
            }
        }
        /// <summary>
        /// Tokens are item id, map, x and y. Each line appends a new Spawn without any ID lookup,
        /// and tokens beyond the fourth are ignored.
        /// </summary>
        private static void LoadContentSPAWN(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            Spawn spawn = new Spawn();
            spawn.ItemID = Convert.ToInt32(strings[i++].Trim());
            spawn.Map = Convert.ToInt32(strings[i++].Trim());
            int x = Convert.ToInt32(strings[i++].Trim());
            int y = Convert.ToInt32(strings[i++].Trim());
            spawn.Position = new Pair<int, int>(x, y);
            spawns.Add(spawn);
        }
        private static void LoadContentLOCK(string content)
        {
        }
        /// <summary>
        /// Same four-token format as SPAWN; each line appends a new ItemSpot to itemSpots.
        /// </summary>
        private static void LoadContentITEMSPOT(string content)
        {
            String[] strings = content.Trim().Split(' ');

            int i = 0;
            ItemSpot itemSpot = new ItemSpot();
            itemSpot.ItemID = Convert.ToInt32(strings[i++].Trim());
            itemSpot.Map = Convert.ToInt32(strings[i++].Trim());
            int x = Convert.ToInt32(strings[i++].Trim());
            int y = Convert.ToInt32(strings[i++].Trim());
            itemSpot.Position = new Pair<int, int>(x, y);

            itemSpots.Add(itemSpot);
        }
        /// <summary>
        /// Reads Content/filename through gc.assets one line at a time and hands each record to
        /// LoadContent. gameCore is assigned first because the quest parsers need it during the
        /// loop.
        /// </summary>
        public static void LoadContentFile(GameCore gc, string filename)
        {
            gameCore = gc;
            using StreamReader file = new StreamReader(gameCore.assets.Open("Content/" + filename));
            while (!file.EndOfStream)
            {
                string content = file.ReadLine();
                // Everything from the first '#' on is a comment, so a line starting with '#'
                // becomes empty and is skipped. A '#' inside a name or lore text cuts it off.
                if (content.Contains('#'))
                {
                    content = content.Substring(0, content.IndexOf('#'));
                }
                if (!String.IsNullOrEmpty(content))
                {
                    // The keyword is the text before the first space. A non-empty line with no
                    // space makes Substring throw. A line starting with a space yields an empty
                    // keyword, which LoadContent ignores.
                    string fieldname = content.Substring(0, content.IndexOf(' '));
                    string castContent = content.Substring(content.IndexOf(' ') + 1);

                    LoadContent(fieldname, castContent);
                }
            }
            file.Close();
        }
    }
}
