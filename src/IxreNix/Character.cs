/*
 * Shared combat and board state for fighters: hit and magic points clamped to their maximums,
 * attack, defense, level, class id, a mobile board element and a movement arrow. A new character
 * starts alive with its own BoardElementMobile, and InflictedDamage clears Alive once HP bottoms
 * out.
 */
namespace IxreNix
{
    public class Character
    {
        #region Properties
        public bool Alive { get; set; }
        public int MaxHP { get; set; }
        private int hp;
        public int HP { get => hp; set
            {
                // Clamps into 0..MaxHP, so MaxHP must be set first: with MaxHP 20, 25 stores 20
                // and -3 stores 0, while with MaxHP still 0 every value stores 0.
                if (value >= MaxHP)
                    hp = MaxHP;
                else
                    hp = value;

                if (value < 0)
                    hp = 0;
            } 
        }
        public int MaxMP { get; set; }
        private int mp;
        /// <summary>
        /// Same clamp as HP, bounded by MaxMP.
        /// </summary>
        public int MP { get => mp; set {
                if (value >= MaxMP)
                    mp = MaxMP;
                else
                    mp = value;

                if (value < 0)
                    mp = 0;
            } 
        }
        public int Defense { get; set; }
        public int Attack { get; set; }
        public int Level { get; set; }
        public int ClassID { get; set; }
        public BoardElementMobile board;
        public Movement Arrow { get; set; }
        public bool Act1 { get; set; }
        public bool Act2 { get; set; }
        #endregion
        #region Constructors
        public Character()
        {
            Alive = true;
            board = new BoardElementMobile();
        }
        #endregion
        #region Methods
        public void SetArrow(Movement arrow)
        {
            Arrow = arrow;
            // A move already under way on the board is kept; the new arrow reaches the board only
            // when it is idle.
            if (board.moveStatus == Movement.Idle)
            {
                board.moveStatus = arrow;
            }
        }
        public void InflictedDamage(int damage)
        {
            HP -= damage;
            // The HP setter floors at 0, so this test catches any damage at or beyond the
            // remaining HP.
            if (HP <= 0)
                Alive = false;
        }
        #endregion
    }
}
