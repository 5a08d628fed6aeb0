/*
 * Keeps the mobile elements of a board and answers movement, collision, drop-position and target
 * questions about them against a BoardMap. Each update, UpdateMove takes every non-idle collider
 * and either moves it or ends its move. The move is allowed only if it passes the map edge, the
 * blocked tiles in the map, and overlap with non-player colliders. Constructing a manager
 * registers it as the static board that BoardPathFinder reads, and the path finders call back into
 * its map and transition checks. Several target helpers treat colliders[0] as the player and
 * compare integer XNA Rectangles built from positions and sizes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework;

namespace IxreNix
{
    public class BoardManager
    {
        public Rectangle window;
        /// <summary>
        /// Mobile elements that UpdateMove advances and that block one another;
        /// CheckTargetSurrounding and AdjustTargetToNeighbourhood take the element at index 0 as
        /// the player.
        /// </summary>
        public List<BoardElementMobile> colliders = new List<BoardElementMobile>();
        /// <summary>
        /// Elements searched by position in SamePosition and Inside; they take no part in the
        /// movement or collision checks.
        /// </summary>
        public List<BoardElement> superposables = new List<BoardElement>();
        /// <summary>
        /// Rebuilt by each CheckSurroundings call, so it holds only the pairs found for the last
        /// element checked, with that element as the first item of every pair.
        /// </summary>
        public List<Tuple<BoardElementMobile, BoardElementMobile>> surroundings = new List<Tuple<BoardElementMobile, BoardElementMobile>>();
        /// <summary>
        /// Supplies the bounds, blocked tiles and transition points that the movement, probe and
        /// transition checks read.
        /// </summary>
        public BoardMap map = new BoardMap();

        public BoardManager()
        {
            // Registers this instance as the static board the path finders consult, so the most
            // recently constructed manager is the one they use.
            BoardPathFinder.boardManager = this;
        }

        public void UpdateMove()
        {
            // Elements are handled one at a time in list order; a failed check ends that element's
            // move through EndMove instead of leaving it pending.
            foreach (BoardElementMobile bem in colliders)
                if (bem.moveStatus != Movement.Idle)
                    if (CanMove(bem))
                        bem.Move();
                    else
                        bem.EndMove();
        }

        private bool CanMove(BoardElementMobile bem)
        {
            // Idle answers true, and any value outside the five listed cases answers false.
            switch (bem.moveStatus)
            {
                case Movement.Idle:
                    return true;
                case Movement.Up:
                    return CanMoveUp(bem);
                case Movement.Down:
                    return CanMoveDown(bem);
                case Movement.Left:
                    return CanMoveLeft(bem);
                case Movement.Right:
                    return CanMoveRight(bem);
            }

            return false;
        }

        public bool CanMoveLeft(BoardElementMobile bem)
        {
            // Left edge: an element already at column 0 cannot step further.
            if (bem.worldMapPosition.X <= 0) return false;
            if (map.BlockedLeft(bem)) return false;
            // CheckCollisions tests the element's current square against the others, not the
            // square it would occupy after the step.
            if (CheckCollisions(bem)) return false;
            return true;
        }

        public bool CanMoveDown(BoardElementMobile bem)
        {
            // Example: with mapHeight 20 and a 2-tall element at Y 17, 17 + 2 = 19 is not above
            // 19, so it may move; at Y 18 the sum is 20 and the move is refused.
            if ((bem.worldMapPosition.Y + bem.graphicMetadata.Size.Y) > (map.mapHeight - 1)) return false;
            if (map.BlockedDown(bem)) return false;
            if (CheckCollisions(bem)) return false;
            return true;
        }

        public bool CanMoveRight(BoardElementMobile bem)
        {
            // Same right-edge bound as ProbeRight: X plus width must not exceed mapWidth - 1.
            if ((bem.worldMapPosition.X + bem.graphicMetadata.Size.X) > (map.mapWidth - 1)) return false;
            if (map.BlockedRight(bem)) return false;
            if (CheckCollisions(bem)) return false;
            return true;
        }

        public bool CanMoveUp(BoardElementMobile bem)
        {
            if (bem.worldMapPosition.Y <= 0) return false;
            if (map.BlockedUp(bem)) return false;
            if (CheckCollisions(bem)) return false;
            return true;
        }

        public void CheckSurroundings(BoardElementMobile bem)
        {
            // Cleared first so pairs found for an earlier element do not linger.
            surroundings.Clear();
            // Only colliders on the same Map as bem are considered, and bem itself is skipped
            // through Equals.
            foreach (BoardElementMobile b in colliders.Where(b => b.Map == bem.Map))
                if (!bem.Equals(b))
                    if (bem.Proximity(b))
                        surroundings.Add(new Tuple<BoardElementMobile, BoardElementMobile>(bem, b));
        }

        public bool CheckDropPosition(BoardElementMobile bem)
        {
            // Probes run below, left, above, right; the first free square wins, and later probes
            // are skipped because dropPosition is no longer null.
            bem.dropPosition = ProbeDown(bem);
            if (bem.dropPosition == null) bem.dropPosition = ProbeLeft(bem);
            if (bem.dropPosition == null) bem.dropPosition = ProbeUp(bem);
            if (bem.dropPosition == null) bem.dropPosition = ProbeRight(bem);
            // Returns false, with dropPosition left null, when all four neighbouring squares are
            // out of range or cover a blocked tile.
            return bem.dropPosition != null;
        }

        /// <summary>
        ///    Check first if it's possible to drop the item below or to the left - this order
        /// </summary>
        private Pair<int, int> ProbeDown(BoardElementMobile bem)
        {
            // The candidate is one full element height below; e.g. a 2x2 element at (4,6) is
            // probed at (4,8), covering rows 8 and 9.
            Pair<int, int> pBelow = (Pair<int, int>)bem.worldMapPosition.Clone();
            Pair<int, int> pSize = (Pair<int, int>)bem.graphicMetadata.Size.Clone();
            pBelow.Y += pSize.Y;
            // A throwaway element carries the candidate position and size so BlockedSquare can
            // test every tile of the footprint.
            BoardElementMobile beBelow = new BoardElementMobile();
            beBelow.worldMapPosition = pBelow;
            beBelow.graphicMetadata.Size = pSize;
            // Rejects a footprint whose bottom would pass the same mapHeight - 1 bound CanMoveDown
            // uses, or that covers any blocked tile; other colliders are not consulted.
            if ((pBelow.Y + pSize.Y) > (map.mapHeight - 1) || map.BlockedSquare(beBelow)) return null;
            return pBelow;
        }

        private Pair<int, int> ProbeLeft(BoardElementMobile bem)
        {
            Pair<int, int> pLeft = (Pair<int, int>)bem.worldMapPosition.Clone();
            Pair<int, int> pSize = (Pair<int, int>)bem.graphicMetadata.Size.Clone();
            // Shifted left by a full element width; only a negative X is rejected, so column 0 is
            // allowed.
            pLeft.X -= pSize.X;
            BoardElementMobile beLeft = new BoardElementMobile();
            beLeft.worldMapPosition = pLeft;
            beLeft.graphicMetadata.Size = pSize;
            if (pLeft.X < 0 || map.BlockedSquare(beLeft)) return null;
            return pLeft;
        }

        private Pair<int, int> ProbeUp(BoardElementMobile bem)
        {
            Pair<int, int> pAbove = (Pair<int, int>)bem.worldMapPosition.Clone();
            Pair<int, int> pSize = (Pair<int, int>)bem.graphicMetadata.Size.Clone();
            // Shifted up by a full element height; only a negative Y is out of range.
            pAbove.Y -= pSize.Y;
            BoardElementMobile beAbove = new BoardElementMobile();
            beAbove.worldMapPosition = pAbove;
            beAbove.graphicMetadata.Size = pSize;
            if (pAbove.Y < 0 || map.BlockedSquare(beAbove)) return null;
            return pAbove;
        }

        private Pair<int, int> ProbeRight(BoardElementMobile bem)
        {
            Pair<int, int> pRight = (Pair<int, int>)bem.worldMapPosition.Clone();
            Pair<int, int> pSize = (Pair<int, int>)bem.graphicMetadata.Size.Clone();
            pRight.X += pSize.X;
            BoardElementMobile beRight = new BoardElementMobile();
            beRight.worldMapPosition = pRight;
            beRight.graphicMetadata.Size = pSize;
            // Uses the mapWidth - 1 bound; e.g. mapWidth 30 and width 2 allow pRight.X up to 27,
            // since 28 + 2 = 30 exceeds 29.
            if ((pRight.X + pSize.X) > (map.mapWidth - 1) || map.BlockedSquare(beRight)) return null;
            return pRight;
        }

        public bool SurroundingTransition(BoardElementMobile bem)
        {
            // Short-circuits in left, up, right, down order, so the remaining directions are
            // skipped once one finds a transition point.
            return SurroundingTransitionLeft(bem) ||
                    SurroundingTransitionUp(bem) ||
                    SurroundingTransitionRight(bem) ||
                    SurroundingTransitionDown(bem);
        }

        public bool SurroundingTransitionLeft(BoardElementMobile bem)
        {
            // Covers the columns just left of the element, as many as its width, on each row it
            // occupies; e.g. a 2x2 element at (5,3) tests columns 4 and 3 on rows 3 and 4.
            for (int j = 0; j < bem.graphicMetadata.Size.Y; j++)
                for (int i = 1; i <= bem.graphicMetadata.Size.X; i++)
                    if(map.TransitionTo(new Pair<int,int>(bem.worldMapPosition.X - i,bem.worldMapPosition.Y + j)) != -1)
                        return true;
            return false;
        }

        public bool SurroundingTransitionUp(BoardElementMobile bem)
        {
            // Tests rows above the element, as many as its height, over columns X - 1 through X +
            // width - 1; e.g. a 2x2 element at (5,3) tests rows 2 and 1 on columns 4, 5 and 6.
            for (int j = 0; j < bem.graphicMetadata.Size.X; j++)
                for (int i = 1; i <= bem.graphicMetadata.Size.Y; i++)
                    if (map.TransitionTo(new Pair<int, int>(bem.worldMapPosition.X + j, bem.worldMapPosition.Y - i)) != -1 ||
                        map.TransitionTo(new Pair<int, int>(bem.worldMapPosition.X + j - 1, bem.worldMapPosition.Y - i)) != -1)
                        return true;
            return false;
        }

        /// <summary>
        /// Scans the piece's own footprint and the column just beyond its right edge, over every
        /// row it covers.
        /// </summary>
        public bool SurroundingTransitionRight(BoardElementMobile bem)
        {
            // Example: a 2x2 element at (5,3) tests columns 5, 6 and 7 on rows 3 and 4.
            for (int j = 0; j < bem.graphicMetadata.Size.Y; j++)
                for (int i = 0; i <= bem.graphicMetadata.Size.X; i++)
                    if (map.TransitionTo(new Pair<int, int>(bem.worldMapPosition.X + i, bem.worldMapPosition.Y + j)) != -1)
                        return true;
            return false;
        }

        public bool SurroundingTransitionDown(BoardElementMobile bem)
        {
            // Tests rows Y + height down to Y + 1 over columns X - 1 through X + width - 1; e.g. a
            // 2x2 element at (5,3) tests rows 5 and 4 on columns 4, 5 and 6.
            for (int j = 0; j < bem.graphicMetadata.Size.X; j++)
                for (int i = 0; i < bem.graphicMetadata.Size.Y; i++)
                    if (map.TransitionTo(new Pair<int, int>(bem.worldMapPosition.X + j, bem.worldMapPosition.Y + bem.graphicMetadata.Size.Y - i)) != -1 ||
                        map.TransitionTo(new Pair<int, int>(bem.worldMapPosition.X + j - 1, bem.worldMapPosition.Y + bem.graphicMetadata.Size.Y - i)) != -1)
                        return true;
            return false;
        }
       
        private bool CheckCollisions(BoardElementMobile bem)
        {
            // Players never count as obstacles; an element collides only with another non-player
            // collider on the same Map whose Square overlaps its own, and XNA's Intersects ignores
            // boxes that merely share an edge.
            return colliders.Exists(b => !bem.Equals(b) && b.Map == bem.Map && !b.isPlayer && bem.Square().Intersects(b.Square()));
        }

        public bool CheckTargetSurrounding(BoardElementType bet) // Target eh REALMENTE a posicao desejada
        {
            // The player is taken to be the first collider; an empty list makes this index throw.
            BoardElementMobile bemPlayer = colliders[0];
            // The target is reduced to a single tile at the point returned by target.Peek().
            Rectangle rectangleTarget = new Rectangle(bemPlayer.target.Peek().X, bemPlayer.target.Peek().Y, 1, 1); 
            // A match needs the given type, the graphic ID the player holds for its front
            // surrounding, and a box of the candidate's width but the player's height that covers
            // the target tile.
            return colliders.Exists(bemComp => 
                                                bemComp.Type == bet 
                                                && 
                                                bemComp.graphicMetadata.ID == bemPlayer.Surroundings[(int)MDirection.Front].Item2 
                                                && 
                                                new Rectangle(bemComp.worldMapPosition.X, bemComp.worldMapPosition.Y, 
                                                              bemComp.graphicMetadata.Size.X, bemPlayer.graphicMetadata.Size.Y).Intersects(rectangleTarget));
        }

        public Pair<int, int> AdjustTargetToNeighbourhood(BoardElementType bet) // Target eh REALMENTE a posicao desejada
        {
            BoardElementMobile bemPlayer = colliders[0];
            // Unlike CheckTargetSurrounding, the target box here has the player's full size.
            Rectangle rectangleTarget = new Rectangle(bemPlayer.target.Peek().X, bemPlayer.target.Peek().Y,
                                                      bemPlayer.graphicMetadata.Size.X, bemPlayer.graphicMetadata.Size.Y);
            BoardElementMobile bemComp = colliders.Find(c =>
                                                            c.Type == bet
                                                            &&
                                                            new Rectangle(c.worldMapPosition.X, c.worldMapPosition.Y,
                                                              c.graphicMetadata.Size.X, bemPlayer.graphicMetadata.Size.Y).Intersects(rectangleTarget));
            // Returns the first matching element's position as a new pair, or (-1, -1) when no
            // element of the type overlaps the target.
            if (bemComp != null) return new Pair<int, int>(bemComp.worldMapPosition.X, bemComp.worldMapPosition.Y);
            return new Pair<int, int>(-1, -1);
        }

        public bool CheckTarget(BoardElementMobile p, BoardElementType bet)
        {
            Rectangle rectangleTarget = new Rectangle(p.worldMapPosition.X, p.worldMapPosition.Y, p.graphicMetadata.Size.X, p.graphicMetadata.Size.Y);
            return colliders.Exists(c =>
                                        c.Type == bet &&
                                        new Rectangle(c.worldMapPosition.X, c.worldMapPosition.Y,
                                                        c.graphicMetadata.Size.X, c.graphicMetadata.Size.Y).Intersects(rectangleTarget));
        }

        public bool CheckTargetOutsideIntersect(BoardElementMobile p, BoardElementType bet)
        {
            Rectangle rectangleTarget = new Rectangle(p.worldMapPosition.X, p.worldMapPosition.Y, p.graphicMetadata.Size.X, p.graphicMetadata.Size.Y);
            return colliders.Where(c1 => c1.Type == bet).ToList().Exists(c =>
                                                {                   
                                                    Rectangle rc = new Rectangle(c.worldMapPosition.X, c.worldMapPosition.Y,
                                                                                 c.graphicMetadata.Size.X, c.graphicMetadata.Size.Y);
                                                    bool intersect = rc.Intersects(rectangleTarget); // autorizado: qualquer ponto atingido pelo retangulo vermelho
                                                    bool CrazyContains = rc.Contains(rectangleTarget); // nao autorizado: retangulo vermelho dentro do retangulo verde
                                                    bool CrazyContains2 = rectangleTarget.Contains(rc); // nao autorizado: retangulo verde dentro do vermelho
                                                    // Only partial overlap counts; e.g. 2x2 boxes at
                                                    // (0,0) and (1,1) overlap without either containing
                                                    // the other, so that pair passes, while a 1x1 box at
                                                    // (0,0) inside the first fails.
                                                    return (intersect && (!(CrazyContains || CrazyContains2)));
                                                });
        }

        public bool CheckTargetInside(BoardElementMobile p, BoardElementType bet)
        {
            // Only the top-left tile of p is tested, as a 1x1 box.
            Rectangle rectangleTarget = new Rectangle(p.worldMapPosition.X, p.worldMapPosition.Y, 1, 1);
            return colliders.Where(c1 => c1.Type == bet).ToList().Exists(c =>
                {                   
                    Rectangle rc = new Rectangle(c.worldMapPosition.X, c.worldMapPosition.Y,
                                                    c.graphicMetadata.Size.X, c.graphicMetadata.Size.Y);
                    bool CrazyContains1 = rc.Contains(rectangleTarget);
                    bool CrazyContains2 = rectangleTarget.Contains(rc);
                    // Example: a 3x2 element at (4,4) spans columns 4-6 and rows 4-5, so it
                    // contains the tile at (6,5); the reverse test holds only when the element
                    // fits inside that one tile.
                    return (CrazyContains1 || CrazyContains2);
                });
        }

        public Pair<int, int> AdjustTargetInside(BoardElementMobile p, BoardElementType bet)
        {
            Rectangle rectangleTarget = new Rectangle(p.worldMapPosition.X, p.worldMapPosition.Y, 1, 1);
            BoardElementMobile bemComp = colliders.Where(c1 => c1.Type == bet).ToList().Find(c =>
                {
                    Rectangle rc = new Rectangle(c.worldMapPosition.X, c.worldMapPosition.Y,
                                                 c.graphicMetadata.Size.X, c.graphicMetadata.Size.Y);
                    bool CrazyContains1 = rc.Contains(rectangleTarget);
                    bool CrazyContains2 = rectangleTarget.Contains(rc);
                    return (CrazyContains1 || CrazyContains2);
                });
            // Snaps to the containing element's origin, or keeps p's own position when no element
            // of the type contains its tile.
            if (bemComp != null) return bemComp.worldMapPosition;
            return p.worldMapPosition;
        }

        public int SamePosition(BoardElement be)
        {
            // Matches the top-left coordinates only; sizes are ignored and the first match in list
            // order wins.
            BoardElement elementPosition = superposables.Find(b => b.worldMapPosition.X == be.worldMapPosition.X &&
                                                                   b.worldMapPosition.Y == be.worldMapPosition.Y);
            if (elementPosition != null) return elementPosition.Index;
            return -1;
        }

        public int Inside(BoardElementMobile bem)
        {
            // Containment in either direction counts, so a smaller element inside bem and a larger
            // one around it both match; -1 means none.
            BoardElement elementInside = superposables.Find(b => b.Square().Contains(bem.Square()) || bem.Square().Contains(b.Square()));
            if (elementInside!=null) return elementInside.Index;
            return -1;
        }
    }
}
