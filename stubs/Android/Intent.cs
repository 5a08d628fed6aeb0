// Stand-in for Android.Content.Intent and Android.Net.Uri: a request to open an address in another
// app.
namespace Android.Content
{
    /// <summary>
    /// Only carries an action and address; StartActivity here logs it, opening no app.
    /// </summary>
    public class Intent
    {
        public const string ActionView = "android.intent.action.VIEW";

        public string Action { get; private set; }

        public Android.Net.Uri Data { get; private set; }

        public Intent(string action, Android.Net.Uri uri)
        {
            Action = action;
            Data = uri;
        }
    }
}

namespace Android.Net
{
    public class Uri
    {
        private readonly string text;

        private Uri(string text)
        {
            this.text = text;
        }

        public static Uri Parse(string uriString)
        {
            return new Uri(uriString);
        }

        public override string ToString()
        {
            return text;
        }
    }
}
