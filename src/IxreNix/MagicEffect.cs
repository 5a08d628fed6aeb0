/*
 * Seven effect kinds numbered 0 to 6. None comes last at 6, so an unset field of this type reads
 * as HP, not None.
 */
namespace IxreNix
{
    public enum MagicEffect
    {
        HP,
        MP,
        MaxHP,
        AC,
        Gold,
        Item,
        None
    }
}
