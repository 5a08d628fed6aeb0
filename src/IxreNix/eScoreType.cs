/*
 * Three score kinds numbered from zero: Gold 0, XP 1, Damage 2.
 */
namespace IxreNix
{
    public enum eScoreType
    {
        Gold,
        XP,
        Damage
    }
}
