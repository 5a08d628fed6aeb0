using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Reads textures from the game's asset folder through GameCore.Assets.
    /// </summary>
    public static class TextureHelper
    {
        /// <summary>
        /// The game whose GraphicsDevice gets the textures; Dungeon sets it in its constructor.
        /// </summary>
        public static Game game;

        /// <summary>
        /// Gera a textura: path is relative to the asset folder, e.g. "Content/bitmaps/map.png".
        /// </summary>
        public static Texture2D GeraTextura(string path)
        {
            using (Stream stream = GameCore.Assets.Open(path))
            {
                return Texture2D.FromStream(game.GraphicsDevice, stream);
            }
        }
    }
}
