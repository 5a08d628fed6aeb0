/*
 * Holds the pieces a player has equipped, both as typed fields and as a four-slot allEquip list
 * indexed by eEquip. Reset rebuilds everything from a list of items, keeping the strongest armor,
 * weapon and shield found, while Unset empties the slot for one item's type. Player.CheckEquip
 * calls Reset and then reads Body, RightHand and LeftHand to compute attack and defense.
 */
using System.Collections.Generic;

namespace IxreNix
{
    public class Equip
    {
        public Helmet Head;
        public Armor Body;
        public Weapon RightHand;
        public Shield LeftHand;
        public Ring[] Rings;
        public List<Item> allEquip;

        public Equip()
        {
            SetupEquip();
        }

        private void SetupEquip()
        {
            allEquip = new List<Item>();
            // Four null placeholders give Set and Unset slots to write into by eEquip index, since
            // List assignment by index needs the element to exist.
            for (int c = 0; c < 4; c++)
            {
                allEquip.Add(null);
            }

            Head = null;
            Body = null;
            RightHand = null;
            LeftHand = null;
        }

        public void Reset(List<Item> items)
        {
            // SetupEquip creates a new allEquip list, so a reference to the old list is left
            // untouched.
            SetupEquip();
            foreach (Item item in items)
            {
                Set(item);
            }
        }

        private void Set(Item item)
        {
            // Each case casts by type id, so the item's runtime class must match its ItemTypeID or
            // the cast throws; other item types are ignored.
            switch ((eItemType)item.itemType.ItemTypeID)
            {
                case eItemType.Armor:
                    // Armor replaces the current body piece only when its Defense is higher, so
                    // the strongest armor ends up equipped; ties keep the earlier one.
                    if (Body == null || Body.Defense < ((Armor)item).Defense)
                        allEquip[(int)eEquip.Body] = Body = (Armor)item;
                    break;
                case eItemType.Weapon:
                    // Higher Attack wins and a tie keeps the weapon seen first.
                    if (RightHand == null || RightHand.Attack < ((Weapon)item).Attack)
                        allEquip[(int)eEquip.RightHand] = RightHand = (Weapon)item;
                    break;
                case eItemType.Shield:
                    // As with armor, a shield replaces the current one only when its Defense is
                    // higher.
                    if (LeftHand == null || LeftHand.Defense < ((Shield)item).Defense)
                        allEquip[(int)eEquip.LeftHand] = LeftHand = (Shield)item;
                    break;
            }
        }
        public void Unset(Item item)
        {
            // The slot for the item's type is cleared whether or not this exact item is the one
            // equipped; types other than these three change nothing.
            eItemType itemType = (eItemType)item.itemType.ItemTypeID;
            switch (itemType)
            {
                case eItemType.Weapon:
                    allEquip[(int)eEquip.RightHand] = RightHand = null;
                    break;
                case eItemType.Armor:
                    allEquip[(int)eEquip.Body] = Body = null;
                    break;
                case eItemType.Shield:
                    allEquip[(int)eEquip.LeftHand] = LeftHand = null;
                    break;
                default:
                    break;
            }
        }
    }
}
