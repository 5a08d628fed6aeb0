using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using IxreNix;

namespace LandeLix
{
    /// <summary>
    /// Draws the enemies of the map. The sheets are named by the enemy size in tiles, width then
    /// height ("enemies34" holds the 3 by 4 enemies), and each enemy is tinted with its colour.
    /// </summary>
    public class EnemiesXNA : BoardElementsXNA
    {
        private string[] sheets;
        private Dictionary<string, Texture2D> spriteEnemies = new Dictionary<string, Texture2D>();

        public EnemiesXNA(Game game, TileEngineXNA tileEngine, GameCore gameCore, string[] sheets)
            : base(game, tileEngine, gameCore)
        {
            this.sheets = sheets;
        }

        public override void Initialize()
        {
            foreach (string sheet in sheets)
            {
                spriteEnemies[sheet] = LoadSheet(sheet);
            }
            base.Initialize();
        }

        public override void Draw(GameTime gameTime)
        {
            spriteBatch.Begin();
            foreach (Enemy enemy in gameCore.enemies)
            {
                BoardElementMetadata metadata = enemy.board.graphicMetadata;
                Texture2D sheet = spriteEnemies["enemies" + metadata.Size.X + metadata.Size.Y];
                DrawElement(sheet, enemy.board, Frame(metadata), Row(enemy.board), Tint(metadata));
            }
            spriteBatch.End();

            base.Draw(gameTime);
        }
    }
}
