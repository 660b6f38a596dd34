// Stand-in for AForge.IntPoint (AForge.NET library): an integer 2-D point with value semantics.
using System;

namespace AForge
{
    [Serializable]
    public struct IntPoint
    {
        public int X;
        public int Y;

        public IntPoint(int x, int y)
        {
            X = x;
            Y = y;
        }

        public float DistanceTo(IntPoint anotherPoint)
        {
            int dx = X - anotherPoint.X;
            int dy = Y - anotherPoint.Y;
            return (float)System.Math.Sqrt((double)dx * dx + (double)dy * dy);
        }

        public static bool operator ==(IntPoint a, IntPoint b) { return a.X == b.X && a.Y == b.Y; }
        public static bool operator !=(IntPoint a, IntPoint b) { return !(a == b); }

        // Widening: every integer point is an exact Point.
        public static implicit operator Point(IntPoint p) { return new Point(p.X, p.Y); }

        // Narrowing: the coordinates are rounded to the nearest integer.
        public static explicit operator IntPoint(Point p)
        {
            return new IntPoint((int)System.Math.Round(p.X), (int)System.Math.Round(p.Y));
        }

        public override bool Equals(object obj)
        {
            return obj is IntPoint && this == (IntPoint)obj;
        }

        public override int GetHashCode()
        {
            return unchecked(X * 397 ^ Y);
        }

        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}", X, Y);
        }
    }
}
