/*
 * An Item subtype carrying Defense, which Equip compares to choose the left-hand piece and
 * Player.CheckEquip adds to defense.
 */
namespace IxreNix
{
    public class Shield : Item
    {
        #region Properties
        public int Defense { get; set; }
        #endregion Properties

        public Shield() : base()
        {

        }
        /// <summary>
        /// Copies only the Item fields, so Defense starts at 0.
        /// </summary>
        public Shield(Item i) : base()
        {
            this.board = i.board;
            this.ID = i.ID;
            this.itemType = i.itemType;
            this.Name = i.Name;
            this.Value = i.Value;
            this.Uid = i.Uid;
        }
    }
}
