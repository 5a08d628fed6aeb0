namespace IxreNix
{
    public class ItemType
    {
        public string Name {get; set;}
        public int ItemTypeID { get; set; }
        public bool IsUsable { get; set; }
        public bool IsEquip { get; set; }

        /// <summary>
        /// The numeric id, which GameContent matches to find an item type already loaded.
        /// </summary>
        public override string ToString()
        {
            return ItemTypeID.ToString();
        }

        /// <summary>
        /// Looks up the item's metadata by its enum value, which must be a valid key in
        /// dItemsMetadata.
        /// </summary>
        public static eItemType GetItemType(eItem item)
        {
            return (eItemType)GameContent.dItemsMetadata[((int)item)].ItemTypeID;
        }
    }
}
