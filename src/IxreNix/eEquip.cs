namespace IxreNix
{
    /// <summary>
    /// Equipment slots, as indices into Equip.allEquip.
    /// </summary>
    public enum eEquip
    {
        Head,
        Body,
        RightHand,
        LeftHand
    }
}
