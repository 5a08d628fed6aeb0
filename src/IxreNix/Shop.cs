using System;
using System.Collections.Generic;

namespace IxreNix
{
    /// <summary>
    /// The shop's goods: one of each potion, weapon, armor and shield in the content, priced at 10
    /// gold a point of their strength (a weapon's Attack, an armor's or shield's Defense, a
    /// potion's Points). The shop is made before the content loads, so the goods are laid out the
    /// first time they are asked for.
    /// </summary>
    public class Shop
    {
        public const int PricePerPoint = 10;
        private static readonly eItemType[] goodsTypes = { eItemType.Potion, eItemType.Weapon, eItemType.Armor, eItemType.Shield };
        /// <summary>
        /// The floor in front of the counter (row 8), just below the showcase drawn over it (rows 8
        /// to 11), where bought goods are laid down, out of the two tiles round the exit (15,18)
        /// within which a tap goes to the exit.
        /// </summary>
        private static readonly Pair<int, int> counter = new Pair<int, int>(15, 12);
        private List<Item> goods;

        public List<Item> inventory
        {
            get
            {
                if (goods == null)
                {
                    goods = new List<Item>();
                    foreach (ItemMetadata metadata in GameContent.itemsMetadata)
                    {
                        if (Array.IndexOf(goodsTypes, (eItemType)metadata.ItemTypeID) < 0)
                            continue;
                        Item item = GenerateMerchandise(metadata.ItemMetadataID);
                        item.Value = PricePerPoint * Strength(item);
                        goods.Add(item);
                    }
                    goods.Sort();
                }
                return goods;
            }
        }

        public int GetItemID(int index)
        {
            return inventory[index].ID;
        }

        /// <summary>
        /// A new item of the given id, lying on the shop floor in front of the counter.
        /// </summary>
        public Item GenerateMerchandise(int itemID)
        {
            Item item = ItemFactory.GenerateItemFromBackup(counter, (eItem)itemID, ItemType.GetItemType((eItem)itemID));
            item.board.Map = (int)MapsNome.Shop;
            return item;
        }

        private static int Strength(Item item)
        {
            if (item is Weapon)
                return ((Weapon)item).Attack;
            if (item is Armor)
                return ((Armor)item).Defense;
            if (item is Shield)
                return ((Shield)item).Defense;
            return ((Potion)item).Points;
        }
    }
}
