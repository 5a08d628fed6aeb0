// Stand-in for Android.OS.Bundle, the saved state handed to OnCreate; nothing is saved here.
namespace Android.OS
{
    public class Bundle
    {
    }
}
