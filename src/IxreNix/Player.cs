/*
 * The player hero: a Character with class-driven setup, an inventory, equipment, spells and quest
 * state. A new game goes through SetupNewPlayer, which rolls HP and gold; loaded and continued
 * games pass stored values to SetupPlayer, rebuild the inventory from item ids through UnpackItem,
 * sort it and call CheckEquip. The inventory list is the one store of items: keys, items,
 * usableItems, equipItems and the Best properties are filters recomputed on every read.
 * Index-based methods take their index against one of these views, so an index must come from the
 * same view the method reads.
 */
using SQLite;
using System;
using System.Collections.Generic;
using System.Linq;

namespace IxreNix
{
    public class Player : Character, ICloneable
    {
        public const int MAXITEMS = 9;
        public Equip equip;

        public int ID { get; set; }

        public string Name { get; set; }
        public int XP { get; set; }
        public int Gold { get; set; }
        public int BaseDefense { get; set; }
        public int BaseAttack { get; set; }

        /// <summary>
        /// Each read builds a new list from inventory, so adding to or removing from the returned
        /// list does not change inventory.
        /// </summary>
        public List<Item> keys { get => inventory.FindAll(l => l.itemType.ItemTypeID == (int)eItemType.Key); }
        public List<Item> items { get => inventory.FindAll(l => l.itemType.ItemTypeID != (int)eItemType.Key); }
        /// <summary>
        /// usableItems and equipItems split the non-key items by IsUsable, so equipItems holds
        /// anything not usable, not only gear.
        /// </summary>
        public List<Item> usableItems { get => items.FindAll(l=>l.itemType.IsUsable); }
        public List<Item> equipItems { get => items.FindAll(l => !l.itemType.IsUsable); }
        public Weapon BestWeapon
        {
            get { 
                // The typed range variable casts each match to Weapon, so every item with the
                // weapon type id must be a Weapon instance. With no weapons a fresh Weapon with
                // Attack 0 is returned; it is not in the inventory and has a new Uid. Otherwise
                // the first weapon with the highest Attack wins.
                var weapons = from Weapon l in items.FindAll(l => l.itemType.ItemTypeID == (int)eItemType.Weapon)
                              select l;
                if (weapons.Count() == 0)
                    return new Weapon();

                return weapons.ToList().Find(l => l.Attack == weapons.Max(ll => ll.Attack));
            }
        }
        public Armor BestArmor
        {
            get
            {
                // Same as BestWeapon, with Armor and Defense.
                var armors = from Armor l in items.FindAll(l => l.itemType.ItemTypeID == (int)eItemType.Armor)
                             select l;
                if (armors.Count() == 0)
                    return new Armor();

                return armors.ToList().Find(l => l.Defense == armors.Max(ll => ll.Defense));
            }
        }
        public Shield BestShield
        {
            get
            {
                // Same as BestWeapon, with Shield and Defense.
                var shields = from Shield l in items.FindAll(l => l.itemType.ItemTypeID == (int)eItemType.Shield)
                              select l;
                if (shields.Count() == 0)
                    return new Shield();

                return shields.ToList().Find(l => l.Defense == shields.Max(ll => ll.Defense));
            }
        }
        public List<Item> inventory = new List<Item>();

        public int NextLevelXP { get; set; }

        public List<MagicMetadata> magics = new List<MagicMetadata>();
        public List<QuestStatus> questsStatus = new List<QuestStatus>();
        public int AmuletIDCast { get; set; }

        public bool DungeonMaster { get; set; }

        public Player() : base()
        {
            board.isPlayer = true;
            equip = new Equip();
        }
        public void SetupNewPlayer(int index, string name, int color)
        {
            // The index is used as the position in GameContent.classes, and the class must have a
            // level with LevelMetadataID 1 or lm is null and the next lines throw.
            ClassMetadata c = GameContent.classes[index];
            LevelMetadata lm = GameContent.classes[index].levels.Find(l => l.LevelMetadataID == 1);
            int MaxHP = Dice.ResolveDice(lm.MaxHP);
            int Lvl = lm.LevelMetadataID;
            int gold = Convert.ToInt32(Dice.ResolveDice(c.Gold));
            // New heroes start at level 1 with 0 XP and without the DungeonMaster flag.
            SetupPlayer(index, name, color, MaxHP, Lvl, 0, gold, false);
        }

        /// <summary>
        /// The index picks a position in GameContent.classes while ClassID is taken from
        /// ClassMetadataID; loaders pass a stored ClassID as the index, and LevelUp, LevelName and
        /// ClassName index by ClassID, so each class's list position must equal its id.
        /// </summary>
        private void SetupPlayer(int index, string name, int color, int maxHP, int level, int xp, int gold, bool dm)
        {
            Name = name;
            Alive = true;
            AmuletIDCast = -1;
            Level = level;
            ClassMetadata c = GameContent.classes[index];
            // The class must define the requested level or lm is null and reading NextLevelXP
            // below throws.
            LevelMetadata lm = GameContent.classes[index].levels.Find(l => l.LevelMetadataID == Level);
            ClassID = c.ClassMetadataID;
            board.graphicMetadata.Size = new Pair<int, int>(c.boardMetadata.Size);
            board.graphicMetadata.Speed = c.boardMetadata.Speed;
            board.graphicMetadata.BitmapPosition = new Pair<int, int>(c.boardMetadata.BitmapPosition.X, c.boardMetadata.BitmapPosition.Y);
            board.graphicMetadata.Directional = c.boardMetadata.Directional;
            board.graphicMetadata.Animated = c.boardMetadata.Animated;
            board.graphicMetadata.Frames = c.boardMetadata.Frames;
            board.graphicMetadata.Color = color;
            board.Type = BoardElementType.Player;
            // MaxHP must be set before HP because the setter clamps to the maximum; MaxMP is tied
            // to MaxHP, so a hero with 14 max HP also gets 14 max MP, and both start full.
            MaxHP = maxHP;
            HP = MaxHP;
            MaxMP = MaxHP;
            MP = MaxMP;
            XP = xp;
            Gold = gold;
            NextLevelXP = lm.NextLevelXP;
            BaseAttack = GameContent.classes[index].BaseAttack;
            BaseDefense = GameContent.classes[index].BaseDefense;
            Attack = BaseAttack;
            Defense = BaseDefense;
            this.DungeonMaster = dm;
            // Clears the inventory and the spells, then the hero knows the spells of every level
            // up to this one, once each, also when the same player is set up again.
            inventory.Clear();
            this.magics.Clear();
            this.magics.AddRange(GameContent.magics.FindAll(m => m.ClassID == ClassID && m.LevelID <= Level));
        }
        #region Continue Existing Game
        internal void SetupLoadPlayer(Tuple<PlayerData, List<PlayerInventoryData>> pd)
        {
            SetupPlayer(pd.Item1.ClassID, pd.Item1.Name, pd.Item1.Color, pd.Item1.MaxHP, pd.Item1.Level, pd.Item1.XP,
                pd.Item1.Gold, pd.Item1.DungeonMaster);
            ID = pd.Item1.ID;
            // SetupPlayer leaves HP at MaxHP, so the stored HP is restored afterwards and then
            // clamped by the setter.
            HP = pd.Item1.HP;
            foreach (PlayerInventoryData item in pd.Item2)
            {
                UnpackItem(item.ItemID);
            }
            // Sorting uses Item's CompareTo; CheckEquip runs only after every item has been
            // rebuilt, so the best gear can be chosen from the whole inventory.
            inventory.Sort();
            CheckEquip();

        }
        internal void SetupContinueGame(PlayerBackupData pd, List<PlayerInventoryBackupData> pid)
        {
            // Unlike SetupLoadPlayer, no stored HP is applied, so this path leaves HP at MaxHP.
            SetupPlayer(pd.ClassID, pd.Name, pd.Color, pd.MaxHP, pd.Level, pd.XP, pd.Gold, pd.DungeonMaster);
            ID = pd.ID;
            foreach (PlayerInventoryBackupData item in pid)
            {
                UnpackItem(item.ItemID);
            }
            inventory.Sort();
            CheckEquip();
        }
        private void UnpackItem(int itemID)
        {
            // The item type comes from GameContent.dItemsMetadata by id, so the id must be present
            // there; each item is rebuilt at a default board position.
            switch (ItemType.GetItemType((eItem)itemID))
            {
                case eItemType.Potion:
                    inventory.Add(ItemFactory.GeneratePotion(itemID, new Pair<int, int>()));
                    break;
                case eItemType.Amulet:
                    inventory.Add(ItemFactory.GenerateAmulet(itemID, new Pair<int, int>()));
                    break;
                case eItemType.Weapon:
                    inventory.Add(ItemFactory.GenerateWeapon(itemID, new Pair<int, int>()));
                    break;
                case eItemType.Armor:
                    inventory.Add(ItemFactory.GenerateArmor(itemID, new Pair<int, int>()));
                    break;
                case eItemType.Shield:
                    inventory.Add(ItemFactory.GenerateShield(itemID, new Pair<int, int>()));
                    break;
                case eItemType.Missle:
                    // Missiles are rebuilt with the weapon factory.
                    inventory.Add(ItemFactory.GenerateWeapon(itemID, new Pair<int, int>()));
                    break;
                default:
                    inventory.Add(ItemFactory.GenerateItemBase(itemID, new Pair<int, int>()));
                    break;
            }
        }
        #endregion Setup Player and Continue an Existing Game
        /// <summary>
        /// Returns false when a level was gained and true when none was, either because ClassID is
        /// past the class list or because the class has no next level. From level 3 it looks up
        /// level 4; if found, Level becomes 4, MaxHP grows by a dice roll, MaxMP follows MaxHP, HP
        /// is refilled and only spells with LevelID 4 are added. MP is raised only through its new
        /// cap, not refilled.
        /// </summary>
        public bool LevelUp()
        {
            if (ClassID < GameContent.classes.Count)
            {
                int NextLevel = Level + 1;
                LevelMetadata lm = GameContent.classes[ClassID].levels.Find(l => l.LevelMetadataID == NextLevel);
                if (lm != null)
                {
                    Level++;
                    MaxHP += Dice.ResolveDice(lm.MaxHP);
                    MaxMP = MaxHP;
                    HP = MaxHP;
                    NextLevelXP = lm.NextLevelXP;
                    this.magics.AddRange(GameContent.magics.FindAll(m => m.ClassID == ClassID && m.LevelID == Level));
                    return false;
                }
            }
            return true;
        }

        public bool Hit(Openable o)
        {
            bool canWearDown = true;
            // A key lock can be worn down only while the inventory holds an item whose ID equals
            // LockID; other openables can always be hit.
            if (o.type == OpenableType.KeyLock)
            {
                canWearDown = inventory.Exists(l => l.ID == o.LockID);
            }
            // A hit counts only when the d12 roll is above 11.
            if (canWearDown && Dice.d12() > (12-1)) o.hits--;
            // True only when hits is exactly zero after this attempt.
            return o.hits == 0;
        }


        /// <summary>
        /// Rebuilds the equipped set from equipItems and recomputes Attack and Defense from the
        /// base values each time, so repeated calls do not stack bonuses. For example, base attack
        /// 2 with a weapon of Attack 3 gives 5, and base defense 1 with armor 4, shield 2 and a
        /// MoveBag in the items gives 1+4+2-3 = 4.
        /// </summary>
        public void CheckEquip()
        {
            equip.Reset(equipItems);
            Attack = BaseAttack;
            Defense = BaseDefense;

            if (equip.RightHand != null)
                Attack += equip.RightHand.Attack;

            if (equip.Body != null)
                Defense += equip.Body.Defense;

            if (equip.LeftHand != null)
                Defense += equip.LeftHand.Defense;

            if(items.Exists(l=>l.ID == (int)eItem.MoveBag))
                Defense -= 3;
        }

        public string LevelName
        {
            get
            {
                // The current level must exist in the class's list, or Find returns null and
                // reading Name throws.
                return GameContent.classes[ClassID].levels.Find(l => l.LevelMetadataID == Level).Name;
            }
        }
        public string ClassName
        {
            get
            {
                return GameContent.classes[ClassID].Name;
            }
        }
        public bool InMovement
        {
            get
            {
                // True only for the four directional arrows; Idle covers the idle variants.
                return Arrow == Movement.Down || Arrow == Movement.Left || Arrow == Movement.Right || Arrow == Movement.Up;
            }
        }
        public bool Idle
        {
            get
            {
                return Arrow == Movement.Idle || Arrow == Movement.IdleDown || Arrow == Movement.IdleLeft ||
                    Arrow == Movement.IdleRight || Arrow == Movement.IdleUp;
            }
        }

        /// <summary>
        /// Heals one HP per gold, limited by the missing HP and by the gold held: with 5 gold,
        /// MaxHP 20 and HP 12, it spends 5 and HP becomes 17.
        /// </summary>
        public void Heal()
        {
            int mhp = Math.Min(this.Gold, MaxHP - HP);
            Gold -= mhp;
            HP += mhp;
        }
        public void Sell(int index)
        {
            // This index is into the whole inventory, keys included, unlike UseItem and DropItem.
            Item item = inventory[index];    
            Sell(item);
        }
        private void Sell(Item item)
        {
        }
        public Item Buy(int index, Shop shop)
        {
            // The price is the shop's listed Value at this index; with too little gold nothing is
            // charged and null is returned. The bought item is returned to the caller and is not
            // added to this player's inventory here.
            if (Gold >= shop.inventory[index].Value)
            {
                Gold -= shop.inventory[index].Value;
                return shop.GenerateMerchandise(shop.GetItemID(index));
            }
            return null;
        }

        public void UseItem(int index)
        {
            // The index is into usableItems; usable types other than potions and amulets do
            // nothing.
            switch ((eItemType)usableItems[index].itemType.ItemTypeID)
            {
                case eItemType.Potion:
                    UsePotion(index);
                    break;
                case eItemType.Amulet: 
                    UseAmulet(index); 
                    break;
            }
        }
        public void UseAmulet(Item item)
        {
            Amulet a = (Amulet)item;
            // Uses is only read here; an amulet with fewer than one use is removed, yet its ID
            // still replaces the -1 that SetupPlayer stores in AmuletIDCast.
            if (a.Uses < 1)
                inventory.Remove(item);
            AmuletIDCast = a.ID;
        }
        private void UsePotion(int index)
        {
            Potion p = (Potion)usableItems[index];
            // The HP and MP setters cap the gain: with MaxHP 20 and HP 15, a life potion of 10
            // points leaves HP at 20. WhiteLifePotion raises MaxHP without changing HP.
            switch ((eItem)p.ID)
            {
                case eItem.GreenLifePotion:
                    HP += p.Points;
                    break;
                case eItem.BlueLifePotion:
                    HP += p.Points;
                    break;
                case eItem.CyanLifePotion:
                    HP += p.Points;
                    break;
                case eItem.RedMagicPotion:
                    MP += p.Points;
                    break;
                case eItem.YellowMagicPotion:
                    MP += p.Points;
                    break;
                case eItem.PurpleMagicPotion:
                    MP += p.Points;
                    break;
                case eItem.WhiteLifePotion:
                    MaxHP += p.Points;
                    break;
            }
            // The effects above do not change inventory, so usableItems[index] still finds the
            // same potion. Item does not override Equals, so Remove matches that exact instance.
            inventory.Remove(usableItems[index]);
        }
        public void UseAmulet(int index)
        {
            UseAmulet(usableItems[index]);
        }

        public Item DropItem(int index)
        {
            // The drop position is read from the player's board before the item leaves the
            // inventory, and the item's own board is moved there.
            Pair<int, int> dropPosition = board.dropPosition;
            Item item = items[index];
            inventory.Remove(item);
            item.board.SetWorldAndMapPosition(dropPosition);
            // Only the Equip slots are rebuilt here; Attack and Defense keep their old values
            // until CheckEquip runs.
            if (item.itemType.IsEquip)
                equip.Reset(equipItems);
            return item;
        }

        public object Clone()
        {
            // Shallow copy: the clone shares inventory, equip, magics, quest status and board with
            // the original.
            return MemberwiseClone();
        }
    }
}
