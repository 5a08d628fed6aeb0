/*
 * Draws the NPCs that share the player's map, once per frame, from one sheet loaded in Initialize.
 * Frame, row and tint come from the base layer, the same way as for bosses.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Draws the NPCs that stand on the player's map.
    /// </summary>
    public class NPCsXNA : BoardElementsXNA
    {
        private string sheet;
        private Texture2D spriteNPC;

        public NPCsXNA(Game game, TileEngineXNA tileEngine, GameCore gameCore, string sheet)
            : base(game, tileEngine, gameCore)
        {
            this.sheet = sheet;
        }

        public override void Initialize()
        {
            spriteNPC = LoadSheet(sheet);
            base.Initialize();
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            foreach (NPC npc in gameCore.nPCs)
            {
                // NPCs on any other map stay in the list but are not drawn.
                if (npc.board.Map == gameCore.player.board.Map)
                {
                    // The frame steps with the shared update count; the row is the facing only for
                    // directional mobile boards.
                    DrawElement(spriteNPC, npc.board, Frame(npc.board.graphicMetadata), Row(npc.board), Tint(npc.board.graphicMetadata));
                }
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
