// Stand-in for Android.App.Activity: the screen an app runs in, with its assets, window and
// lifecycle. Android calls the lifecycle methods through Instrumentation (Instrumentation.cs).
using Android.Content;
using Android.Content.Res;
using Android.OS;
using Android.Util;
using Android.Views;

namespace Android.App
{
    public class Activity
    {
        public AssetManager Assets { get; } = new AssetManager();

        public Window Window { get; } = new Window();

        /// <summary>
        /// The view last set as the content; on the desktop the game draws in its own window.
        /// </summary>
        public View ContentView { get; private set; }

        protected virtual void OnCreate(Bundle savedInstanceState)
        {
        }

        protected virtual void OnResume()
        {
        }

        protected virtual void OnPause()
        {
        }

        protected virtual void OnDestroy()
        {
        }

        public virtual void SetContentView(View view)
        {
            ContentView = view;
        }

        /// <summary>
        /// No other app runs here, so the request is written to the log.
        /// </summary>
        public void StartActivity(Intent intent)
        {
            Log.Info("Activity", string.Format("StartActivity {0} {1}", intent.Action, intent.Data));
        }

        internal void PerformCreate(Bundle bundle)
        {
            OnCreate(bundle);
        }

        internal void PerformResume()
        {
            OnResume();
        }

        internal void PerformPause()
        {
            OnPause();
        }

        internal void PerformDestroy()
        {
            OnDestroy();
        }
    }
}
