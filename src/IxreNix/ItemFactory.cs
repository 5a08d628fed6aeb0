/*
 * Builds inventory and map items from item metadata IDs. GenerateItemFromBackup picks a generator
 * by item type. Every generator starts from GenerateItemBase, which copies the metadata name, the
 * item type and the board graphic and places the item at the given position. The typed generators
 * then wrap that base in a subclass and parse its stats from the metadata's Attributes strings.
 * GameContent must already hold the item metadata and item types.
 */
using System;

namespace IxreNix
{
    //para gerar os items desde a origem
   public static class ItemFactory
    {
        /// <summary>
        /// Saved items carry only an ID, so the position is a freshly constructed Pair and the type
        /// comes from ItemType.GetItemType.
        /// </summary>
        public static Item GenerateItemFromSaveFile(int id)
        {
            return GenerateItemFromBackup(new Pair<int, int>(), (eItem)id, ItemType.GetItemType((eItem)id));
        }

        public static Item GenerateItemFromBackup(Pair<int, int> p, eItem item, eItemType type)
        {
            // Missle, and any type without its own case, produces a plain base item with no extra
            // stats.
            switch (type)
            {
                case eItemType.Potion:
                    return GeneratePotion((int)item, p);
                case eItemType.Amulet:
                    return GenerateAmulet((int)item, p);
                case eItemType.Ring:
                    return GenerateRing((int)item, p);
                case eItemType.Weapon:
                    return GenerateWeapon((int)item, p);
                case eItemType.Armor:
                    return GenerateArmor((int)item, p);
                case eItemType.Shield:
                    return GenerateShield((int)item, p);
                case eItemType.Missle:
                    return GenerateItem((int)item, p);

                // Gold always uses the eItem.Gold ID with level 1 and no greed, whatever item
                // value was passed.
                case eItemType.Gold:
                    //14 GOLD ID
                    return GenerateGold(false, (int)eItem.Gold, 1, p);
                default:
                    return GenerateItem((int)item, p);
            }


            
        }

        public static Item GenerateGold(bool greed, int id, int level, Pair<int, int> pos)
        {
            ItemMetadata metadata = GameContent.itemsMetadata.Find(i => i.ItemMetadataID == id);
            Item it = GenerateItemBase(id, pos);
            // The amount is the first attribute's dice result times (level + 1), plus d4() minus
            // 2. For example, a roll of 7 at level 1 with d4() returning 3 gives 7 * 2 + 1 = 15,
            // and greed doubles that to 30.
            int gold = Dice.ResolveDice(metadata.Attributes[0]) * (level + 1) + (Dice.d4() - 2);
            if (greed) gold *= 2;
            // The name is the amount followed by the metadata name, and Value stores the same
            // amount.
            it.Name = String.Format("{0} {1}", gold, metadata.Name);
            it.Value = gold;

            return it;
        }

        public static Potion GeneratePotion(int id, Pair<int, int> pos)
        {
            Item it = GenerateItemBase(id, pos);
            ItemMetadata metadata = GameContent.itemsMetadata.Find(i => i.ItemMetadataID == id);
            Potion p = new Potion(it);
            // The first attribute is a dice expression rolled once at creation for Points. The
            // second is passed to Potion.TranslateEffect.
            p.Points = Dice.ResolveDice(metadata.Attributes[0]);
            p.Effect = Potion.TranslateEffect(metadata.Attributes[1]);
            return p;
        }

        public static Amulet GenerateAmulet(int id, Pair<int, int> pos)
        {
            Item it = GenerateItemBase(id, pos);
            ItemMetadata metadata = GameContent.itemsMetadata.Find(i => i.ItemMetadataID == id);
            Amulet p = new Amulet(it);
            // Every amulet starts with 5 uses.
            p.Uses = 5;
            return p;
        }

        /// <summary>
        /// The item type is found through the metadata's ItemTypeID. If no metadata matches id, imd
        /// is null and reading its fields throws.
        /// </summary>
        public static Item GenerateItemBase(int id, Pair<int, int> pos)
        {
            ItemMetadata imd = GameContent.itemsMetadata.Find(m => m.ItemMetadataID == id);
            Item i = new Item();
            i.ID = id;

            ItemType itemType = GameContent.itemTypes.Find(it1 => it1.ItemTypeID == imd.ItemTypeID);


            i.itemType = itemType;
            i.Name = imd.Name;
            i.board.graphicMetadata = imd.boardMetadata;
            i.board.SetWorldAndMapPosition(pos);
            return i;
        }

        public static Weapon GenerateWeapon(int id, Pair<int, int> pos)
        {
            Item it = GenerateItemBase(id, pos);
            ItemMetadata metadata = GameContent.itemsMetadata.Find(i => i.ItemMetadataID == id);
            // The first attribute must parse as an int for Attack. The second is stored as Damage
            // unchanged, as a string.
            return new Weapon(it) { Attack = Convert.ToInt32(metadata.Attributes[0]), Damage = metadata.Attributes[1] };
        }

        public static Shield GenerateShield(int id, Pair<int, int> pos)
        {
            Item it = GenerateItemBase(id, pos);
            ItemMetadata metadata = GameContent.itemsMetadata.Find(i => i.ItemMetadataID == id);
            // The first attribute must parse as an int.
            return new Shield(it) { Defense = Convert.ToInt32(metadata.Attributes[0]) };
        }

        public static Armor GenerateArmor(int id, Pair<int, int> pos)
        {
            Item it = GenerateItemBase(id, pos);
            ItemMetadata metadata = GameContent.itemsMetadata.Find(i => i.ItemMetadataID == id);
            // The first attribute must parse as an int, as for shields.
            return new Armor(it) { Defense = Convert.ToInt32(metadata.Attributes[0]) };
        }

        public static Ring GenerateRing(int id, Pair<int, int> pos)
        {
            Item it = GenerateItemBase(id, pos);
            ItemMetadata metadata = GameContent.itemsMetadata.Find(i => i.ItemMetadataID == id);
            Ring r = new Ring(it);
            // Rings reuse the potion effect translation on their first attribute.
            r.Effect = Potion.TranslateEffect(metadata.Attributes[0]);
            // Points are set only when a second attribute exists. Otherwise they stay at the Ring
            // default.
            if (metadata.Attributes.Count > 1)
                r.Points = Convert.ToInt32(metadata.Attributes[1]);
            return r;
        }

        public static Item GenerateItem(int id, Pair<int, int> pos)
        {
            return GenerateItemBase(id, pos);
        }
    }
}
