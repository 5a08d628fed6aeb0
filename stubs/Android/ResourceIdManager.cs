// Stand-in for Xamarin's Android.Runtime.ResourceIdManager, which renumbers the resource ids of
// referenced Android libraries when the app starts; the game references none, so there is nothing
// to renumber.
namespace Android.Runtime
{
    public static class ResourceIdManager
    {
        public static void UpdateIdValues()
        {
        }
    }
}
