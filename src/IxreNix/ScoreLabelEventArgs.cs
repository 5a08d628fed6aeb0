using System;

namespace IxreNix
{
    /// <summary>
    /// A score to show over the hero: gold picked up, experience gained or damage taken.
    /// </summary>
    public class ScoreLabelEventArgs : EventArgs
    {
        public eScoreType type;
        public int score;
    }
}
