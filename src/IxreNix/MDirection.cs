namespace IxreNix
{
    /// <summary>
    /// Index into a board element's Surroundings: Front is the first element found beside it.
    /// </summary>
    public enum MDirection
    {
        Front
    }
}
