/*
 * An Item subtype that adds a use counter; its second constructor copies identity, type, name,
 * value and board from another item.
 */
namespace IxreNix
{
    public class Amulet : Item
    {
        public int Uses { get; set; }

        public Amulet()
        {

        }
        public Amulet(Item i)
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
