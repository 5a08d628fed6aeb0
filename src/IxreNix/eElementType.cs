/*
 * Has no access modifier, so it is internal to its assembly. Enemy, Openable and Item are 0, 1 and
 * 2 here, unlike the same names in BoardElementType.
 */
namespace IxreNix
{
    enum eElementType
    {
        Enemy,
        Openable,
        Item
    }
}
