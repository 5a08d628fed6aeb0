// Stand-in for MonoGame's Android host, Microsoft.Xna.Framework.AndroidGameActivity: the activity a
// game runs in. On the desktop the game opens its own window, so it adds nothing to Activity.
using Android.App;

namespace Microsoft.Xna.Framework
{
    public class AndroidGameActivity : Activity
    {
    }
}
