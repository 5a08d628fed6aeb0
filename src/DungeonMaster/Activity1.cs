/*
 * Runs the game as a full-screen, landscape Android activity: it builds the Dungeon game from the
 * app's assets, shows the game's view and starts its loop. Music pauses and the game is backed up
 * when the activity leaves the foreground; full screen and music are restored when it returns.
 */
using Android.App;
using Android.Content;
using Android.Runtime;
using Android.Views;
using Android.OS;
using Microsoft.Xna.Framework;
using System.Threading;
using Android.Content.PM;

namespace DungeonMaster {
	[Activity (
	Label = "Dungeon Master LITE",
	MainLauncher = true,
	Icon = "@drawable/icon",
	Theme = "@style/Theme.NoTitle",
	AlwaysRetainTaskState = true,
	LaunchMode = LaunchMode.SingleInstance,
	ScreenOrientation = ScreenOrientation.SensorLandscape,
	ConfigurationChanges = ConfigChanges.Orientation | ConfigChanges.Keyboard
	| ConfigChanges.KeyboardHidden | ConfigChanges.ScreenSize)]
	public class Activity1 : AndroidGameActivity {
		Dungeon g;

		protected override void OnCreate (Bundle bundle) {
			base.OnCreate (bundle);
			SetFullScreen();
			
			g = new Dungeon (Assets);
			g.activity = this;
			// The view comes from the game's service container, so it can only be fetched after
			// the game is constructed.
			SetContentView ((View)g.Services.GetService (typeof (View)));
		
			Thread.Sleep (500);
			g.Run ();
		}
		
		protected override void OnDestroy() {
			base.OnDestroy();
		}
		
		protected override void OnResume() {
			// Full screen is set again here, not just in OnCreate, so the bars are hidden each
			// time the activity returns.
			SetFullScreen();
			g.ResumeMusic();
			base.OnResume();
		}
		
		protected override void OnPause() {
			g.PauseMusic();
			// Saving here stores the game each time the activity leaves the foreground.
			g.BackupGame();
			base.OnPause();
		}
		private void SetFullScreen() {
				Window.SetFlags (WindowManagerFlags.Fullscreen, WindowManagerFlags.Fullscreen);
				Window.DecorView.SystemUiVisibility = (StatusBarVisibility)(SystemUiFlags.LowProfile | SystemUiFlags.HideNavigation | SystemUiFlags.Fullscreen | SystemUiFlags.Immersive | SystemUiFlags.ImmersiveSticky);
		}
	}


}
