/*
 * Overlay kinds with implicit values in declaration order: 26 members, from info at 0 to udefined8
 * at 25.
 */
namespace IxreNix
{
    public enum OverlayType
    {
        info,
        attack,
        door,
        magic,
        chest,
        buy,
        settings,
        heal,
        left,
        right,
        check,
        cancel,
        down,
        data,
        use,
        drop,
        udefined1,
        udefined2,
        /// <summary>
        /// GreenAmulet is 18 and GreenPotion is 19, so adding or removing any earlier member
        /// changes both values.
        /// </summary>
        GreenAmulet,
        GreenPotion,
        udefined3,
        udefined4,
        udefined5,
        udefined6,
        udefined7,
        udefined8
    }
}
