// Stand-in for Android.OS.Environment's public folders on external storage, and the Java.IO.File
// it returns. The external storage is the folder ExternalStorage beside the program.
using System;
using System.IO;

namespace Android.OS
{
    public static class Environment
    {
        public const string DirectoryDownloads = "Download";

        /// <summary>
        /// The public folder of that type, made if it is not there yet (Android always has it).
        /// </summary>
        public static Java.IO.File GetExternalStoragePublicDirectory(string type)
        {
            string folder = Path.Combine(AppContext.BaseDirectory, "ExternalStorage", type);
            Directory.CreateDirectory(folder);
            return new Java.IO.File(folder);
        }
    }
}

namespace Java.IO
{
    public class File
    {
        public string AbsolutePath { get; private set; }

        public File(string path)
        {
            AbsolutePath = System.IO.Path.GetFullPath(path);
        }
    }
}
