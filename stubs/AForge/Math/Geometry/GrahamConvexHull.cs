// Stand-in for AForge.Math.Geometry.IConvexHullAlgorithm and GrahamConvexHull (AForge.NET
// library): the convex hull of a set of integer points.
using System;
using System.Collections.Generic;
using System.Linq;

namespace AForge.Math.Geometry
{
    public interface IConvexHullAlgorithm
    {
        List<IntPoint> FindHull(List<IntPoint> points);
    }

    /// <summary>Convex hull by sorting the points and building the lower and upper chains
    /// (a Graham-type scan). Returns the hull's vertices in order, without collinear points.</summary>
    public class GrahamConvexHull : IConvexHullAlgorithm
    {
        public List<IntPoint> FindHull(List<IntPoint> points)
        {
            var pts = points.Distinct().OrderBy(p => p.X).ThenBy(p => p.Y).ToList();
            if (pts.Count < 3) return pts;

            var hull = new List<IntPoint>(2 * pts.Count);
            // lower chain
            foreach (var p in pts)
            {
                while (hull.Count >= 2 && Cross(hull[hull.Count - 2], hull[hull.Count - 1], p) <= 0)
                    hull.RemoveAt(hull.Count - 1);
                hull.Add(p);
            }
            // upper chain
            int lowerCount = hull.Count + 1;
            for (int i = pts.Count - 2; i >= 0; i--)
            {
                var p = pts[i];
                while (hull.Count >= lowerCount && Cross(hull[hull.Count - 2], hull[hull.Count - 1], p) <= 0)
                    hull.RemoveAt(hull.Count - 1);
                hull.Add(p);
            }
            hull.RemoveAt(hull.Count - 1);
            return hull;
        }

        private static long Cross(IntPoint o, IntPoint a, IntPoint b)
        {
            return (long)(a.X - o.X) * (b.Y - o.Y) - (long)(a.Y - o.Y) * (b.X - o.X);
        }
    }
}
