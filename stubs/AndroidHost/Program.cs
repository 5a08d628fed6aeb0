// Stand-in for Android starting the game: it does Android's part only. It creates Activity1 and,
// through Instrumentation as Android does, calls OnCreate (which builds Dungeon and runs it) and
// OnResume, then OnPause and OnDestroy when the game window closes. The mouse stands for the
// phone's touch screen.
using System;
using System.Reflection;
using Android.App;
using DungeonMaster;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Input.Touch;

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
    game.Components.Add(new TouchScreen(game));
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

/// <summary>
/// The touch screen: Android hands each touch to MonoGame, whose TouchPanel gives it to the game.
/// Here the left mouse button pressed, held and released in the game's window is that touch, as a
/// mouse touch point, which TouchPanel takes while EnableMouseTouchPoint is on. MonoGame's desktop
/// build turns no mouse into touches and has no public way in, so its own AddEvent is called. It
/// runs before the game's components, so they see the touch in the same frame.
/// </summary>
class TouchScreen : GameComponent
{
    private static readonly MethodInfo addEvent = typeof(TouchPanel).GetMethod("AddEvent", BindingFlags.NonPublic | BindingFlags.Static,
        null, new[] { typeof(int), typeof(TouchLocationState), typeof(Vector2), typeof(bool) }, null);
    private bool down;

    public TouchScreen(Game game) : base(game)
    {
        UpdateOrder = int.MinValue;
    }

    public override void Update(GameTime gameTime)
    {
        MouseState mouse = Mouse.GetState();
        bool pressed = mouse.LeftButton == ButtonState.Pressed;
        if (pressed || down)
        {
            TouchLocationState state = !down ? TouchLocationState.Pressed : pressed ? TouchLocationState.Moved : TouchLocationState.Released;
            addEvent.Invoke(null, new object[] { 0, state, new Vector2(mouse.X, mouse.Y), true });
        }
        down = pressed;
    }
}
