// Stand-in for MonoGame's Android host, Microsoft.Xna.Framework.AndroidGameActivity: the activity a
// game runs in. On Android the game's loop runs in the view OnCreate sets and Run returns at once; on
// the desktop Run keeps the game's own window until it closes, so the activity tells its host which
// game it shows when OnCreate sets the view.
using System;
using System.Linq;
using System.Reflection;
using Android.App;
using Android.Views;

namespace Microsoft.Xna.Framework
{
    public class AndroidGameActivity : Activity
    {
        /// <summary>
        /// Raised when OnCreate sets the content view, with the game this activity holds.
        /// </summary>
        public event Action<Game> GameViewSet;

        public override void SetContentView(View view)
        {
            base.SetContentView(view);
            GameViewSet?.Invoke(GetType().GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic)
                .Select(field => field.GetValue(this)).OfType<Game>().FirstOrDefault());
        }
    }
}
