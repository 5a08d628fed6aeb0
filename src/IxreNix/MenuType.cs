/*
 * Seven menu kinds with implicit values, start at 0 through delete at 6.
 */
namespace IxreNix
{
    public enum MenuType
    {
        start,
        combat,
        item,
        world,
        shop,
        classe,
        delete
    }
}
