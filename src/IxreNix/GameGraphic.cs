/*
 * Loads sprite and screen settings from a text asset and writes them into metadata already held in
 * GameContent. LoadGraphicFile reads the file one line at a time, drops everything from the first
 * '#', and splits each remaining line at its first space into a keyword and its content.
 * LoadGraphic sends the content to the parser for that keyword. Each record parser reads
 * space-separated numbers and booleans in a fixed order and fills the boardMetadata of the entry
 * whose ID is the first token. The size parsers set the static TileSize and
 * ScreenWidth/ScreenHeight fields instead. The metadata lists must be loaded before this runs,
 * since the parsers find existing entries and do not create new ones.
 */
using System;
using System.IO;
using System.Linq;

namespace IxreNix
{
    public static class GameGraphic
    {
        private static String path = AppDomain.CurrentDomain.BaseDirectory;//local onde os ficheiros estão situados
        /// <summary>
        /// Set by LoadGraphicFile on each call; it supplies the asset store the file is opened
        /// from.
        /// </summary>
        private static GameCore gameCore;//referencia ao gamecore
        /// <summary>
        /// Set by a TILESIZE line. Like the two fields below, it keeps the int default of 0 until
        /// the file supplies a value.
        /// </summary>
        public static int TileSize;//tamanho dos tiles
        public static int ScreenWidth;//largura do ecrã
        public static int ScreenHeight;//altura do ecrã

        /// <summary>
        /// Expects ten tokens: id, bitmap X, bitmap Y, width, height, animated, directional,
        /// frames, speed, color. An example is "3 0 32 32 32 True False 4 10 1". Tokens must be
        /// separated by single spaces, because Split(' ') turns a double space into an empty token
        /// and Convert.ToInt32 throws on it. The booleans must be "True" or "False" in any case,
        /// since Convert.ToBoolean rejects "1" or "0".
        /// </summary>
        public static void LoadGraphicENEMY(String content)
        {
            
            content = content.Trim();//limpa espaços em branco a mais
            String[] parts = content.Trim().Split(' ');//divide o campo em vários por espaços em branco
            int index = 0; //index do enemies list (para nao ir buscar mais que uma vez)
            // Enemies are fetched through the dEnemiesMetadata indexer using the parsed id, not
            // with Find as the other record types are.
            EnemyMetadata enemy = GameContent.dEnemiesMetadata[Convert.ToInt32(parts[index].Trim())];
            index++;
            if (enemy != null)
            {
                // The board ID is copied from the enemy's own metadata ID rather than from the
                // token.
                enemy.boardMetadata.ID = enemy.EnemyMetadataID;
                // C# evaluates arguments left to right, so the first index++ reads X and the
                // second reads Y. After this line index has moved from 1 to 3.
                enemy.boardMetadata.BitmapPosition = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                enemy.boardMetadata.Size = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                enemy.boardMetadata.Animated = Convert.ToBoolean(parts[index++].Trim());
                enemy.boardMetadata.Directional = Convert.ToBoolean(parts[index++].Trim());
                enemy.boardMetadata.Frames = Convert.ToInt32(parts[index++].Trim());
                enemy.boardMetadata.Speed = Convert.ToInt32(parts[index++].Trim());
                enemy.boardMetadata.Color = Convert.ToInt32(parts[index++].Trim());

            }
            
           }

        /// <summary>
        /// Same layout as ENEMY without the trailing color, so nine tokens. It does not set
        /// boardMetadata.ID.
        /// </summary>
        public static void LoadGraphicCLASS(String content)
        {
            content = content.Trim();//limpa espaços em branco a mais
            String[] parts = content.Trim().Split(' ');//divide o campo em vários por espaços em branco
            int index = 0; //index do lista de classes (para nao ir buscar mais que uma vez)

            // List.Find returns null when no class has this ID, so an unknown ID leaves every
            // entry untouched.
            ClassMetadata cldate = GameContent.classes.Find(c => c.ClassMetadataID == Convert.ToInt32(parts[index].Trim()));
            index++;

            if(cldate!=null)
            {

                cldate.boardMetadata.BitmapPosition = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                cldate.boardMetadata.Size = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                cldate.boardMetadata.Animated = Convert.ToBoolean(parts[index++].Trim());
                cldate.boardMetadata.Directional = Convert.ToBoolean(parts[index++].Trim());
                cldate.boardMetadata.Frames = Convert.ToInt32(parts[index++].Trim());
                cldate.boardMetadata.Speed = Convert.ToInt32(parts[index++].Trim());
            }
        }

        /// <summary>
        /// Same nine-token layout and lookup as CLASS, applied to the NPC metadata list.
        /// </summary>
        private static void LoadGraphicNPC(String content)
        {
            content = content.Trim();//limpa espaços em branco a mais
            
            String[] parts = content.Trim().Split(' ');//divide o campo em vários por espaços em branco
            int index = 0; //index do lista de classes (para nao ir buscar mais que uma vez)
            
            NPCMetadata nPCMetadata = GameContent.nPCsMetadata.Find(n => n.NPCMetadataID == Convert.ToInt32(parts[index].Trim()));
            index++;

            if (nPCMetadata != null)
            {
                
                nPCMetadata.boardMetadata.BitmapPosition = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                nPCMetadata.boardMetadata.Size = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                nPCMetadata.boardMetadata.Animated = Convert.ToBoolean(parts[index++].Trim());
                nPCMetadata.boardMetadata.Directional = Convert.ToBoolean(parts[index++].Trim());
                nPCMetadata.boardMetadata.Frames = Convert.ToInt32(parts[index++].Trim());
                nPCMetadata.boardMetadata.Speed = Convert.ToInt32(parts[index++].Trim());
            }

        }

        /// <summary>
        /// Same nine-token layout and lookup as CLASS, applied to the boss metadata list.
        /// </summary>
        private static void LoadGraphicBOSS(String content)
        {
            content = content.Trim();//limpa espaços em branco a mais
            
            String[] parts = content.Trim().Split(' ');//divide o campo em vários por espaços em branco
            int index = 0; //index do lista de classes (para nao ir buscar mais que uma vez)

            BossMetadata bossMetadata = GameContent.bossesMetadata.Find(b => b.BossMetadataID == Convert.ToInt32(parts[index].Trim()));
            
            index++;

            if (bossMetadata != null)
            {
                bossMetadata.boardMetadata.BitmapPosition = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                bossMetadata.boardMetadata.Size = new Pair<int, int>(Convert.ToInt32(parts[index++].Trim()), Convert.ToInt32(parts[index++].Trim()));
                bossMetadata.boardMetadata.Animated = Convert.ToBoolean(parts[index++].Trim());
                bossMetadata.boardMetadata.Directional = Convert.ToBoolean(parts[index++].Trim());
                bossMetadata.boardMetadata.Frames = Convert.ToInt32(parts[index++].Trim());
                bossMetadata.boardMetadata.Speed = Convert.ToInt32(parts[index++].Trim());
            }

        }

        /// <summary>
        /// Expects seven tokens: id, bitmap X, bitmap Y, width, height, animated, frames. There is
        /// no directional flag. The ID is parsed once up front and reused for the Find and for
        /// boardMetadata.ID.
        /// </summary>
        private static void LoadGraphicOPENABLE(String content)
        {
            String[] parts = content.Trim().Split(' ');//divide o campo em vários por espaços em branco
            int index = 0;
            int OpenableMetadataID = Convert.ToInt32(parts[index]);
            OpenableMetadata openable = GameContent.openablesMetadata.Find(o1 => o1.OpenableMetadataID == OpenableMetadataID);
            index++;
            if (openable != null)
            {
                openable.boardMetadata.ID = OpenableMetadataID;
                // These tokens are not trimmed. Convert.ToInt32 still accepts leading and trailing
                // whitespace.
                openable.boardMetadata.BitmapPosition = new Pair<int, int>(Convert.ToInt32(parts[index++]), Convert.ToInt32(parts[index++]));
                openable.boardMetadata.Size = new Pair<int, int>(Convert.ToInt32(parts[index++]), Convert.ToInt32(parts[index++]));
                openable.boardMetadata.Animated = Convert.ToBoolean(parts[index++].Trim());
                openable.boardMetadata.Frames = Convert.ToInt32(parts[index++].Trim());
            }
        }


        /// <summary>
        /// Same seven-token layout as OPENABLE, matched against the item metadata list.
        /// </summary>
        private static void LoadGraphicITEM(String content)
        {
            String[] parts = content.Trim().Split(' ');//divide o campo em vários por espaços em branco
            int index = 0;
            int ItemMetadataID = Convert.ToInt32(parts[index]);
            ItemMetadata item = GameContent.itemsMetadata.Find(o1 => o1.ItemMetadataID == ItemMetadataID);
            index++;
            if (item != null)
            {
                item.boardMetadata.ID = ItemMetadataID;
                item.boardMetadata.BitmapPosition = new Pair<int, int>(Convert.ToInt32(parts[index++]), Convert.ToInt32(parts[index++]));
                item.boardMetadata.Size = new Pair<int, int>(Convert.ToInt32(parts[index++]), Convert.ToInt32(parts[index++]));
                item.boardMetadata.Animated = Convert.ToBoolean(parts[index++].Trim());
                item.boardMetadata.Frames = Convert.ToInt32(parts[index++].Trim());
            }
        }

        /// <summary>
        /// Expects two tokens: a spawn id and a color. The id is compared with each spawn's ItemID
        /// field, and the color goes into that spawn's bem.
        /// </summary>
        private static void LoadGraphicSPAWN(String content)
        {
            String[] parts = content.Trim().Split(' ');//divide o campo em vários por espaços em branco
            int index = 0;
            int SpawnID = Convert.ToInt32(parts[index]);
            // The first spawn whose ItemID matches is the one updated.
            Spawn spawn = GameContent.spawns.Find(l => l.ItemID==SpawnID);
            index++;
            spawn.bem.Color = Convert.ToInt32(parts[index]);
        }

        

        /// <summary>
        /// TILESIZE, SCREENWIDTH and SCREENHEIGHT each take one integer. For example "TILESIZE 32 "
        /// is trimmed to "32" before parsing.
        /// </summary>
        private static void LoadGraphicTILESIZE(String content)
        {
            TileSize = Convert.ToInt32(content.Trim());
        }

        private static void LoadGraphicSCREENWIDTH(String content)
        {
            ScreenWidth = Convert.ToInt32(content.Trim());
        }

        private static void LoadGraphicSCREENHEIGHT(String content)
        {
            ScreenHeight = Convert.ToInt32(content.Trim());
        }




        private static void LoadGraphic(String fieldname, String content)
        {

            // Keywords match case-sensitively. A keyword with no case here is ignored without
            // error.
            switch (fieldname)
            {
                case "ENEMY":
                    LoadGraphicENEMY(content);
                    break;
                case "ITEM":
                    LoadGraphicITEM(content);
                    break;
                case "CLASS":
                    LoadGraphicCLASS(content);
                    break;
                case "SPAWN":
                    LoadGraphicSPAWN(content);
                    break;
                case "OPENABLE":
                    LoadGraphicOPENABLE(content);
                    break;
                case "TILESIZE":
                    LoadGraphicTILESIZE(content);
                    break;
                case "SCREENWIDTH":
                    LoadGraphicSCREENWIDTH(content);
                    break;
                case "SCREENHEIGHT":
                    LoadGraphicSCREENHEIGHT(content);
                    break;
                case "BOSS":
                    LoadGraphicBOSS(content);
                    break;
                case "NPC":
                    LoadGraphicNPC(content);
                    break;
            }
            
        }

        /// <summary>
        /// Call once GameContent holds its metadata lists. The file is opened as "Content/" plus
        /// filename through gameCore.assets.
        /// </summary>
        public static void LoadGraphicFile(GameCore gc, String filename)
        {
            gameCore = gc;
            using StreamReader dataFile = new StreamReader(gameCore.assets.Open("Content/" + filename));//path do ficheiro a abrir
            while (!dataFile.EndOfStream)
            {
                String line = dataFile.ReadLine();

                // A line such as "TILESIZE 32 # size" is cut at the '#' to "TILESIZE 32 ". A line
                // that starts with '#' becomes empty and is skipped below.
                if (line.Contains('#'))
                {
                    line = line.Substring(0, line.IndexOf('#'));
                }

                if (!String.IsNullOrEmpty(line))
                {
                    // Every non-empty line needs a space after its keyword. If IndexOf returns -1,
                    // Substring(0, -1) throws. A line of only spaces yields an empty keyword,
                    // which no case matches.
                    String fieldname = line.Substring(0, line.IndexOf(' '));//ate ao primeiro espaco em branco
                    String content = line.Substring(line.IndexOf(' ') + 1);//a partir desse espaco

                    LoadGraphic(fieldname, content);

                }


            }
            dataFile.Close();
        }


        
    }
}
