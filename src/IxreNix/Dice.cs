/*
 * Supplies every random roll through one shared Random, which SetSeed replaces with a seeded one
 * so that a run can be repeated. ResolveDice parses dice strings into per-term counts, sides and
 * flat bonuses, and rolls them through RollDice.
 */
using System;

namespace IxreNix
{
    public static class Dice
    {
        public static int Seed = 0;

        static Random random = new Random();

        static Random Random { get { return random; } }

        /* instantiates a new Random with the seed provided. The response of a HitDice will now be the same exact responses each time
           the same sequence of calls are made with the same seed.            
         */
        public static void SetSeed(int seed)
        {
            Seed = seed;
            random = new Random(Seed);
        }

        public static int d2() { return RandomBetweenInt(1, 2); }
        public static int d4() { return RandomBetweenInt(1, 4); }
        public static int d6() { return RandomBetweenInt(1, 6); }
        public static int d8() { return RandomBetweenInt(1, 8); }
        public static int d10() { return RandomBetweenInt(1, 10); }
        public static int d12() { return RandomBetweenInt(1, 12); }
        public static int d20() { return RandomBetweenInt(1, 20); }

        public static int RollDice(int diceSides)
        {
            int roll = 0;
            // Only the sides 2, 4, 6, 8, 10, 12 and 20 roll; any other count returns 0.
            switch (diceSides)
            {
                case 2:
                    roll += d2();
                    break;
                case 4:
                    roll += d4();
                    break;
                case 6:
                    roll += d6();
                    break;
                case 8:
                    roll += d8();
                    break;
                case 10:
                    roll += d10();
                    break;
                case 12:
                    roll += d12();
                    break;
                case 20:
                    roll += d20();
                    break;
                default:
                    return 0;
            }

            return roll;
        }

        private static float RandomBetween(float min, float max) { return min + (float)random.NextDouble() * (max - min); }

        /// <summary>
        /// Random.Next excludes its upper bound, hence max + 1 to make both ends reachable.
        /// </summary>
        public static int RandomBetweenInt(int min, int max) { return random.Next(min, max + 1); }

        public static int ResolveDice(string strDice)
        {
            // The strings "0" and "1" are constants, not dice; "1" gives 1 without rolling.
            if (strDice == "0")
                return 0;

            if (strDice == "1")
                return 1;

            int rolled = 0;
            // Terms are joined by ';' and each has the form [count]d<sides>[+bonus]; e.g.
            // "2d6+3;1d4" adds 3 and rolls two d6 and one d4, for a total from 6 to 19.
            string[] terms = strDice.Split(';');
            foreach (var item in terms)
            {
                int index = item.IndexOf('+');
                string dice = item;
                if (index != -1)
                {
                    rolled += Convert.ToInt32(item.Substring(index + 1));
                    dice = item.Substring(0, item.IndexOf('+'));
                }
                var index_d = dice.IndexOf('d');
                int qtd = 1;
                // With no count before 'd', or with no 'd' at all (index -1), one die is rolled;
                // "6" alone rolls one d6, since Substring(0) keeps the whole string as the side
                // count.
                if (index_d > 0)
                {
                    qtd = Convert.ToInt32(dice.Substring(0, index_d));
                }
                int side = Convert.ToInt32(dice.Substring(index_d + 1));
                for (int i = 0; i < qtd; i++)
                {
                    rolled += RollDice(side);
                }
            }
            return rolled;
        }
    }
}
