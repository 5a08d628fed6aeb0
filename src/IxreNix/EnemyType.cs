/*
 * Pairs an enemy type id with a name; ToString yields the id.
 */
namespace IxreNix
{
    public class EnemyType
    {
        public int EnemyTypeID { get; set; }
        public string Name { get; set; }
        public override string ToString()
        {
            return EnemyTypeID.ToString();
        }
    }
}
