using System;
using System.IO;

namespace IxreNix
{
    /// <summary>
    /// The game's log file in the given folder; each start of the game adds a line to it.
    /// </summary>
    public class GameLog
    {
        private readonly string path;

        public GameLog(string folder)
        {
            path = Path.Combine(folder, "Dungeons.log");
            File.AppendAllText(path, string.Format("{0:s} start{1}", DateTime.Now, Environment.NewLine));
        }
    }
}
