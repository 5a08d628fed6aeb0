/*
 * Holds one board's tile grid and its metadata, answering which tiles block movement and where the
 * map's transition points lead. Tiles are indexed row first, tiles[y][x], and a tile blocks when
 * its value appears in blockeds. A map is filled either from a file through BoardMapLoad or from
 * the room generator by SetRoom and SetShop. Those two replace the tiles, recompute the size and
 * reset the transitions to one entry. SetRoomsInfo reads the compact grid to record room positions
 * scaled into full-map coordinates.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;

namespace IxreNix
{
    public class Lock
    {
        public int LockID { get; set; }
        public Pair<int, int> posicao;
    }

    public class BoardMap
    {
        public int CurrentMap { get; set; }
        public string Name = string.Empty;
        public bool Renewable = true;
        public int Level, numberOfEnemies, Seed = -1;
        public bool Compact = false;
        public int mapWidth, mapHeight;
        public List<MapTransition> transitions = new List<MapTransition>();
        public List<List<int>> tiles = new List<List<int>>();
        public List<List<int>> compactTiles = new List<List<int>>();
        public List<int> blockeds = new List<int>();
        public List<int> enemies = new List<int>();
        public List<RoomInfo> Rooms = new List<RoomInfo>();
        public Pair<int, int> entry = new Pair<int,int>(15,18);
        public List<Lock> locks = new List<Lock>();

        public RoomGenerator rg = new RoomGenerator();
        public List<int> roomTiles = new List<int>();
        public List<int> shopTiles = new List<int>();


        public BoardMap()
        {
        }

        public bool BlockedTile(int i, int j)
        {
            // Coordinates at or past the width or height count as free; only the upper bounds are
            // tested, so i and j are expected to be non-negative.
            return (i < mapWidth) && (j < mapHeight) && (blockeds.Contains(tiles[j][i]));
        }

        public bool BlockedSquare(BoardElementMobile bem)
        {
            bool blocked = false;

            // Every tile of the footprint is checked without stopping early, and any blocked one
            // marks the whole square blocked.
            for (int i = 0; i < bem.graphicMetadata.Size.X; i++)
                for (int j = 0; j < bem.graphicMetadata.Size.Y; j++)
                    blocked |= BlockedTile(bem.worldMapPosition.X + i, bem.worldMapPosition.Y + j);

            return blocked;
        }

        public bool BlockedLeft(BoardElementMobile bem)
        {
            // Tests column X - 1 on each row the element covers.
            for (int j = 0; j < bem.graphicMetadata.Size.Y; j++)
                if (bem.worldMapPosition.X >= 0)
                    if (BlockedTile(bem.worldMapPosition.X - 1,
                                    bem.worldMapPosition.Y + j))
                        return true;
            return false;
        }

        public bool BlockedUp(BoardElementMobile bem)
        {
            for (int j = 0; j < bem.graphicMetadata.Size.X; j++)
                if (bem.worldMapPosition.Y >= 0)
                    if (BlockedTile(bem.worldMapPosition.X + j, 
                                    bem.worldMapPosition.Y - 1))
                        return true;
            return false;
        }

        public bool BlockedRight(BoardElementMobile bem)
        {
            // Tests the column just past the element's right edge; a column beyond the map reads
            // as free.
            for (int j = 0; j < bem.graphicMetadata.Size.Y; j++)
                    if (BlockedTile(bem.worldMapPosition.X + bem.graphicMetadata.Size.X,
                                    bem.worldMapPosition.Y + j))
                        return true;
            return false;
        }

        public bool BlockedDown(BoardElementMobile bem)
        {
            for (int j = 0; j < bem.graphicMetadata.Size.X; j++)
                    if (BlockedTile(bem.worldMapPosition.X + j,
                                    bem.worldMapPosition.Y + bem.graphicMetadata.Size.Y))
                        return true;
            return false;
        }

        public bool BlockedMove(BoardElementMobile bem, Movement move)
        {
            switch (move)
            {
                // Idle is reported as blocked; a value outside the five cases reports not blocked.
                case Movement.Idle:
                    return true;
                case Movement.Up:
                    return BlockedUp(bem);
                case Movement.Down:
                    return BlockedDown(bem);
                case Movement.Left:
                    return BlockedLeft(bem);
                case Movement.Right:
                    return BlockedRight(bem);
            }
            return false;
        }


        public int TransitionTo(Pair<int,int> p)
        {
            // The first transition whose location equals p wins; -1 means p is no transition
            // point.
            foreach (MapTransition mc in transitions)
                if (p.X == mc.location.X)
                    if (p.Y == mc.location.Y)
                        return mc.map;
            return -1;
        }

        public Pair<int, int> GetOrigin(int prevMap)
        {
            Pair<int, int> ret = new Pair<int, int>(-1,-1);
            // There is no break, so when several transitions lead to prevMap the last one's
            // location is returned; (-1, -1) when none do.
            foreach (MapTransition mc in transitions)
                if (prevMap == mc.map)
                    ret = (Pair<int,int>)mc.location.Clone();
            return ret;
        }

        private MapTransition GetMapTransition(string o)
        {
            // Expects three space-separated integers, x, y and the map index; e.g. "15 18 2" gives
            // location (15,18) leading to map 2. Non-numeric parts, including empty ones from
            // doubled spaces, make Convert.ToInt32 throw.
            List<int> ints = new List<string>(o.Split(' ')).ConvertAll(x => Convert.ToInt32(x));
            return new MapTransition { location = new Pair<int, int>(ints[0], ints[1]), map = ints[2] };
        }

        // Carrega um novo map do Room Generator
        public void SetRoom(int roomFormat, int previousMap)
        {
            CurrentMap = (int)MapsNome.Room;

            tiles = new List<List<int>>();
            tiles = rg.GenerateRoom(roomFormat, Level);
            // Size is read from the generated grid, so it needs at least one row, and the width
            // comes from the first row.
            mapWidth = tiles[0].Count;
            mapHeight = tiles.Count;
            transitions.Clear();
            // Transitions left from the previous map are discarded and replaced by one built from
            // previousMap and the entry point.
            transitions.Add(new MapTransition(previousMap,entry));  // Entrada
            
            Compact = false;
        }

        public void SetShop(int previousMap)
        {
            CurrentMap = (int)MapsNome.Shop;

            tiles = new List<List<int>>();
            // The shop reuses the room generator with the shop format and level 0.
            tiles = rg.GenerateRoom((int)MapsNome.Shop, 0);
            mapWidth = tiles[0].Count;
            mapHeight = tiles.Count;
            transitions.Clear();
            transitions.Add(new MapTransition(previousMap, entry));  // Entrada

            Compact = false;
        }

        public void LoadMapFile(string filename)
        {
            BoardMapLoad bml = new BoardMapLoad(this);
            bml.LoadMapFile(filename);
        }

        public void SetRoomsInfo()
        {
            Rooms = new List<RoomInfo>();
            // Rows are i and columns j, so each point is built as (j, i) before scaling.
            for (int i = 0; i < compactTiles.Count; i++)
                for (int j = 0; j < compactTiles[i].Count; j++)
                    if (roomTiles.Contains(compactTiles[i][j]))
                    {
                        Pair<int,int> p = new Pair<int,int>(j,i);
                        AdjustCompactPositionDoor(p);
                        Rooms.Add(new RoomInfo(p));
                    }
        }

        public int VisitRoom(Pair<int, int> p)
        {
            // Returns the room's index in Rooms, or -1 when no room sits exactly at p.
            return Rooms.FindIndex(r => (r.position.X == p.X) && (r.position.Y == p.Y));
        }

        public void AdjustCompactPositionDoor(Pair<int, int> p)
        {
            // Mutates p in place: compact (3,2) becomes (3*4+1, 2*4+2) = (13,10).
            p.X *= 4; p.X += 1;
            p.Y *= 4; p.Y += 2;
        }
    }

}
