/*
 * Something opened by hitting it: a hit counter, lock id, type, and its own board element.
 */
namespace IxreNix
{
    public class Openable
    {
        public int hits;
        public int LockID { get; set; }
        public OpenableType type;
        public BoardElementMobile board;

        public Openable(OpenableType type)
        {
            this.type = type;
            board = new BoardElementMobile();
        }
    }
}
