/*
 * Four screen corners numbered from zero: TopLeft 0, TopRight 1, BottomLeft 2, BottomRight 3.
 */
namespace IxreNix
{
    public enum OverlayPosition
    {
        TopLeft,
        TopRight,
        BottomLeft,
        BottomRight
    }
}
