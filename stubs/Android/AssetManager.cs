// Stand-in for Android.Content.Res.AssetManager: opens the game's asset files from the Assets
// folder that the build copies beside the program (src/DungeonMaster/Assets on the desktop).
using System;
using System.IO;

namespace Android.Content.Res
{
    public class AssetManager
    {
        private readonly string root;

        public AssetManager() : this(Path.Combine(AppContext.BaseDirectory, "Assets"))
        {
        }

        public AssetManager(string root)
        {
            this.root = root;
        }

        public Stream Open(string fileName)
        {
            return File.OpenRead(Path.Combine(root, fileName));
        }
    }
}
