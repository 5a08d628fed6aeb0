// Stand-in for Android.App.Instrumentation: what the system uses to call an activity's lifecycle
// methods; a host program calls these in Android's order.
namespace Android.App
{
    public class Instrumentation
    {
        public void CallActivityOnCreate(Activity activity, Android.OS.Bundle icicle)
        {
            activity.PerformCreate(icicle);
        }

        public void CallActivityOnResume(Activity activity)
        {
            activity.PerformResume();
        }

        public void CallActivityOnPause(Activity activity)
        {
            activity.PerformPause();
        }

        public void CallActivityOnDestroy(Activity activity)
        {
            activity.PerformDestroy();
        }
    }
}
