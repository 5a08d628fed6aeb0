/*
 * Draws each boss standing on the player's current map, once per frame, from one sheet loaded in
 * Initialize. The base layer supplies the cell: its frame comes from the shared update count, its
 * row from the facing of a directional mobile board, and its tint from the palette colour.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Draws the bosses that stand on the player's map.
    /// </summary>
    public class BossesXNA : BoardElementsXNA
    {
        private string sheet;
        private Texture2D spriteBoss;

        public BossesXNA(Game game, TileEngineXNA tileEngine, GameCore gameCore, string sheet)
            : base(game, tileEngine, gameCore)
        {
            this.sheet = sheet;
        }

        public override void Initialize()
        {
            spriteBoss = LoadSheet(sheet);
            base.Initialize();
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            foreach (Boss boss in gameCore.bosses)
            {
                // A boss on any other map is skipped, so a map change shows another set without
                // removing any boss from the list.
                if (boss.board.Map == gameCore.player.board.Map)
                {
                    // A board that is not animated, or has fewer than two frames, gets frame 0. A
                    // board that is not directional gets row 0.
                    DrawElement(spriteBoss, boss.board, Frame(boss.board.graphicMetadata), Row(boss.board), Tint(boss.board.graphicMetadata));
                }
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
