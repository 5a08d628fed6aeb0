// Stand-in for Android starting the game: it does Android's part only. It creates Activity1 and,
// through Instrumentation as Android does, calls OnCreate (which builds Dungeon and runs it) and
// OnResume, then OnPause and OnDestroy when the game window closes.
using System;
using Android.App;
using DungeonMaster;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

var activity = new Activity1();
var android = new Instrumentation();
activity.GameViewSet += game =>
{
    // Android gives the activity the whole screen. Without a window manager a full-screen window
    // keeps its first size, so the game's window takes the screen's size instead.
    var graphics = (GraphicsDeviceManager)game.Services.GetService(typeof(IGraphicsDeviceManager));
    graphics.IsFullScreen = false;
    graphics.PreferredBackBufferWidth = GraphicsAdapter.DefaultAdapter.CurrentDisplayMode.Width;
    graphics.PreferredBackBufferHeight = GraphicsAdapter.DefaultAdapter.CurrentDisplayMode.Height;
    graphics.ApplyChanges();

    // Run keeps OnCreate going here, so the activity is resumed on the game's first frame.
    game.Components.Add(new FirstFrame(game, () => android.CallActivityOnResume(activity)));
    game.Exiting += (sender, e) =>
    {
        android.CallActivityOnPause(activity);
        android.CallActivityOnDestroy(activity);
    };
};
android.CallActivityOnCreate(activity, null);

class FirstFrame : GameComponent
{
    private readonly Action action;

    public FirstFrame(Game game, Action action) : base(game)
    {
        this.action = action;
    }

    public override void Update(GameTime gameTime)
    {
        Enabled = false;
        action();
    }
}
