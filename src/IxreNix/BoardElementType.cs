/*
 * Six kinds of board element with implicit values, Player at 0 through Item at 5.
 */
namespace IxreNix
{
    public enum BoardElementType
    {
        Player,
        Enemy,
        Boss,
        NPC,
        Openable,
        Item
    }
}
