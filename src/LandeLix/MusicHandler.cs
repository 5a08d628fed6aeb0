using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Plays one song at a time, each a WAV file in Content/Sounds/ of the asset folder: the title
    /// song for the title and start menu, the character song, the map song during map play (looped),
    /// and the inn, transition and finish tunes once each.
    /// </summary>
    public class MusicHandler
    {
        private SoundEffect songTitle, songCharacter, songMap, songInn, songTransition, songFinish;
        private SoundEffect currentSong;
        private SoundEffectInstance current;
        private bool finishStarted;

        public MusicHandler(Game game, GameCore gameCore)
        {
        }

        public void Load()
        {
            songTitle = SoundHandler.LoadSound("songtitle");
            songCharacter = SoundHandler.LoadSound("songcharacter");
            songMap = SoundHandler.LoadSound("songmap");
            songInn = SoundHandler.LoadSound("songinn");
            songTransition = SoundHandler.LoadSound("songtransition");
            songFinish = SoundHandler.LoadSound("songfinish");
        }

        /// <summary>
        /// Starts the song unless it is the one already playing; a paused song goes on.
        /// </summary>
        private void Play(SoundEffect song, bool looped)
        {
            if (song == currentSong && current.State != SoundState.Stopped)
            {
                current.Resume();
                return;
            }
            if (current != null)
            {
                current.Stop();
            }
            currentSong = song;
            current = song.CreateInstance();
            current.IsLooped = looped;
            current.Play();
        }

        private bool Stopped
        {
            get { return current == null || current.State == SoundState.Stopped; }
        }

        public void Start()
        {
            Play(songTitle, true);
        }

        public void StartMenu()
        {
            Play(songTitle, true);
        }

        public void InnTransition()
        {
            Play(songInn, false);
        }

        public void CharacterScreen1()
        {
            Play(songCharacter, true);
        }

        /// <summary>
        /// Map play starts (or goes on with) the map song; when the map is frozen the song plays
        /// on under the menu.
        /// </summary>
        public void MapAction(bool active)
        {
            if (active)
            {
                Play(songMap, true);
            }
        }

        public void MapActionPause(bool pause)
        {
            if (current == null)
            {
                return;
            }
            if (pause)
            {
                current.Pause();
            }
            else
            {
                current.Resume();
            }
        }

        /// <summary>
        /// Accepts a transition that has not started yet and plays its tune; true when accepted.
        /// </summary>
        public bool MapTransition(bool started)
        {
            if (started)
            {
                return false;
            }
            Play(songTransition, false);
            return true;
        }

        /// <summary>
        /// True once the transition tune has ended, so the transition screen can end.
        /// </summary>
        public bool UpdateGameCore()
        {
            return Stopped;
        }

        /// <summary>
        /// Plays the finish tune on the first call and is true once it has ended.
        /// </summary>
        public bool FinishMusic()
        {
            if (!finishStarted)
            {
                finishStarted = true;
                Play(songFinish, false);
                return false;
            }
            if (Stopped)
            {
                finishStarted = false;
                return true;
            }
            return false;
        }
    }
}
