/*
 * Four target scopes numbered from zero: Enemy 0, Enemies 1, Player 2, Party 3.
 */
namespace IxreNix
{
    public enum Target
    {
        Enemy,
        Enemies,
        Player,
        Party
    }
}
