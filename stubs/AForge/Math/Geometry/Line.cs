// Stand-in for AForge.Math.Geometry.Line (AForge.NET library): an infinite straight line
// y = Slope * x + Intercept; a vertical line has an infinite Slope and keeps its X in Intercept.
using System;

namespace AForge.Math.Geometry
{
    public sealed class Line
    {
        private readonly float k;
        private readonly float b;

        private Line(float slope, float intercept)
        {
            if (float.IsInfinity(slope)) slope = float.PositiveInfinity;
            k = slope;
            b = intercept;
        }

        public bool IsVertical { get { return float.IsInfinity(k); } }
        public bool IsHorizontal { get { return k == 0; } }
        public float Slope { get { return k; } }
        public float Intercept { get { return b; } }

        public static Line FromSlopeIntercept(float slope, float intercept)
        {
            return new Line(slope, intercept);
        }

        public static Line FromPoints(Point point1, Point point2)
        {
            if (point1 == point2)
                throw new ArgumentException("The two points are the same point, so they define no line.");
            if (point1.X == point2.X)
                return new Line(float.PositiveInfinity, point1.X);
            float slope = (point2.Y - point1.Y) / (point2.X - point1.X);
            return new Line(slope, point1.Y - slope * point1.X);
        }

        /// <summary>The smaller angle between the two lines, in degrees (0 to 90).</summary>
        public float GetAngleBetweenLines(Line secondLine)
        {
            double a1 = IsVertical ? System.Math.PI / 2 : System.Math.Atan(k);
            double a2 = secondLine.IsVertical ? System.Math.PI / 2 : System.Math.Atan(secondLine.k);
            double d = System.Math.Abs(a1 - a2) * 180.0 / System.Math.PI;
            if (d > 90) d = 180 - d;
            return (float)d;
        }

        /// <summary>The crossing point, or no value for parallel (or identical) lines.</summary>
        public Point? GetIntersectionWith(Line secondLine)
        {
            if (IsVertical && secondLine.IsVertical) return null;
            if (!IsVertical && !secondLine.IsVertical && k == secondLine.k) return null;
            if (IsVertical)
                return new Point(b, secondLine.k * b + secondLine.b);
            if (secondLine.IsVertical)
                return new Point(secondLine.b, k * secondLine.b + b);
            double x = ((double)secondLine.b - b) / ((double)k - secondLine.k);
            return new Point((float)x, (float)(k * x + b));
        }

        /// <summary>The perpendicular distance from the point to the line.</summary>
        public float DistanceToPoint(Point point)
        {
            if (IsVertical) return System.Math.Abs(point.X - b);
            double d = System.Math.Abs((double)k * point.X - point.Y + b) / System.Math.Sqrt((double)k * k + 1);
            return (float)d;
        }

        public static bool operator ==(Line line1, Line line2)
        {
            if (ReferenceEquals(line1, line2)) return true;
            if ((object)line1 == null || (object)line2 == null) return false;
            return line1.k == line2.k && line1.b == line2.b;
        }

        public static bool operator !=(Line line1, Line line2) { return !(line1 == line2); }

        public override bool Equals(object obj)
        {
            return obj is Line && this == (Line)obj;
        }

        public override int GetHashCode() { return k.GetHashCode() * 397 ^ b.GetHashCode(); }

        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "k = {0}, b = {1}", k, b);
        }
    }
}
