/*
 * Creates the openable board objects for the current map. It scans the map's compactTiles grid and
 * makes a door or a breakable wall for each cell whose code calls for one. It then adds one key
 * lock for each entry in the map's locks list. Doors use openablesMetadata[0], walls use
 * openablesMetadata[1], and key locks use the entry with a matching LockID, so that list must be
 * loaded in that order first. Compact cells are scaled by 4 and offset into world and map
 * coordinates.
 */
using System;
using System.Collections.Generic;



namespace IxreNix
{
    public static class OpenablesFactory
    {
        public static List<Openable> GenerateOpenables(GameCore gameCore)
        {
            List<Openable> openables = new List<Openable>();
            // i walks rows, which become Y, and j walks columns, which become X. The generators
            // get (i, j) but build Pair(j, i).
            for (int i = 0; i < gameCore.boardManager.map.compactTiles.Count; i++)
            {
                for (int j = 0; j < gameCore.boardManager.map.compactTiles[i].Count; j++)
                {
                    switch (gameCore.boardManager.map.compactTiles[i][j])
                    {
                        // Code 2 makes a breakable wall.
                        case 2:
                            openables.Add(OpenablesFactory.GenerateOpenableWall(i, j));
                            break;
                        // Codes 11 and 12 become a plain wall only when no lock sits on that cell.
                        // Cells that do have a lock get a key lock from the loop below, so no cell
                        // gets both.
                        case 11://key lock vertical
                            if (!gameCore.boardManager.map.locks.Exists(ee => ee.posicao.X == j && ee.posicao.Y == i))
                                openables.Add(OpenablesFactory.GenerateOpenableWall(i, j));
                                                       
                            break;
                        case 12://key lock horizontal
                            if (!gameCore.boardManager.map.locks.Exists(ee => ee.posicao.X == j && ee.posicao.Y == i))
                                openables.Add(OpenablesFactory.GenerateOpenableWall(i, j));  
                            break;
                        // Codes 3 to 8, 10, 13 and 14 all make a door. Any other code makes
                        // nothing.
                        case 3:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                        case 4:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                        case 10:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                        case 5:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                        case 6:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                        case 7:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                        case 8:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                        case 13:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;
                         case 14:
                            openables.Add(OpenablesFactory.GenerateOpenableDoor(i, j));
                            break;

                    }
                }
            }


            // Key locks are added after the grid scan, in the order of the locks list. Their
            // position comes from each lock's posicao.
            foreach (Lock l in gameCore.boardManager.map.locks)
                openables.Add(OpenablesFactory.GenerateOpenableKeyLock(l));

            return openables;
        }

        private static Openable GenerateOpenableDoor(int i, int j)
        {
                
                Openable o = new Openable(OpenableType.Door);
                // Each openable starts with a d6 roll of hits.
                o.hits = Dice.d6();
                o.board.graphicMetadata = GameContent.openablesMetadata[0].boardMetadata;
                o.board.Type = BoardElementType.Openable;
                AdjustCompactPositionDoor(o, new Pair<int, int>(j, i));
            return o;
        }

        private static Openable GenerateOpenableWall(int i, int j)
        {
            Openable o = new Openable(OpenableType.Wall);
            o.hits = Dice.d6();
            o.board.graphicMetadata = GameContent.openablesMetadata[1].boardMetadata;
            o.board.Type = BoardElementType.Openable;
            AdjustCompactPositionWall(o, new Pair<int, int>(j, i));
            return o;
        }

        private static Openable GenerateOpenableKeyLock(Lock l)
        {
            Openable o = new Openable(OpenableType.KeyLock);
            o.hits = Dice.d6();
            // Every lock's LockID needs a matching entry in openablesMetadata, because Find
            // returns null otherwise and .boardMetadata throws.
            o.board.graphicMetadata = GameContent.openablesMetadata.Find(ll => ll.LockID == l.LockID).boardMetadata;
            o.board.Type = BoardElementType.Openable;
            o.LockID = l.LockID;
            // A new Pair is built from posicao, so the mutation in AdjustCompactPositionWall
            // leaves the lock's own position unchanged.
            AdjustCompactPositionWall(o, new Pair<int, int>(l.posicao.X, l.posicao.Y));
            return o;
        }

        /// <summary>
        /// Mutates the pair it receives. Compact cell X=2, Y=3 becomes X=2*4+1=9, Y=3*4+2=14.
        /// </summary>
        private static void AdjustCompactPositionDoor(Openable o, Pair<int, int> p)
        {
            p.X *= 4;
            p.X += 1;
            p.Y *= 4;
            p.Y += 2;
            o.board.SetWorldAndMapPosition(p);
        }

        /// <summary>
        /// Same scaling as doors but with Y offset by 1, so cell (2, 3) becomes (9, 13). Walls and
        /// key locks both use this offset.
        /// </summary>
        private static void AdjustCompactPositionWall(Openable o, Pair<int, int> p)
        {

            p.X *= 4;
            p.X += 1;
            p.Y *= 4;
            p.Y += 1;
            o.board.SetWorldAndMapPosition(p);
        }


    }
}
