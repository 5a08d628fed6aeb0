/*
 * An Item subtype with an Attack bonus and a damage string; Equip keeps the highest Attack and
 * CheckEquip adds it to the player's attack.
 */
namespace IxreNix
{
    public class Weapon : Item
    {
        #region Properties
        public int Attack { get; set; }
        public string Damage { get; set; }
        #endregion Properties

        #region Constructors
        public Weapon() : base()
        {
            Attack = 0;
            Damage = "1";
        }
        /// <summary>
        /// Calls base() rather than the parameterless Weapon constructor, so Attack is 0 and Damage
        /// is null rather than "1" until set.
        /// </summary>
        public Weapon(Item i) : base()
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
