// Stand-in for AForge.Math.Geometry.PointsCloud (AForge.NET library): centre of gravity and
// bounding box of a set of integer points.
using System;
using System.Collections.Generic;

namespace AForge.Math.Geometry
{
    public static class PointsCloud
    {
        public static Point GetCenterOfGravity(IEnumerable<IntPoint> cloud)
        {
            long n = 0; double sx = 0, sy = 0;
            foreach (IntPoint p in cloud)
            {
                sx += p.X; sy += p.Y; n++;
            }
            if (n == 0) return new Point(0, 0);
            return new Point((float)(sx / n), (float)(sy / n));
        }

        public static void GetBoundingRectangle(IEnumerable<IntPoint> cloud, out IntPoint minXY, out IntPoint maxXY)
        {
            int minX = int.MaxValue, minY = int.MaxValue, maxX = int.MinValue, maxY = int.MinValue;
            bool any = false;
            foreach (IntPoint p in cloud)
            {
                any = true;
                if (p.X < minX) minX = p.X;
                if (p.Y < minY) minY = p.Y;
                if (p.X > maxX) maxX = p.X;
                if (p.Y > maxY) maxY = p.Y;
            }
            if (!any) throw new ArgumentException("The list of points is empty.");
            minXY = new IntPoint(minX, minY);
            maxXY = new IntPoint(maxX, maxY);
        }
    }
}
