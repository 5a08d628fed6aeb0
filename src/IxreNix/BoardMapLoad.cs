/*
 * Builds a BoardMap by reading a map text asset one line at a time: a keyword line picks the
 * current section, and each non-empty line after it is parsed into that section's data by
 * DealWithFields. Tiles, transitions, enemies, blocked codes, locks, and room and shop codes are
 * written straight into the shared bm, while TRANSLATE lines build a TranslateMap through fields
 * kept between calls. A MAP line starting with RANDOM either generates a new grid or reuses the
 * grid and transitions kept in StartMapGenerate's static state. After reading, a compact map is
 * expanded through the TranslateMap, room and shop cells become extra transitions, every
 * transition is adjusted, and the width and height are set last.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace IxreNix
{
    public class BoardMapLoad
    {
        private static readonly string path = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// Every parsed value is written into this instance, which the caller owns and reads after
        /// LoadMapFile returns.
        /// </summary>
        private readonly BoardMap bm;

        /// <summary>
        /// State for parsing a TRANSLATE section across calls. auxTMinicio is true until the
        /// dimensions line has been read, auxTMID and auxTMBlock hold the block being filled, and
        /// auxTMCount counts its rows.
        /// </summary>
        private TranslateMap tm;
        private bool auxTMinicio;
        private int auxTMID;
        private int auxTMCount;
        private List<List<int>> auxTMBlock;
        private List<int> auxTMRow;

        public BoardMapLoad(BoardMap bm)
        {
            this.bm = bm;
        }

        private MapTransition GetMapTransition(String o)
        {
            // Expects "x y map" separated by single spaces, e.g. "3 5 2" gives location (3,5) and
            // map 2. An extra space yields an empty token, and Convert.ToInt32 throws on it.
            var temp = o.Trim().Split(' ').ToList().ConvertAll(x => Convert.ToInt32(x)).ToList();
            return new MapTransition { location = new Pair<int, int>(temp[0], temp[1]), map = temp[2] };
        }

        private enum FieldName { NONE, NAME, ORIGIN, TRANSITION, LEVEL, NUMBEROFENEMIES, ENEMIES, 
                                RENEWABLE, COMPACT, BLOCK, MAP, ROOM, TRANSLATE, SPAWN, LOCK, AMULET, KEY, SHOP };
        /// <summary>
        /// Only exact upper-case keywords match. Anything else returns NONE, which LoadMapFile
        /// reads as data for the section already selected.
        /// </summary>
        FieldName GetFieldName(String fn)
        {
            switch (fn)
            {
                case "NAME": return FieldName.NAME;
                case "TRANSITION": return FieldName.TRANSITION;
                case "LEVEL": return FieldName.LEVEL;
                case "NUMBEROFENEMIES": return FieldName.NUMBEROFENEMIES;
                case "ENEMIES": return FieldName.ENEMIES;
                case "RENEWABLE": return FieldName.RENEWABLE;
                case "COMPACT": return FieldName.COMPACT;
                case "BLOCK": return FieldName.BLOCK;
                case "MAP": return FieldName.MAP;
                case "ROOM": return FieldName.ROOM;
                case "SHOP": return FieldName.SHOP;
                case "TRANSLATE": return FieldName.TRANSLATE;
                case "LOCK": return FieldName.LOCK;
                case "SPAWN": return FieldName.SPAWN;
                default: return FieldName.NONE;
            }
        }

        /// <summary>
        /// Called once per data line with the last keyword seen. Lines read while the flag is still
        /// NONE match no case and are dropped.
        /// </summary>
        void DealWithFields(FieldName cfn, String s)
        {
            switch (cfn)
            {
                case FieldName.NAME:
                    bm.Name = s;
                    break;
                case FieldName.TRANSITION:
                    bm.transitions.Add(GetMapTransition(s));
                    break;
                case FieldName.LEVEL:
                    bm.Level = Convert.ToInt32(s);
                    break;
                case FieldName.NUMBEROFENEMIES:
                    bm.numberOfEnemies = Convert.ToInt32(s);
                    break;
                case FieldName.ENEMIES:
                    bm.enemies.AddRange(s.Trim().Split(' ').ToList().ConvertAll(new Converter<string, int>(x => Convert.ToInt32(x))));
                    break;
                case FieldName.RENEWABLE:
                    // Only the exact text "1" sets the flag. Any other value, including "true",
                    // clears it.
                    bm.Renewable = (s == "1");
                    break;
                case FieldName.COMPACT:
                    bm.Compact = (s == "1");
                    break;
                case FieldName.BLOCK:
                    bm.blockeds.AddRange(s.Trim().Split(' ').ToList().ConvertAll(new Converter<string, int>(x => Convert.ToInt32(x))));
                    break;
                case FieldName.MAP:
                    // A negative seed means a new grid is generated and the seed is set to the
                    // roll. Otherwise the grid and the transition coordinates are taken from the
                    // ones StartMapGenerate kept. That branch indexes transitions 0 and 1, so at
                    // least two TRANSITION lines must come before MAP.
                    if(s.StartsWith("RANDOM")) {
                        if (bm.Seed < 0)
                        {
                            bm.Seed = Dice.d20();
                            GenerateRandomMap(s);
                        }
                        else
                        {
                            bm.tiles = StartMapGenerate.currentTileset;
                            bm.transitions[0].location.X = StartMapGenerate.currentTransitions[0].location.X;
                            bm.transitions[0].location.Y = StartMapGenerate.currentTransitions[0].location.Y;
                            bm.transitions[1].location.X = StartMapGenerate.currentTransitions[1].location.X;
                            bm.transitions[1].location.Y = StartMapGenerate.currentTransitions[1].location.Y;
                        }
                        break;
                    }
                    // A hand-written MAP row sets a positive seed back to -1, so the next RANDOM
                    // map is generated again rather than reused. Each MAP line adds one tile row.
                    if (bm.Seed > 0)
                    {
                        bm.Seed = -1;
                    }
                    bm.tiles.Add(s.Split(' ').ToList().ConvertAll(new Converter<string, int>(x => TranslateTile(x))));
                    break;
                case FieldName.ROOM:
                    bm.roomTiles.AddRange(s.Split(' ').ToList().ConvertAll(new Converter<string, int>(x => TranslateTile(x))));
                    break;
                case FieldName.SHOP:
                    bm.shopTiles.AddRange(s.Split(' ').ToList().ConvertAll(new Converter<string, int>(x => TranslateTile(x))));
                    break;
                case FieldName.TRANSLATE:
                    Translate(s);
                    break;
                case FieldName.SPAWN:
                    LoadContentSPAWN(s);
                    break;
                case FieldName.LOCK:
                    LoadContentLOCK(s);
                    break;
            }
        }

        private void GenerateRandomMap(String s)
        {
            // Reads two-digit fields at fixed offsets, e.g. "RANDOM 20 15" gives width 20 and
            // height 15. Single-digit sizes must be zero-padded.
            var width = Convert.ToInt32(s.Substring(7, 2));
            var height = Convert.ToInt32(s.Substring(10, 2));

            bm.tiles = StartMapGenerate.StartMap(width, height);
            Pair<int, int> lowestXZero = null;
            Pair<int, int> highestXZero = null;
            for (int i = 0; i < bm.tiles.Count; i++)
            {
                for (int j = 0; j < bm.tiles[i].Count; j++)
                {
                    // Each cell equal to 1 becomes 10 when it is not in the first or last row, the
                    // cell below it is 0, and d4 rolls above 1. Otherwise it becomes 9. In the
                    // row-major scan, the first cell turned to 10 becomes highestXZero and the
                    // last one becomes lowestXZero.
                    if (bm.tiles[i][j] == 1)
                    {
                        //IS 1 AND TILE UNDER IS 0
                        //CAN BE A START FOOR
                        if (i > 0 && i < bm.tiles.Count - 1 && bm.tiles[i + 1][j] == 0 && Dice.d4() > 1)
                        {
                            //FLOOR UP => 10
                            bm.tiles[i][j] = 10;
                            if (highestXZero == null)
                            {
                                highestXZero = new Pair<int, int>(j, i);
                            }
                            lowestXZero = new Pair<int, int>(j, i);
                        }
                        else
                        {
                            //IT CANNOT BE A START FOOR
                            //MUST PROTECT STARTS...  
                            bm.tiles[i][j] = 9;
                        }
                    }
                }
            }
            // Needs at least one cell turned to 10, or highestXZero stays null and the indexing
            // below throws. With exactly one such cell, both pairs point at it and 14 overwrites
            // 13.
            bm.transitions[0].location = highestXZero;
            bm.transitions[1].location = lowestXZero;

            bm.tiles[highestXZero.Y][highestXZero.X] = 13; //13 -> START FLOOR
            bm.tiles[lowestXZero.Y][lowestXZero.X] = 14; //14 -> END FLOOR
            // New MapTransition and Pair objects are stored, so a later reuse load copies these
            // coordinates without sharing objects with bm.transitions.
            StartMapGenerate.currentTransitions.Clear();
            foreach (MapTransition mt in bm.transitions)
            {
                MapTransition t = new MapTransition(mt.map, new Pair<int, int>(mt.location.X, mt.location.Y));
                StartMapGenerate.currentTransitions.Add(t);
            }
        }

        /// <summary>
        /// The letters A to M stand for 10 to 22, e.g. "C" gives 12. Any other token is parsed as
        /// an integer and throws if it is not numeric.
        /// </summary>
        private int TranslateTile(String s)
        {
            String S;
            switch(s) {
                case "A": S = "10"; break; 
                case "B": S = "11"; break;
                case "C": S = "12"; break;
                case "D": S = "13"; break;
                case "E": S = "14"; break;
                case "F": S = "15"; break;
                case "G": S = "16"; break;
                case "H": S = "17"; break;
                case "I": S = "18"; break;
                case "J": S = "19"; break;
                case "K": S = "20"; break;
                case "L": S = "21"; break;
                case "M": S = "22"; break;
                default: S = s; break;
            }
            return Convert.ToInt32(S);
        }

        /// <summary>
        /// The first TRANSLATE line after a load gives the dimensions "X Y". After that, a line of
        /// at most two characters starts a new block id, and longer lines are that block's rows.
        /// For example, with dimensions "3 3", the id "5" and three rows, block 5 is added once the
        /// third row is read. A row must therefore be longer than two characters.
        /// </summary>
        void Translate(String s) {
            if (auxTMinicio)
            {
                tm = new TranslateMap();
                var aux = s.Split(' ');

                tm.translateDimensions.X = Convert.ToInt32(aux[0]);
                tm.translateDimensions.Y = Convert.ToInt32(aux[1]);
                auxTMinicio = false;
            }
            else
            {

                if (s.Length > 2) // Nova linha de inteiros
                {
                    auxTMCount++;
                    auxTMRow = s.Split(' ').ToList().ConvertAll(new Converter<String, int>(Conversor));
                    auxTMBlock.Add(auxTMRow);

                    if (auxTMCount >= tm.translateDimensions.X)
                    {
                        tm.blocks.Add(auxTMID, auxTMBlock);
                    }
                }
                else // trata-se do identificador
                {
                    auxTMCount = 0;
                    auxTMID = Convert.ToInt32(s.Trim());
                    auxTMBlock = new List<List<int>>();
                }
            }
        }

        static int Conversor(String s1)
        {
            return Convert.ToInt32(s1);
        }

        public void LoadMapFile(String filename)
        {
            // The map number comes from the filename, e.g. "MAP12.txt" sets CurrentMap to 12.
            bm.CurrentMap = Convert.ToInt32(filename.Replace("MAP", "").Replace(".txt", ""));
            // Resetting this makes the next TRANSLATE line be read as dimensions. The old tm stays
            // in place until one is read.
            auxTMinicio = true;
            FieldName fieldFlag = FieldName.NONE;
            using StreamReader sr = new StreamReader(GameCore.Assets.Open("Content/maps/" + filename));
            // The lists are cleared so a reload does not add to the previous map's data.
            bm.transitions.Clear();
            bm.blockeds.Clear();
            bm.enemies.Clear();
            bm.compactTiles = new List<List<int>>();
            bm.tiles = new List<List<int>>();
            bm.locks.Clear();
            bm.roomTiles.Clear();
            bm.shopTiles.Clear();
            while(!sr.EndOfStream)
            {
                String line = sr.ReadLine().Trim();
                if(line.Contains<char>('#'))
                    line = line.Substring(0, line.IndexOf('#'));
                FieldName tempField = GetFieldName(line);
                if(tempField != FieldName.NONE)
                    fieldFlag = tempField;
                else if(!String.IsNullOrEmpty(line))
                    DealWithFields(fieldFlag, line);
            }
            sr.Close();
            // The rows read are the compact grid, and tm must exist, so a compact file needs a
            // TRANSLATE section. Room and shop transitions use compact coordinates and are added
            // before AdjustPositions, so they are adjusted along with the file's own transitions.
            if(bm.Compact) {
                bm.compactTiles = bm.tiles;
                bm.tiles = tm.Translate(bm.compactTiles);
                SetRoomsAndShops();
                AdjustPositions();
            }
            // The width comes from the first row, so an empty tile grid throws here.
            bm.mapWidth = bm.tiles[0].Count;
            bm.mapHeight = bm.tiles.Count;
        }

        private void AdjustPositions()
        {
            for(int i = 0; i < bm.transitions.Count; i++)
            {
                AdjustCompactPositionDoor(bm.transitions[i]);
            }
        }

        private void SetRoomsAndShops()
        {
            // A compact cell whose code is in roomTiles adds a transition to map -2, and one in
            // shopTiles adds map -3. Room is checked first. For example, a room code at column 4,
            // row 2 adds location (4,2) with map -2.
            for(int i = 0; i < bm.compactTiles.Count; i++)
            {
                for(int j = 0; j < bm.compactTiles[i].Count; j++)
                {
                    if(bm.roomTiles.Contains(bm.compactTiles[i][j]))
                        bm.transitions.Add(GetMapTransition(j + " " + i + " -2"));
                    else if(bm.shopTiles.Contains(bm.compactTiles[i][j]))
                        bm.transitions.Add(GetMapTransition(j + " " + i + " -3"));
                }
            }
        }

        private void LoadContentLOCK(String content)
        {
            bm.locks.Add(GenerateLock(content));
        }

        private Lock GenerateLock(String o)
        {
            // Expects "x y id", e.g. "2 7 1" gives a lock at (2,7) with LockID 1.
            var temp = o.Trim().Split(' ').ToList().ConvertAll(x => Convert.ToInt32(x)).ToList();
            return new Lock { posicao = new Pair<int, int>(temp[0], temp[1]), LockID = temp[2] };
        }

        private static void LoadContentSPAWN(String content)
        {
        }

        /// <summary>
        /// Hands the transition's location to BoardMap. AdjustPositions calls this for each
        /// transition after a compact map has been expanded.
        /// </summary>
        private void AdjustCompactPositionDoor(MapTransition t)
        {
            bm.AdjustCompactPositionDoor(t.location);
        }
    }
}
