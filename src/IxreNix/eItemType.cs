/*
 * Eleven item categories with implicit values, Gold at 0 through Missle at 10.
 */
namespace IxreNix
{
    public enum eItemType
    {
        Gold,
        Potion,
        Artifact,
        Scroll,
        Amulet,
        Key,
        Ring,
        Weapon,
        Armor,
        Shield,
        Missle
    }
}
