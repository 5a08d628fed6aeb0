/*
 * A Character that adds an id and a name.
 */
namespace IxreNix
{
    public class NPC : Character
    {
        public int ID { get; set; }
        public string Name { get; set; }
    }
}
