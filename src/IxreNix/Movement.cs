/*
 * Idle is 0, the moving directions take 1 to 4 and the idle facings 5 to 8. Each idle facing sits
 * four above its direction, as with Up 1 and IdleUp 5.
 */
namespace IxreNix
{
    public enum Movement
    {
        Idle,
        Up,
        Down,
        Left,
        Right,
        IdleUp,
        IdleDown,
        IdleLeft,
        IdleRight
    }
}
