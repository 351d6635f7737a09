using System;
using System.Linq;

namespace GalneVio
{
    /// <summary>
    /// Provides a collection of line-/polyline-related repetative calculations.
    /// </summary>
    public sealed class MathHelper
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="MathHelper"/> class.
        /// </summary>
        public MathHelper()
        {
        }

        /// <summary>
        /// Calculates and returns the distance from a vertex to an edge (polyline).
        /// </summary>
        /// <param name="point">A reference to a <see cref="T:GalneVio.PointD"/> instance (vertex).</param>
        /// <param name="a">A reference to a <see cref="T:GalneVio.PointD"/> instance (start of edge/polyline).</param>
        /// <param name="b">A reference to a <see cref="T:GalneVio.PointD"/> instance (end of edge/polyline).</param>
        /// <returns></returns>
        public static double DistanceFromPointToLine(PointD point, ref PointD a, ref PointD b)
        {
            // The point is projected onto segment ab: c1 is the dot product of (point - a) with
            // ab, and c2 is |ab|². If c1 < 0 the nearest point is a; if c1 > c2 it is b. Example:
            // a=(0,0), b=(4,0), point (2,3) gives c1=8, c2=16 and distance |4·(0-3)|/4 = 3.
            double distsq = 0.0f;
            double vx = b.X - a.X;
            double vy = b.Y - a.Y;

            double c1 = ((point.X - a.X) * vx) + ((point.Y - a.Y) * vy);

            if (c1 < 0)
            {
                vx = point.X - a.X;
                vy = point.Y - a.Y;
                distsq = vx * vx + vy * vy;
                return Math.Sqrt(distsq);
            }

            double c2 = vx * vx + vy * vy;

            if (c1 > c2)
            {
                vx = point.X - b.X;
                vy = point.Y - b.Y;
                distsq = vx * vx + vy * vy;
                return Math.Sqrt(distsq);
            }

            // For a zero-length segment c1 and c2 are both 0, so neither branch above is taken and
            // this is 0/0, giving NaN.
            return Math.Abs((vx * (a.Y - point.Y) - (a.X - point.X) * vy)) / Math.Sqrt((vx * vx) + (vy * vy));
        }

        /// <summary>
        /// Returns the distance between two vertices/points.
        /// </summary>
        /// <param name="p1">A <see cref="T:GalneVio.PointD"/> value.</param>
        /// <param name="p2">A <see cref="T:GalneVio.PointD"/> value.</param>
        /// <returns></returns>
        public static double LineLength(PointD p1, PointD p2)
        {
            double distsq = 0.0f;
            double vx = p2.X - p1.X;
            double vy = p2.Y - p1.Y;

            distsq = vx * vx + vy * vy;
            return Math.Sqrt(distsq);
        }

        /// <summary>
        /// Extrapolates the edge's costs to the new <see cref="T:GalneVio.Polyline"/>..
        /// </summary>
        /// <param name="edge">The edge.</param>
        /// <param name="derived">The derived part of the polyline (edge).</param>
        /// <returns></returns>
        public static double ExtrapolateCosts(NetworkEdge edge, Polyline derived)
        {
            // Cost is scaled by length share: an edge costing 100 over length 400 gives 25 for a
            // part 100 long. A zero-length edge polyline gives infinity or NaN.
            return edge.Tag * (derived.GetLength() / edge.Polyline.GetLength());
        }
    }
}
