using System;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using Android.App;
using DungeonMaster;
using IxreNix;
using LandeLix;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input.Touch;
using Xunit;

namespace GameTests
{
    /// <summary>
    /// The saves go to a home folder (HOME) of this test run, set before any test builds the engine.
    /// </summary>
    static class TestHome
    {
        [ModuleInitializer]
        internal static void Set()
        {
            string home = Path.Combine(Path.GetTempPath(), "GameTests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(home);
            Environment.SetEnvironmentVariable("HOME", home);
        }
    }

    /// <summary>
    /// Drives the whole game for the tests that derive from it: Dungeon is built on the activity's
    /// assets as Activity1 builds it and runs one update and draw at a time; a tap is a touch on the
    /// touch panel, given in design pixels, pressed for one frame and then lifted.
    /// </summary>
    public abstract class GameDriver
    {
        protected readonly Dungeon dungeon;
        protected readonly GameCore gameCore;

        protected GameDriver()
        {
            dungeon = new Dungeon(new Activity().Assets);
            dungeon.IsFixedTimeStep = false;
            gameCore = Part<GameCore>(dungeon, "gameCore");
            dungeon.RunOneFrame();
        }

        protected static T Part<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        protected GameScreenplayStatus Status
        {
            get { return gameCore.screenplay.gameStatus; }
        }

        /// <summary>
        /// Puts the screenplay in a state as a transition into it does, and runs the frame that
        /// sets the screen up.
        /// </summary>
        protected void Enter(GameScreenplayStatus status)
        {
            gameCore.screenplay.gameStatus = status;
            gameCore.screenplay.StatusChange = true;
            dungeon.RunOneFrame();
        }

        /// <summary>
        /// Runs frames while the condition holds, 30 seconds at the most; step, if given, comes
        /// before each frame.
        /// </summary>
        protected void RunWhile(Func<bool> condition, Action step = null)
        {
            DateTime end = DateTime.Now.AddSeconds(30);
            while (condition() && DateTime.Now < end)
            {
                step?.Invoke();
                dungeon.RunOneFrame();
            }
        }

        /// <summary>
        /// Runs frames until the state is reached; lore met on the way is read to its end.
        /// </summary>
        protected void RunUntil(GameScreenplayStatus status)
        {
            RunWhile(() => Status != status, () =>
            {
                if (Status == GameScreenplayStatus.Lore && status != GameScreenplayStatus.Lore)
                    Tap(300, 100);
            });
            Assert.Equal(status, Status);
        }

        private static readonly MethodInfo touch = typeof(TouchPanel).GetMethod("AddEvent", BindingFlags.NonPublic | BindingFlags.Static,
            null, new[] { typeof(int), typeof(TouchLocationState), typeof(Vector2) }, null);

        protected void Tap(float x, float y)
        {
            Vector2 screen = new Vector2((float)(x * ResolutionHelper.ScreenWidthFactor), (float)(y * ResolutionHelper.ScreenHeightFactor));
            touch.Invoke(null, new object[] { 1, TouchLocationState.Pressed, screen });
            dungeon.RunOneFrame();
            touch.Invoke(null, new object[] { 1, TouchLocationState.Released, screen });
        }

        /// <summary>
        /// Taps the middle of a 64-pixel button placed with virtualRectAspectRatio (one factor for
        /// both axes), as buttons and icons are drawn.
        /// </summary>
        protected void TapButton(int x, int y)
        {
            double aspect = Math.Min(ResolutionHelper.ScreenWidthFactor, ResolutionHelper.ScreenHeightFactor);
            Tap((float)((x + 32) * aspect / ResolutionHelper.ScreenWidthFactor), (float)((y + 32) * aspect / ResolutionHelper.ScreenHeightFactor));
        }

        /// <summary>
        /// A new hero picked in the class menu and taken out of the character screen into play.
        /// </summary>
        protected void NewHeroIntoPlay()
        {
            gameCore.PickedName = "HERO";
            gameCore.PickedColor = (int)eMSXColor.lightblue;
            Enter(GameScreenplayStatus.ClassMenu);
            RunUntil(GameScreenplayStatus.CharacterScreen);
            TapButton(460, 260);
        }
    }
}
