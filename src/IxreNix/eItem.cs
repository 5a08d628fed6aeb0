/*
 * Gives every item an explicit number, from GreenKey at 1 to MoveBag at 60, with no gaps. Comments
 * group the values into keys, rings, amulets, weapons, armor, shields, ranged weapons, potions and
 * a carried item.
 */
namespace IxreNix
{
    /// <summary>
    /// No member is 0, so a default or unset eItem matches no named item. Because every value is
    /// written out, reordering members keeps their numbers, but each new member needs an unused
    /// value.
    /// </summary>
    public enum eItem
    {
         //key
        GreenKey = 1,
        BlueKey = 2,
        CyanKey = 3,
        RedKey = 4,
        YellowKey = 5,
        PurpleKey = 6,
        WhiteKey = 7,
        //ring
        GreenRing = 8,
        BlueRing = 9,
        CyanRing = 10,
        RedRing = 11,
        PurpleRing = 12,
        ElisRing = 13,
        /// <summary>
        /// Gold is 14, the last value before the amulets, which start at 15.
        /// </summary>
        Gold = 14,
        //amulet
        GreenAmulet = 15,
        BlueAmulet = 16,
        CyanAmulet = 17,
        RedAmulet = 18,
        YellowAmulet = 19,
        PurpleAmulet = 20,

        //Weapon
        //Magic
        Staff = 21,
        /// <summary>
        /// Each base item and its 1-suffixed variant take consecutive values, base first, as Staff
        /// 21 and Staff1 22. The pattern holds through Bow 51 and Bow1 52.
        /// </summary>
        Staff1 = 22,
        //melee
        Dagger = 23,
        Dagger1 = 24,
        Mace = 25,
        Mace1 = 26,
        ShortSword = 27,
        ShortSword1 = 28,
        GreatMace = 29,
        GreatMace1 = 30,
        BattleAxe = 31,
        BattleAxe1 = 32,
        LongSword = 33,
        LongSword1 = 34,
        BroadSword = 35,
        BroadSword1 = 36,

        //Armor
        Robe = 37,
        Robe1 = 38,
        SmallArmor = 39,
        SmallArmor1 = 40,
        MediumArmor = 41,
        MediumArmor1 = 42,
        GreatArmor = 43,
        GreatArmor1 = 44,

        SmallShield = 45,
        SmallShield1 = 46,
        MediumShield = 47,
        MediumShield1 = 48,
        GreatShield = 49,
        GreatShield1 = 50,

        //ranged
        Bow = 51,
        Bow1 = 52,

        //potions
        GreenLifePotion = 53,
        BlueLifePotion = 54,
        CyanLifePotion = 55,
        RedMagicPotion = 56,
        YellowMagicPotion = 57,
        PurpleMagicPotion = 58,
        /// <summary>
        /// WhiteLifePotion ends the potions at 59, after the magic potions at 56 to 58.
        /// </summary>
        WhiteLifePotion = 59,

        //carried
        MoveBag = 60

    }
}
