/*
 * Builds random mazes and picks movement directions for mobile elements. BoardMapGenerator runs a
 * randomized depth-first search over a width by height grid of cells. Each cell's open sides are
 * held as a four-flag string in BoardMapNode and as a digit code in matrix. The cells are then
 * expanded into a tile grid where 1 is wall and 0 is floor, and a few extra walls are opened to
 * add loops. BoardPathFinder is static and uses the BoardManager most recently registered by that
 * class's constructor. Its methods either pick a random free direction or delegate to search
 * classes, falling back from a Manhattan search to Dijkstra.
 */
using System;
using System.Text;
using System.Collections.Generic;
using Microsoft.Xna.Framework;

namespace IxreNix
{
    class BoardMapNode
    {
        public Pair<int, int> position = new Pair<int, int>();
        public string value = "0000"; // top, right, bottom, left - a ordem eh importante
        /// <summary>
        /// Direction of the step from the node that discovered this one; SetValueTarget reads it to
        /// open the side facing back.
        /// </summary>
        public Movement direction;

        public int ToInt()
        {
            // Each open side becomes a digit, 1 top, 2 right, 3 bottom, 4 left, written in that
            // order; e.g. "1010" gives 13, and any string not listed gives 0.
            switch (value)
            {
                case "0000":
                    return 0;
                case "1000":
                    return 1;
                case "0100":
                    return 2;
                case "0010":
                    return 3;
                case "0001":
                    return 4;
                case "1100":
                    return 12;
                case "1010":
                    return 13;
                case "1001":
                    return 14;
                case "0110":
                    return 23;
                case "0101":
                    return 24;
                case "0011":
                    return 34;
                case "1110":
                    return 123;
                case "1101":
                    return 124;
                case "1011":
                    return 134;
                case "0111":
                    return 234;
                case "1111":
                    return 1234;
            }
            return 0;
        }

        /// <summary>
        /// Opens the side facing the given move and returns the new string without storing it; e.g.
        /// Right sets index 1.
        /// </summary>
        public string SetValueSource(Movement direction)
        {
            StringBuilder sb = new StringBuilder(value);
            
            switch (direction)
            { 
                case Movement.Up:
                    sb[0] = '1';
                    break;
                case Movement.Down:
                    sb[2] = '1';
                    break;
                case Movement.Left:
                    sb[3] = '1';
                    break;
                case Movement.Right:
                    sb[1] = '1';
                    break;
            }

            return sb.ToString();
        }

        /// <summary>
        /// Opens the side opposite the node's own direction, where the discovering cell lies; a
        /// node reached by moving Up gets its bottom flag.
        /// </summary>
        public string SetValueTarget()
        {
            StringBuilder sb = new StringBuilder(value);
            switch (direction)
            {
                case Movement.Up:
                    sb[2] = '1';
                    break;
                case Movement.Down:
                    sb[0] = '1';
                    break;
                case Movement.Left:
                    sb[1] = '1';
                    break;
                case Movement.Right:
                    sb[3] = '1';
                    break;
            }
            return sb.ToString();
        }
    }

    public class BoardMapGenerator
    {
        private int width, height;
        Stack<BoardMapNode> nodes = new Stack<BoardMapNode>();
        List<BoardMapNode> neighbours = new List<BoardMapNode>();
        public List<List<int>> matrix = new List<List<int>>();
        public List<List<int>> maze = new List<List<int>>();

        public void Generate(int w, int h)
        {
            Initialize(w,h);

            // A cell counts as visited once its matrix value is non-zero, so the start cell is
            // only marked when its first passage is carved.
            nodes.Push(StartNode(0,0));
            while (nodes.Count > 0)
            {
                // A popped cell with no unvisited neighbours is dropped, which backtracks to the
                // cell beneath it on the stack.
                BoardMapNode current = nodes.Pop();
                GetNeighbours(current);

                if (neighbours.Count > 0)
                {
                    int neighbourIndex = Dice.RandomBetweenInt(0, neighbours.Count - 1);
                    BoardMapNode chosen = neighbours[neighbourIndex];
                    current.value = current.SetValueSource(chosen.direction);
                    chosen.value = chosen.SetValueTarget();
                    // Current goes back under the chosen neighbour, so the search goes deeper
                    // first and returns to current later for its other neighbours.
                    nodes.Push(current);
                    nodes.Push(chosen);
                    // Cleared only here; when no neighbour was found the list is already empty.
                    neighbours.Clear();
                    // Both cells are written, so the passage is recorded on each side and both
                    // count as visited.
                    matrix[current.position.Y][current.position.X] = current.ToInt();
                    matrix[chosen.position.Y][chosen.position.X] = chosen.ToInt();
                }
            }
            SetFinish();
            ExpandToMap();
            SetBraidFactor(0.1f);
        }

        /// <summary>
        /// Builds a new BoardMap around the expanded maze on every read; maze[0] requires Generate
        /// to have run first.
        /// </summary>
        public BoardMap Map { get { return new BoardMap { tiles = maze, mapHeight = maze.Count , mapWidth = maze[0].Count}; } }

        /// <summary>
        /// Inverse of BoardMapNode.ToInt, turning a digit code back into top, right, bottom, left
        /// flags; unknown codes give "0000".
        /// </summary>
        public string ToString(int v)
        {
            switch (v)
            {
                case 0:
                    return "0000";
                case 1:
                    return "1000";
                case 2:
                    return "0100";
                case 3:
                    return "0010";
                case 4:
                    return "0001";
                case 12:
                    return "1100";
                case 13:
                    return "1010";
                case 14:
                    return "1001";
                case 23:
                    return "0110";
                case 24:
                    return "0101";
                case 34:
                    return "0011";
                case 123:
                    return "1110";
                case 124:
                    return "1101";
                case 134:
                    return "1011";
                case 234:
                    return "0111";
                case 1234:
                    return "1111";
            }
            return "0000";
        }

        private void ExpandToMap()
        {
            // Cell (row i, column j) sits at maze tile (2i+1, 2j+1).
            for (int i = 0; i < matrix.Count; i++)
                for (int j = 0; j < matrix[i].Count; j++)
                {
                    string value = ToString(matrix[i][j]);
                    // Only the top and left flags are written; a right or bottom passage is also
                    // the neighbour's left or top flag, so the neighbour clears that wall. E.g.
                    // cell (1,2) with "1001" clears maze[2][5] and maze[3][4].
                    maze[i * 2][j * 2 + 1] = (value[0] == '1') ? 0 : 1;
                    maze[i * 2 + 1][j * 2] = (value[3] == '1') ? 0 : 1;
                }
        }

        private void SetBraidFactor(float f)
        {
            int w = width * 2;
            int h = height * 2;
            // Example: width 10 and height 8 give w 20 and h 16, 320 / 8 = 40, and (int)(0.1 * 40)
            // = 4 walls to remove.
            int numberToKnock = w * h / 8;
            int toKnock = (int)(f*numberToKnock);

            while (toKnock > 0)
            {
                int i = Dice.RandomBetweenInt(1, w - 2);
                int j = Dice.RandomBetweenInt(1, h - 2);
                // Only a wall tile away from the outer border is considered.
                if (i != 0 && i != (width * 2 - 1) && j != 0 && j != (height * 2 - 1) && maze[j][i] == 1)
                {
                    // A wall qualifies when it separates two floor tiles on opposite sides while
                    // its other two neighbours are walls; clearing it joins two corridors into a
                    // loop.
                    bool horizontalHole = (maze[j + 1][i] == 0 && maze[j - 1][i] == 0 && maze[j][i + 1] == 1 && maze[j][i - 1] == 1);
                    bool verticalHole = (maze[j][i + 1] == 0 && maze[j][i - 1] == 0 && maze[j + 1][i] == 1 && maze[j - 1][i] == 1);
                    if(horizontalHole || verticalHole)
                    { 
                        maze[j][i] = 0;
                        toKnock--;
                    }
                }
            }
        }
        
        private void SetFinish()
        {
        }

        private void GetNeighbours(BoardMapNode c)
        {
            // Candidates are built in up, left, down, right order, each carrying the direction of
            // the step from c.
            BoardMapNode u = new BoardMapNode { position = new Pair<int, int>(c.position.X, c.position.Y - 1), direction = Movement.Up };
            AddValidNeighbour(u);
            u = new BoardMapNode { position = new Pair<int, int>(c.position.X - 1, c.position.Y), direction = Movement.Left };
            AddValidNeighbour(u);
            u = new BoardMapNode { position = new Pair<int, int>(c.position.X, c.position.Y + 1), direction = Movement.Down };
            AddValidNeighbour(u);
            u = new BoardMapNode { position = new Pair<int, int>(c.position.X + 1, c.position.Y), direction = Movement.Right };
            AddValidNeighbour(u);
        }

        private void AddValidNeighbour(BoardMapNode u)
        {
            // A neighbour is valid when it lies inside the grid and is still unvisited, that is,
            // its matrix value is 0.
            if (u.position.X >= 0 && u.position.X < width &&
                u.position.Y >= 0 && u.position.Y < height &&
                matrix[u.position.Y][u.position.X] == 0)
                neighbours.Add(u);
        }

        private BoardMapNode StartNode(int x, int y)
        {
            return new BoardMapNode {position = new Pair<int, int>(x,y)};
        }

        void Initialize(int w, int h)
        {
            width = w;
            height = h;
            GenerateMatrix();
            GenerateMaze();
        }

        private void GenerateMaze()
        {
            // The grid has 2h+1 rows by 2w+1 columns; tiles with both coordinates odd are cell
            // floors (0) and all others start as walls (1). E.g. width 2, height 1 gives 3 rows of
            // 5 with floors at [1][1] and [1][3].
            for (int i = 0; i < height * 2 + 1; i++)
            {
                List<int> line = new List<int>();
                for (int j = 0; j < width*2+1; j++)
                {
                    if (j % 2 == 1 && i % 2 == 1 && i != height*2)
                            line.Add(0);
                    else
                        line.Add(1);
                }
                maze.Add(line);
            }
        }

        private void GenerateMatrix()
        {
            for(int i=0;i<height;i++)
            {
                List<int> line = new List<int>();
                for (int j = 0; j < width; j++)
                    line.Add(0);
                // Cada valor representa os caminhos possiveis
                // top, right, bottom, left
                matrix.Add(line);
            }
        }
    }

    public static class BoardPathFinder
    {
        private const int MAXDIJKSTRA = 500;
        /// <summary>
        /// Null until a BoardManager is constructed; Cretin reads the map and transitions through
        /// it, and the other finders are built with it.
        /// </summary>
        public static BoardManager boardManager = null;

        public static Movement Cretin(BoardElementMobile bem)
        {
            // Enum.GetValues lists the movements in order of their underlying values.
            List<Movement> possibleMoves = new List<Movement>((Movement[])Enum.GetValues(typeof(Movement)));

            // Index 0 is never drawn; each rejected movement is removed and the upper bound drops
            // by one, so after Count - 1 attempts the method returns Idle.
            for (int i = possibleMoves.Count-1; i > 0; i--)
            {
                int direction = Dice.RandomBetweenInt(1, i);
                Movement movement = possibleMoves[direction];
                // Up and Down are also refused when SurroundingTransitionUp or
                // SurroundingTransitionDown finds a transition point; Left and Right face only the
                // blocked-tile check.
                if (boardManager.map.BlockedMove(bem, movement) ||
                    (movement == Movement.Down && boardManager.SurroundingTransitionDown(bem)) ||
                    (movement == Movement.Up && boardManager.SurroundingTransitionUp(bem)))
                    possibleMoves.RemoveAt(direction);
                else
                    return possibleMoves[direction];
            }
            return Movement.Idle;
        }

        public static Movement Smart(BoardElementMobile bem)
        {
            // Delegates to BoardPathFinderPersecute, created anew on each call with the shared
            // board.
            BoardPathFinderPersecute bpfp = new BoardPathFinderPersecute(boardManager);
            return bpfp.DoIt(bem);
        }

        public static Movement Wise(BoardElementMobile bem)
        {
            BoardPathFinderManhatan bpfm = new BoardPathFinderManhatan(boardManager);
            Movement movement = Movement.Idle;
            // The Manhattan search runs first; Dijkstra runs only when it answers Idle.
            if((movement = bpfm.DoIt(bem)) == Movement.Idle)
            {
                Pair<int, int> target = new Pair<int, int>(bem.target.Peek().X, bem.target.Peek().Y);
                if (boardManager.map.Compact)
                {
                    // On a compact map, a target more than 6 tiles away on either axis uses the
                    // compact Dijkstra; e.g. target (20,5) from (12,5) differs by 8 in X. Closer
                    // targets, and all targets on non-compact maps, use the regular one.
                    if (Math.Abs(target.X - bem.worldMapPosition.X) > 6
                        ||
                        Math.Abs(target.Y - bem.worldMapPosition.Y) > 6)
                    {
                        BoardPathFinderDijkstraCompact bpfdCompact = new BoardPathFinderDijkstraCompact(boardManager);
                        return bpfdCompact.DoIt(bem);
                    }
                }
                BoardPathFinderDijkstra bpfd = new BoardPathFinderDijkstra(boardManager);
                movement = bpfd.DoIt(bem);
            }
            return movement;
        }
    }
}
