/*
 * Declares one contract: an implementer supplies a parameterless StartMap that returns nothing.
 */
namespace IxreNix
{
    public interface IStartMap
    {
        void StartMap();
    }
}
