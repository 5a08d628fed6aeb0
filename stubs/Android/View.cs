// Stand-in for Android.Views: View, Window and their flags, as an activity sets full screen.
using System;

namespace Android.Views
{
    public class View
    {
        public StatusBarVisibility SystemUiVisibility { get; set; }

        public class KeyEventArgs : EventArgs
        {
        }
    }

    public class Window
    {
        public WindowManagerFlags Flags { get; private set; }

        public View DecorView { get; } = new View();

        /// <summary>
        /// Sets the flags in mask to the ones in flags, as Android's Window.setFlags.
        /// </summary>
        public void SetFlags(WindowManagerFlags flags, WindowManagerFlags mask)
        {
            Flags = (Flags & ~mask) | (flags & mask);
        }
    }

    [Flags]
    public enum WindowManagerFlags
    {
        Fullscreen = 0x400
    }

    [Flags]
    public enum SystemUiFlags
    {
        Visible = 0,
        LowProfile = 0x1,
        HideNavigation = 0x2,
        Fullscreen = 0x4,
        Immersive = 0x800,
        ImmersiveSticky = 0x1000
    }

    public enum StatusBarVisibility
    {
        Visible = 0,
        Hidden = 1
    }
}
