/*
 * Two effect kinds with implicit values: Damage is 0 and Heal is 1.
 */
namespace IxreNix
{
    public enum Effect
    {
        Damage,
        Heal
    }
}
