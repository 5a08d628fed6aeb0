namespace IxreNix
{
    /// <summary>
    /// Backup row of a location: a map and a position on it, keyed by the hero's ID.
    /// </summary>
    public class LocationBackup : ElementBackupData
    {
    }
}
