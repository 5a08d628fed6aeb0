/*
 * An Item subtype with Points and an Effect; the copying constructor takes only the Item fields,
 * leaving both at defaults.
 */
namespace IxreNix
{
    public class Ring : Item
    {
        public int Points { get; set; }
        public MagicEffect Effect { get; set; }
        public Ring():base()
        {
        }
        public Ring(Item i):base()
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
