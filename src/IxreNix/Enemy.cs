/*
 * A Character with an enemy type id, a name, a damage string and a Move field.
 */
namespace IxreNix
{
    public class Enemy : Character
    {
        #region Properties
        public int EnemyTypeID;
        public Inteligence Move;
        public string Name { get; set; }
        public string Damage { get; set; }
        #endregion Properties
    }
}
