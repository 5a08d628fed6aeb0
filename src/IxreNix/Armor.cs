/*
 * An Item subtype carrying a Defense value, which Equip compares to pick the body piece and Player
 * adds to its defense.
 */
namespace IxreNix
{
    public class Armor : Item
    {
        #region Properties
        public int Defense { get; set; }
        #endregion Properties

        #region Constructors
        public Armor() : base()
        {
        }
        /// <summary>
        /// Copies only the Item fields, so Defense starts at 0 and must be set by the caller.
        /// </summary>
        public Armor(Item i) : base()
        {
            this.board = i.board;
            this.ID = i.ID;
            this.itemType = i.itemType;
            this.Name = i.Name;
            this.Value = i.Value;
            this.Uid = i.Uid;
        }
        #endregion Constructors
    }
}
