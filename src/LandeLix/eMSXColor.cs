/*
 * Seventeen colors with implicit values, transparent at 0 through darkgray at 16. A color's value
 * is its position in this list, so reordering changes every later color.
 */
namespace LandeLix
{
    public enum eMSXColor
    {
        transparent,
        black,
        mediumgreen,
        lightgreen,
        darkblue,
        lightblue,
        darkred,
        cyan,
        mediumred,
        lightred,
        darkyellow,
        lightyellow,
        darkgreen,
        magenta,
        gray,
        white,
        darkgray
    }
}
