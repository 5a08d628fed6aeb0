using System.Collections.Generic;
using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Plays the game's sounds: each GameCore.play* flag plays its sound once and is cleared, and
    /// GameCore.IsPlayingSound tells whether one is still playing. The sounds are WAV files in
    /// Content/Sounds/ of the asset folder.
    /// </summary>
    public class SoundHandler
    {
        private GameCore gameCore;
        private Dictionary<string, SoundEffectInstance> sounds = new Dictionary<string, SoundEffectInstance>();

        public SoundHandler(Game game, GameCore gameCore)
        {
            this.gameCore = gameCore;
        }

        public void Load()
        {
            foreach (string name in new string[] { "bump", "collect", "enter", "exit", "hit", "knock", "smash", "death" })
            {
                sounds[name] = LoadSound(name).CreateInstance();
            }
        }

        /// <summary>
        /// Reads Content/Sounds/name.wav from the asset folder.
        /// </summary>
        internal static SoundEffect LoadSound(string name)
        {
            using (Stream stream = GameCore.Assets.Open("Content/Sounds/" + name + ".wav"))
            {
                return SoundEffect.FromStream(stream);
            }
        }

        public void UpdateSound()
        {
            gameCore.playBump = Play(gameCore.playBump, "bump");
            gameCore.playCollect = Play(gameCore.playCollect, "collect");
            gameCore.playEnter = Play(gameCore.playEnter, "enter");
            gameCore.playExit = Play(gameCore.playExit, "exit");
            gameCore.playHit = Play(gameCore.playHit, "hit");
            gameCore.playKnock = Play(gameCore.playKnock, "knock");
            gameCore.playSmash = Play(gameCore.playSmash, "smash");
            gameCore.playDeath = Play(gameCore.playDeath, "death");

            bool playing = false;
            foreach (SoundEffectInstance sound in sounds.Values)
            {
                playing |= sound.State == SoundState.Playing;
            }
            gameCore.IsPlayingSound = playing;
        }

        /// <summary>
        /// Plays the sound when its flag is set, from the start, and gives the flag cleared.
        /// </summary>
        private bool Play(bool flag, string name)
        {
            if (flag)
            {
                sounds[name].Stop();
                sounds[name].Play();
            }
            return false;
        }
    }
}
