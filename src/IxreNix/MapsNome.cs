namespace IxreNix
{
    /// <summary>
    /// Map numbers that name no map file: the generated room and shop, and the place bosses wait
    /// until a quest puts them on a map.
    /// </summary>
    public enum MapsNome
    {
        MapBoss = -4,
        Shop = -3,
        Room = -2
    }
}
