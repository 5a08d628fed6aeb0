using System;

namespace IxreNix
{
    /// <summary>
    /// A mutable pair of values, used for map positions and sizes. Public properties and the
    /// parameterless constructor keep it XML-serialisable.
    /// </summary>
    [Serializable]
    public class Pair<T1, T2> : ICloneable
    {
        public T1 X { get; set; }
        public T2 Y { get; set; }

        public Pair()
        {
        }

        public Pair(T1 x, T2 y)
        {
            X = x;
            Y = y;
        }

        public Pair(Pair<T1, T2> p) : this(p.X, p.Y)
        {
        }

        public object Clone()
        {
            return new Pair<T1, T2>(this);
        }
    }
}
