/*
 * Base for every inventory item, giving each instance a Uid and its own board element. CompareTo
 * gives the order List.Sort uses for the player's inventory: a weight per item type plus a smaller
 * rank per specific item. Clone makes a shallow copy.
 */
using System;

namespace IxreNix
{
    public class Item :IComparable<Item>, ICloneable
    {
        #region Properties
        public string Uid { get; set; }
        public int ID { get; set; }
        public string Name { get; set; }
        public ItemType itemType { get; set; }
        public int Value { get; set; }
        #endregion Properties

        /// <summary>
        /// Each item gets its own board element, which DropItem moves to the drop position.
        /// </summary>
        public BoardElement board = new BoardElement();

        public Item()
        {
            // Format "N" gives 32 hex digits without hyphens, and every new instance gets a fresh
            // one.
            Uid = Guid.NewGuid().ToString("N");
        }

        /// <summary>
        /// Explicit interface implementation, reached by List&lt;Item&gt;.Sort through the default
        /// comparer. Ascending order puts amulets first (-110), then potions (-100), rings (-90),
        /// shields (-80), armor (-70), missiles (-60), weapons (-40), and other types at 0. Within
        /// a type the more negative item rank sorts earlier: PurpleAmulet weighs -110-6 = -116 and
        /// comes before GreenAmulet at -111. With the ranks shown, no type's band overlaps
        /// another's. Both items need a non-null itemType.
        /// </summary>
        int IComparable<Item>.CompareTo(Item other)
        {
            if (other == null)
                return 1;

            int otherWeight = ItemTypeValue(other) + ItemValue(other);
            return ItemTypeValue(this) + ItemValue(this) - otherWeight;
        }

        private int ItemTypeValue(Item item)
        {
            switch((eItemType)item.itemType.ItemTypeID)
            {
                case eItemType.Amulet:
                    return -100 -10;
                case eItemType.Potion:
                    return -100;
                case eItemType.Ring:
                    return -90;
                case eItemType.Shield:
                    return -90 +10;
                case eItemType.Armor:
                    return -90 +20;
                case eItemType.Missle:
                    return -90 +30;
                case eItemType.Weapon:
                    return -90 +50;
                default:
                    return 0;
            }
        }
        private int ItemValue(Item item)
        {
            switch ((eItem)item.ID)
            {
                case eItem.GreenRing: return -1;
                case eItem.BlueRing: return -2;
                case eItem.CyanRing: return -3;
                case eItem.RedRing: return -4;
                case eItem.PurpleRing: return -5;
                case eItem.ElisRing: return -6;
                case eItem.GreenAmulet: return -1;
                case eItem.BlueAmulet: return -2;
                case eItem.CyanAmulet: return -3;
                case eItem.RedAmulet: return -4;
                case eItem.YellowAmulet: return -5;
                case eItem.PurpleAmulet: return -6;
                case eItem.Staff: return -1;
                case eItem.Staff1:  return -2;
                case eItem.Dagger: return -3;
                case eItem.Dagger1: return -4;
                case eItem.Mace: return -5;
                case eItem.Mace1: return -6;
                case eItem.ShortSword: return -7;
                case eItem.ShortSword1: return -8;
                case eItem.GreatMace: return -9;
                case eItem.GreatMace1: return -10;
                case eItem.BattleAxe: return -11;
                case eItem.BattleAxe1: return -12;
                case eItem.LongSword: return -13;
                case eItem.LongSword1: return -14;
                case eItem.BroadSword: return -15;
                case eItem.BroadSword1: return -16;
                case eItem.Robe: return -1;
                case eItem.Robe1: return -2;
                case eItem.SmallArmor: return -3;
                case eItem.SmallArmor1: return -4;
                case eItem.MediumArmor: return -5;
                case eItem.MediumArmor1: return -6;
                case eItem.GreatArmor: return -7;
                case eItem.GreatArmor1: return -8;
                case eItem.SmallShield: return -1;
                case eItem.SmallShield1: return -2;
                case eItem.MediumShield: return -3;
                case eItem.MediumShield1: return -4;
                case eItem.GreatShield: return -5;
                case eItem.GreatShield1: return -6;
                case eItem.Bow: return -1;
                case eItem.Bow1: return -2;
                case eItem.GreenLifePotion: return -1;
                case eItem.BlueLifePotion: return -2;
                case eItem.CyanLifePotion: return -3;
                case eItem.RedMagicPotion: return -4;
                case eItem.YellowMagicPotion: return -5;
                case eItem.PurpleMagicPotion: return -6;
                case eItem.WhiteLifePotion: return -7;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// MemberwiseClone is shallow: the copy shares board and itemType with the original and
        /// keeps the same Uid.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
