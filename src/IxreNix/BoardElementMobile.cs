using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;

namespace IxreNix
{
    /// <summary>
    /// A board element that walks tile by tile. moveStatus holds the step under way (Idle when
    /// none), frameMoveStatus the way it faces and previousMoveStatus the last step it took.
    /// </summary>
    public class BoardElementMobile : BoardElement, ICloneable
    {
        public BoardElementType Type;
        public bool isPlayer;
        public int PreviousMap { get; set; }
        public Pair<int, int> backupWorldMapPosition = new Pair<int, int>(0, 0);
        public Pair<int, int> dropPosition;

        public Movement moveStatus = Movement.Idle;
        public Movement previousMoveStatus = Movement.Idle;
        public Movement frameMoveStatus = Movement.Idle;
        private int step;

        public Queue<Pair<int, int>> target = new Queue<Pair<int, int>>();
        public List<Tuple<BoardElementType, int>> Surroundings = new List<Tuple<BoardElementType, int>>();

        /// <summary>
        /// The 4x4 block of a compact map the element stands in.
        /// </summary>
        public Pair<int, int> compactWorldMapPosition
        {
            get { return new Pair<int, int>(worldMapPosition.X / 4, worldMapPosition.Y / 4); }
        }

        /// <summary>
        /// While a step is under way the element already holds the tiles it is walking into, so
        /// collision tests see where it is going.
        /// </summary>
        public override Rectangle Square()
        {
            Rectangle r = base.Square();
            r.Offset(Offset(moveStatus));
            return r;
        }

        /// <summary>
        /// The tiles covered plus one tile all round.
        /// </summary>
        public Rectangle ExpandedSquare()
        {
            Rectangle r = base.Square();
            r.Inflate(1, 1);
            return r;
        }

        /// <summary>
        /// True when b touches this element along a side (corners do not count) or overlaps it.
        /// </summary>
        public bool Proximity(BoardElementMobile b)
        {
            Rectangle r = base.Square();
            Rectangle other = b.StandingSquare();
            return new Rectangle(r.X - 1, r.Y, r.Width + 2, r.Height).Intersects(other) ||
                   new Rectangle(r.X, r.Y - 1, r.Width, r.Height + 2).Intersects(other);
        }

        /// <summary>
        /// The side on which b touches this element, or Idle when b is not right beside it.
        /// </summary>
        public Movement InFront(BoardElementMobile b)
        {
            Rectangle r = base.Square();
            Rectangle other = b.StandingSquare();
            if (new Rectangle(r.X, r.Y - 1, r.Width, 1).Intersects(other)) return Movement.Up;
            if (new Rectangle(r.X, r.Bottom, r.Width, 1).Intersects(other)) return Movement.Down;
            if (new Rectangle(r.X - 1, r.Y, 1, r.Height).Intersects(other)) return Movement.Left;
            if (new Rectangle(r.Right, r.Y, 1, r.Height).Intersects(other)) return Movement.Right;
            return Movement.Idle;
        }

        public bool InFront(Movement m, BoardElementMobile b)
        {
            return m != Movement.Idle && InFront(b) == m;
        }

        /// <summary>
        /// Turns the element to face b.
        /// </summary>
        public void SetFrontPosition(BoardElementMobile b)
        {
            Movement m = InFront(b);
            if (m != Movement.Idle)
                frameMoveStatus = m;
        }

        public bool SamePosition(BoardElementMobile b)
        {
            return worldMapPosition.X == b.worldMapPosition.X && worldMapPosition.Y == b.worldMapPosition.Y;
        }

        /// <summary>
        /// A copy standing at p, for testing moves from a position the element is not at.
        /// </summary>
        public BoardElementMobile GenerateMovementProjection(Pair<int, int> p)
        {
            BoardElementMobile projection = (BoardElementMobile)Clone();
            projection.worldMapPosition = new Pair<int, int>(p);
            projection.moveStatus = Movement.Idle;
            return projection;
        }

        /// <summary>
        /// A shallow copy with its own position.
        /// </summary>
        public object Clone()
        {
            BoardElementMobile copy = (BoardElementMobile)MemberwiseClone();
            copy.worldMapPosition = new Pair<int, int>(worldMapPosition);
            return copy;
        }

        /// <summary>
        /// Walks on with the step under way; once graphicMetadata.Speed updates have passed the
        /// element stands on the next tile and is idle again, facing the way it went.
        /// </summary>
        public void Move()
        {
            if (++step < graphicMetadata.Speed)
                return;
            Point offset = Offset(moveStatus);
            worldMapPosition.X += offset.X;
            worldMapPosition.Y += offset.Y;
            previousMoveStatus = frameMoveStatus = moveStatus;
            moveStatus = Movement.Idle;
            step = 0;
        }

        /// <summary>
        /// Drops a step that cannot be taken; the element stays put, facing that way.
        /// </summary>
        public void EndMove()
        {
            if (moveStatus != Movement.Idle)
                previousMoveStatus = frameMoveStatus = moveStatus;
            moveStatus = Movement.Idle;
            step = 0;
        }

        /// <summary>
        /// Stops a step half walked, leaving the element on the tile it stands on.
        /// </summary>
        public void MoveToGrid()
        {
            moveStatus = Movement.Idle;
            step = 0;
        }

        private Rectangle StandingSquare()
        {
            return base.Square();
        }

        private static Point Offset(Movement m)
        {
            switch (m)
            {
                case Movement.Up:
                    return new Point(0, -1);
                case Movement.Down:
                    return new Point(0, 1);
                case Movement.Left:
                    return new Point(-1, 0);
                case Movement.Right:
                    return new Point(1, 0);
                default:
                    return Point.Zero;
            }
        }
    }
}
