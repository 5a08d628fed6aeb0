namespace IxreNix
{
    /// <summary>
    /// A menu's answer: the index of the entry picked, in the menus' order, or -1 while nothing is
    /// picked.
    /// </summary>
    public enum GameMenuStatus
    {
        Cancel = -1,
        Back = -1,
        No = 0,
        Yes = 1,
        Two = 2,
        Character = 3,
        Three = 4
    }
}
