/*
 * Four levels with implicit values, from stopped at 0 to wise at 3.
 */
namespace IxreNix
{
    public enum Inteligence
    {
        stopped,
        cretin,
        smart,
        wise
    }
}
