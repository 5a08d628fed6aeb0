/*
 * Four openable kinds numbered from zero, Door at 0 through KeyLock at 3.
 */
namespace IxreNix
{
    public enum OpenableType
    {
        Door,
        Wall,
        Chest,
        KeyLock
    }
}
