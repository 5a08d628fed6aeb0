namespace IxreNix
{
    /// <summary>
    /// A mobile element's state as the screens test it; Stop is the value of Movement.Idle.
    /// </summary>
    public enum MoveStatus
    {
        Stop = (int)Movement.Idle
    }
}
