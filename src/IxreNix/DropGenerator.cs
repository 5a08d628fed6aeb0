/*
 * Picks what a defeated enemy leaves behind: usually gold, sometimes an equipment or potion item
 * drawn from a fixed ranking that reaches higher ranks at higher levels. GenerateDrop decides
 * between gold and an item from the rings the player carries. GenerateItem turns two d20 rolls and
 * the level into a rank, GetItemID maps the rank to an item, and GetItemType plus GetItem route it
 * to the matching ItemFactory method. The position pair is only passed through to the factory.
 */
namespace IxreNix
{
    public class DropGenerator
    {
        public Item GenerateDrop(Player player, int level, Pair<int, int> p)
        {

            // An item needs a d10 above this threshold: only a 10 while it is 9 (10%), and a 9 or
            // 10 once the CyanRing lowers it to 8 (20%).
            int minLevelToFindItem = 9;

            // The BlueRing flag is passed only to GenerateGold, as its lucky argument.
            bool lucky = player.items.Exists(l => l.ID == (int)eItem.BlueRing);

            bool merchant = player.items.Exists(l => l.ID == (int)eItem.CyanRing);

            if (merchant){ 
                minLevelToFindItem --;
            }

            if (Dice.d10() > minLevelToFindItem)
            {
                // The CyanRing flag is reused as GenerateItem's chance flag, which raises the
                // target depth.
                return GenerateItem(merchant, level, p);
            }

            // Falls through to gold whenever the d10 misses, with the level passed on to the
            // factory.
            return ItemFactory.GenerateGold(lucky, (int)eItem.Gold, level, p);
        }

        Item GenerateItem(bool chance, int level, Pair<int, int> p)
        {
            double chanceProbability = 0.25; //Each item probability
            // Product of two d20 rolls over 400, ranging from 1/400 to 1 and skewed toward low
            // values, so deep ranks need both dice high.
            double levelBranching = Dice.d20() * Dice.d20() / 400d;
            // Target depth is level + 1, plus 3 with the CyanRing.
            double whishedLevel = 1 * (level + 1);

            if (chance) whishedLevel += 3;

            double howDeepFindItem = levelBranching * whishedLevel;

            // Finds the smallest rank k with depth below k * 0.25, which is floor(4 * depth) + 1.
            // Example: level 2 without the ring and rolls 10 and 12 give 0.3 * 3 = 0.9, so k = 4,
            // a SmallShield. At level 0 without the ring the depth is at most 1, which limits
            // ranks to 1 through 5.
            int itemOrder = 1;
            // The loop checks ranks up to 44; if none matched, itemOrder ends at 45, which happens
            // when depth is 11 or more.
            while (itemOrder < 45)
            {
                // Strict comparison: a depth of exactly 1.0 is not below 1.0, so it yields rank 5,
                // not 4.
                if (howDeepFindItem < itemOrder * chanceProbability)
                {
                    break;
                }
                itemOrder++;
            }

            // itemOrder is always between 1 and 45 here.
            eItem item = GetItemID(itemOrder);
            eItemType it = GetItemType(item);

            return GetItem(level, p, item, it);
        }

        private Item GetItem(int level, Pair<int, int> p, eItem item, eItemType type)
        {
            // Potions, rings, weapons, armor and shields have their own factory calls; Missle and
            // every other type, such as keys or amulets, go to GenerateItem.
            switch (type)
            {
                case eItemType.Potion:
                    return ItemFactory.GeneratePotion((int)item, p);
                case eItemType.Ring:
                    return ItemFactory.GenerateRing((int)item, p);
                case eItemType.Weapon:
                    return ItemFactory.GenerateWeapon((int)item, p);
                case eItemType.Armor:
                    return ItemFactory.GenerateArmor((int)item, p);
                case eItemType.Shield:
                    return ItemFactory.GenerateShield((int)item, p);
                case eItemType.Missle:
                    return ItemFactory.GenerateItem((int)item, p);
                default:
                    return ItemFactory.GenerateItem((int)item, p);
            }
        }

        private eItem GetItemID(int itemOrder)
        {
            // Ranks are ordered as reached by rising depth; a potion listed at several ranks
            // (GreenLifePotion at 3, 8 and 9) covers more of the depth range.
            switch (itemOrder)
            {
                case 1: return eItem.Staff;
                case 2: return eItem.Robe;
                case 3: return eItem.GreenLifePotion;
                case 4: return eItem.SmallShield;
                case 5: return eItem.Dagger;
                case 6: return eItem.Staff1;
                case 7: return eItem.Robe1;
                case 8: return eItem.GreenLifePotion;
                case 9: return eItem.GreenLifePotion;
                case 10: return eItem.SmallArmor;
                case 11: return eItem.Dagger1;
                case 12: return eItem.SmallShield1;
                case 13: return eItem.Mace;
                case 14: return eItem.BlueLifePotion;
                case 15: return eItem.BlueLifePotion;
                case 16: return eItem.MediumShield;
                case 17: return eItem.Mace1;
                case 18: return eItem.GreenRing;
                case 19: return eItem.BlueLifePotion;
                case 20: return eItem.ShortSword;
                case 21: return eItem.SmallArmor1;
                case 22: return eItem.BlueRing;
                case 23: return eItem.ShortSword1;
                case 24: return eItem.CyanLifePotion;
                case 25: return eItem.CyanRing;
                case 26: return eItem.GreatMace;
                case 27: return eItem.MediumArmor;
                case 28: return eItem.MediumShield1;
                case 29: return eItem.GreatMace1;
                case 30: return eItem.MediumArmor1;
                case 31: return eItem.CyanLifePotion;
                case 32: return eItem.GreatShield;
                case 33: return eItem.BattleAxe;
                case 34: return eItem.RedRing;
                case 35: return eItem.BattleAxe1;
                case 36: return eItem.WhiteLifePotion;
                case 37: return eItem.GreatArmor;
                case 38: return eItem.LongSword;
                case 39: return eItem.GreatShield1;
                case 40: return eItem.LongSword1;
                case 41: return eItem.WhiteLifePotion;
                case 42: return eItem.BroadSword;
                case 43: return eItem.GreatArmor1;
                case 44: return eItem.BroadSword1;
                // Rank 45, reached only when the search loop runs out, picks one of six items with
                // a d6; a 6 gives BroadSword1.
                case 45:
                    switch (Dice.d6())
                    {
                        case 1: return eItem.BlueLifePotion;
                        case 2: return eItem.CyanLifePotion;
                        case 3: return eItem.WhiteLifePotion;
                        case 4: return eItem.GreatShield1;
                        case 5: return eItem.GreatArmor1;
                        default: return eItem.BroadSword1;
                    }
                // Any rank outside 1..45 falls back to Staff.
                default: return eItem.Staff;
            }
        }


        private eItemType GetItemType(eItem item)
        {
            // Only the returned type decides which factory builds the item; any item not listed
            // maps to Gold.
            switch (item)
            {
                case eItem.GreenKey: return eItemType.Key;
                case eItem.BlueKey: return eItemType.Key;
                case eItem.CyanKey: return eItemType.Key;
                case eItem.RedKey: return eItemType.Key;
                case eItem.YellowKey: return eItemType.Key;
                case eItem.PurpleKey: return eItemType.Key;
                case eItem.WhiteKey: return eItemType.Key;
                case eItem.GreenRing: return eItemType.Ring;
                case eItem.BlueRing: return eItemType.Ring;
                case eItem.CyanRing: return eItemType.Ring;
                case eItem.RedRing: return eItemType.Ring;
                case eItem.PurpleRing: return eItemType.Ring;
                case eItem.ElisRing: return eItemType.Ring;
                case eItem.Gold: return eItemType.Gold;
                case eItem.GreenAmulet: return eItemType.Amulet;
                case eItem.BlueAmulet: return eItemType.Amulet;
                case eItem.CyanAmulet: return eItemType.Amulet;
                case eItem.RedAmulet: return eItemType.Amulet;
                case eItem.YellowAmulet: return eItemType.Amulet;
                case eItem.PurpleAmulet: return eItemType.Amulet;
                case eItem.Staff: return eItemType.Weapon;
                case eItem.Staff1: return eItemType.Weapon;
                case eItem.Dagger: return eItemType.Weapon;
                case eItem.Dagger1: return eItemType.Weapon;
                case eItem.Mace: return eItemType.Weapon;
                case eItem.Mace1: return eItemType.Weapon;
                case eItem.ShortSword: return eItemType.Weapon;
                case eItem.ShortSword1: return eItemType.Weapon;
                case eItem.GreatMace: return eItemType.Weapon;
                case eItem.GreatMace1: return eItemType.Weapon;
                case eItem.BattleAxe: return eItemType.Weapon;
                case eItem.BattleAxe1: return eItemType.Weapon;
                case eItem.LongSword: return eItemType.Weapon;
                case eItem.LongSword1: return eItemType.Weapon;
                case eItem.BroadSword: return eItemType.Weapon;
                case eItem.BroadSword1: return eItemType.Weapon;
                case eItem.Robe: return eItemType.Armor;
                case eItem.Robe1: return eItemType.Armor;
                case eItem.SmallArmor: return eItemType.Armor;
                case eItem.SmallArmor1: return eItemType.Armor;
                case eItem.MediumArmor: return eItemType.Armor;
                case eItem.MediumArmor1: return eItemType.Armor;
                case eItem.GreatArmor: return eItemType.Armor;
                case eItem.GreatArmor1: return eItemType.Armor;
                case eItem.SmallShield: return eItemType.Shield;
                case eItem.SmallShield1: return eItemType.Shield;
                case eItem.MediumShield: return eItemType.Shield;
                case eItem.MediumShield1: return eItemType.Shield;
                case eItem.GreatShield: return eItemType.Shield;
                case eItem.GreatShield1: return eItemType.Shield;
                case eItem.Bow: return eItemType.Missle;
                case eItem.Bow1: return eItemType.Missle;
                case eItem.GreenLifePotion: return eItemType.Potion;
                case eItem.BlueLifePotion: return eItemType.Potion;
                case eItem.CyanLifePotion: return eItemType.Potion;
                case eItem.RedMagicPotion: return eItemType.Potion;
                case eItem.YellowMagicPotion: return eItemType.Potion;
                case eItem.PurpleMagicPotion: return eItemType.Potion;
                case eItem.WhiteLifePotion: return eItemType.Potion;
                default: return eItemType.Gold;
            }
        }
    }
}
