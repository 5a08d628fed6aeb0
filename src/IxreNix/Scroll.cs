/*
 * An Item subtype that adds no state of its own.
 */
namespace IxreNix
{
    public class Scroll : Item
    {
        public Scroll()
        {

        }
    }
}
