// Stand-in for Android.Util.Log: writes each line to the console as "I/tag: message".
using System;

namespace Android.Util
{
    public static class Log
    {
        public static int Info(string tag, string message)
        {
            string line = string.Format("I/{0}: {1}", tag, message);
            Console.WriteLine(line);
            return line.Length;
        }
    }
}
