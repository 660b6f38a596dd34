// Stand-in for AForge.Math.Geometry.LineSegment (AForge.NET library): the segment between two
// points, convertible to the Line through them.
using System;

namespace AForge.Math.Geometry
{
    public sealed class LineSegment
    {
        private readonly Point start;
        private readonly Point end;

        public LineSegment(Point start, Point end)
        {
            this.start = start;
            this.end = end;
        }

        public Point Start { get { return start; } }
        public Point End { get { return end; } }
        public float Length { get { return start.DistanceTo(end); } }

        public static implicit operator Line(LineSegment segment)
        {
            if ((object)segment == null) return null;
            return Line.FromPoints(segment.start, segment.end);
        }

        /// <summary>The distance from the point to the nearest point of the segment.</summary>
        public float DistanceToPoint(Point point)
        {
            double dx = end.X - start.X, dy = end.Y - start.Y;
            if (dx == 0 && dy == 0) return point.DistanceTo(start);
            double t = ((point.X - start.X) * dx + (point.Y - start.Y) * dy) / (dx * dx + dy * dy);
            if (t <= 0) return point.DistanceTo(start);
            if (t >= 1) return point.DistanceTo(end);
            var foot = new Point((float)(start.X + t * dx), (float)(start.Y + t * dy));
            return point.DistanceTo(foot);
        }

        /// <summary>The point where the two segments cross, or no value when they do not meet
        /// (parallel segments included).</summary>
        public Point? GetIntersectionWith(LineSegment other)
        {
            double x1 = start.X, y1 = start.Y, x2 = end.X, y2 = end.Y;
            double x3 = other.start.X, y3 = other.start.Y, x4 = other.end.X, y4 = other.end.Y;
            double den = (x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4);
            // Parallel segments always give null here, even when they lie on one line. AForge
            // instead returns the shared end point of collinear segments that only touch, and
            // throws InvalidOperationException for collinear segments that overlap.
            if (den == 0) return null;
            double t = ((x1 - x3) * (y3 - y4) - (y1 - y3) * (x3 - x4)) / den;
            double u = ((x1 - x3) * (y1 - y2) - (y1 - y3) * (x1 - x2)) / den;
            const double eps = 1e-6;
            if (t < -eps || t > 1 + eps || u < -eps || u > 1 + eps) return null;
            return new Point((float)(x1 + t * (x2 - x1)), (float)(y1 + t * (y2 - y1)));
        }

        public static bool operator ==(LineSegment a, LineSegment b)
        {
            if (ReferenceEquals(a, b)) return true;
            if ((object)a == null || (object)b == null) return false;
            return a.start == b.start && a.end == b.end;
        }

        public static bool operator !=(LineSegment a, LineSegment b) { return !(a == b); }

        public override bool Equals(object obj)
        {
            return obj is LineSegment && this == (LineSegment)obj;
        }

        public override int GetHashCode() { return start.GetHashCode() * 397 ^ end.GetHashCode(); }

        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "({0}) -> ({1})", start, end);
        }
    }
}
