/*
 * Holds an ordered list of 2D points and a data index, and offers measuring, cutting, snapping and
 * joining on it. Every constructor passes through the point-array constructor, which drops
 * consecutive duplicate points, so neighbouring stored points always differ. The cutting methods
 * walk the segments from either end, using a reversed copy for the end, and return new Polyline
 * instances. Point distances come from MathHelper. SnapPoint also projects the point onto the
 * nearest segment itself.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace GalneVio
{
    /// <summary>
    /// 多线要素
    /// </summary>
    public class Polyline
    {
        /// <summary>
        /// Never empty after construction, and consecutive entries always differ; both follow from
        /// the constructor below.
        /// </summary>
        private PointD[] _points;

        /// <summary>
        /// 多线段要素构造函数
        /// </summary>
        /// <param name="points">多线段要素点</param>
        public Polyline(PointD[] points)
            : this(points, -1)
        {
        }

        /// <summary>
        /// 多线段要素构造函数
        /// </summary>
        /// <param name="points">多线段要素点</param>
        /// <param name="dataIndex">数据索引</param>
        public Polyline(PointD[] points, int dataIndex)
        {
            // Keeps the first point and then each point that differs from the last kept one, so
            // (A, A, B, A) becomes (A, B, A); equality is PointD's field-by-field comparison of
            // exact doubles. An empty array throws here, since points[0] is read unconditionally.
            List<PointD> uniqPoints = new List<PointD>();
            uniqPoints.Add(points[0]);
            for (int i = 1; i < points.Length; i++)
            {
                if (!uniqPoints[uniqPoints.Count - 1].Equals(points[i]))
                {
                    uniqPoints.Add(points[i]);
                }
            }
            _points = uniqPoints.ToArray();
            this.DataIndex = dataIndex;
        }

        /// <summary>
        /// Joins polylines whose end and start points meet into one polyline (see MergeConnectedPolylines).
        /// </summary>
        public Polyline(IEnumerable<Polyline> polylines)
            : this(MergeConnectedPolylines(polylines)._points)
        {
        }

        /// <summary>
        /// 数据索引
        /// </summary>
        public int DataIndex { get; set; }

        /// <summary>
        /// 起始结点
        /// </summary>
        public PointD FromNode
        {
            get { return _points.Length >= 1 ? _points[0] : new PointD(); }
        }

        /// <summary>
        /// 终止结点
        /// </summary>
        public PointD ToNode
        {
            get { return _points.Length >= 1 ? _points[_points.Length - 1] : new PointD(); }
        }

        /// <summary>
        /// 点数量
        /// </summary>
        public int Count
        {
            get { return _points.Length; }
        }

        /// <summary>
        /// 点集合
        /// </summary>
        public IEnumerable<PointD> Points
        {
            get { return _points; }
        }

        /// <summary>
        /// 根据索引获取点。注意：该点并非是输入的点，其坐标值可能会更改（投影至原线）。
        /// </summary>
        /// <param name="index">索引</param>
        public PointD this[int index]
        {
            get { return _points[index]; }
        }

        /// <summary>
        /// 获取长度
        /// </summary>
        public double GetLength()
        {
            double length = 0;
            // Sums the Euclidean length of each segment; for (0,0), (3,4), (3,8) that is 5 + 4 =
            // 9, and a single-point line gives 0.
            for (int i = 0; i < _points.Length - 1; i++)
            {
                PointD p1 = _points[i];
                PointD p2 = _points[i + 1];
                double dx = p2.X - p1.X;
                double dy = p2.Y - p1.Y;
                length += Math.Sqrt(dx * dx + dy * dy);
            }
            return length;
        }

        /// <summary>
        /// 获取要素范围
        /// </summary>
        public PointD[] GetExtent()
        {
            // Returns two points: the smallest X and Y as the first corner, the largest X and Y as
            // the second.
            double xMin = this._points.Min(a => a.X);
            double yMin = this._points.Min(a => a.Y);
            double xMax = this._points.Max(a => a.X);
            double yMax = this._points.Max(a => a.Y);
            return new PointD[] {
                new PointD() { 
                     X = xMin,
                     Y = yMin
                },
                new PointD() { 
                     X = xMax,
                     Y = yMax
                }
            };
        }
        /// <summary>
        /// 获取子多线段要素
        /// </summary>
        /// <param name="distance">距离</param>
        /// <param name="fromBeginning">是否是从起始结点开始</param>
        public Polyline GetSubpolyline(double distance, bool fromBeginning)
        {
            List<PointD> points = new List<PointD>();


            PointD[] points2 = null;
            double Distance = distance;
            if (fromBeginning)
            {
                points2 = _points;
            }
            else
            {
                // Enumerable.Reverse followed by ToArray builds a reversed copy, so _points keeps
                // its order.
                points2 = _points.Reverse().ToArray();
            }
            points.Add(points2[0]);
            for (int i = 0; i < points2.Length - 1; i++)
            {
                PointD p1 = points2[i];
                PointD p2 = points2[i + 1];
                double dx = p2.X - p1.X;
                double dy = p2.Y - p1.Y;
                double length = Math.Sqrt(dx * dx + dy * dy);

                // Whole segments are consumed while the remaining distance exceeds them; the first
                // segment at least as long gets a point interpolated along it and the walk stops.
                // For (0,0), (3,4), (3,8) and distance 7: 7 > 5 leaves 2 and adds (3,4), then 2 /
                // 4 = 0.5 gives (3,6). A distance longer than the line keeps every point.
                if (Distance > length)
                {
                    Distance = Distance - length;
                    points.Add(p2);
                }
                else
                {
                    double percent = Distance / length;
                    PointD p3 = new PointD();
                    p3.X = p1.X + dx * percent;
                    p3.Y = p1.Y + dy * percent;
                    points.Add(p3);
                    break;
                }
            }
            return new Polyline(points.ToArray(), this.DataIndex);
        }

        /// <summary>
        /// 获取子多线段要素
        /// </summary>
        /// <param name="offset">偏移量</param>
        /// <param name="distance">距离</param>
        /// <param name="fromBeginning">是否是从当前线起始结点开始截长度为length的线</param>
        public Polyline GetSubpolyline(double offset, double distance, bool fromBeginning)
        {
            Polyline offsetPolyline = this.GetSubpolyline(offset, fromBeginning);

            List<PointD> points = new List<PointD>();

            PointD[] points2 = null;
            double Distance = distance;
            if (fromBeginning)
            {
                points2 = _points;
            }
            else
            {
                points2 = _points.Reverse().ToArray();
            }

            // The prefix holds points2[0..k] plus the interpolated point on segment k, so Count -
            // 2 is k, the segment where the walk resumes. For (0,0), (3,4), (3,8) with offset 2
            // and distance 4, the prefix is (0,0), (1.2,1.6), index1 is 0, 3 units reach (3,4) and
            // a quarter of the next segment ends at (3,5).
            int index1 = offsetPolyline.Count - 2;
            points.Add(offsetPolyline.ToNode);

            for (int i = index1; i < points2.Length - 1; i++)
            {
                PointD p1;
                // On the first segment the walk starts from the offset point instead of the
                // segment's original start.
                if (i == index1)
                    p1 = offsetPolyline.ToNode;
                else
                    p1 = points2[i];

                PointD p2 = points2[i + 1];
                double dx = p2.X - p1.X;
                double dy = p2.Y - p1.Y;
                double length = Math.Sqrt(dx * dx + dy * dy);

                if (Distance > length)
                {
                    Distance = Distance - length;
                    points.Add(p2);
                }
                else
                {
                    double percent = Distance / length;
                    PointD p3 = new PointD();
                    p3.X = p1.X + dx * percent;
                    p3.Y = p1.Y + dy * percent;
                    points.Add(p3);
                    break;
                }
            }
            return new Polyline(points.ToArray(), this.DataIndex);
        }

        /// <summary>
        /// 获取子多线段要素
        /// </summary>
        /// <param name="point">截止点</param>
        /// <param name="fromBeginning">是否是从起点开始截止</param>
        public Polyline GetSubpolyline(PointD point, bool fromBeginning)
        {

            List<PointD> points = new List<PointD>();

            PointD[] points2 = null;
            if (fromBeginning)
            {
                points2 = _points;
            }
            else
            {
                points2 = _points.Reverse().ToArray();
            }

            bool close = false;
            points.Add(points2[0]);
            for (int i = 0; i < points2.Length - 1; i++)
            {
                PointD p1 = points2[i];
                PointD p2 = points2[i + 1];
                // The first segment within 0.01 of the point ends the walk, and the given point
                // itself, not a projection, becomes the last point.
                double offset = MathHelper.DistanceFromPointToLine(point, ref p1, ref p2);
                close = offset <= 0.01;
                if (close)
                {
                    points.Add(point);
                    break;
                }
                else
                {
                    points.Add(p2);
                }
            }
            if (close)
            {
                return new Polyline(points.ToArray(), this.DataIndex);
            }
            else
            {
                // No segment came within 0.01 of the point, so callers get null.
                return null;
            }
        }

        /// <summary>
        /// 计算点与线段距离
        /// </summary>
        public double GetDistanceFromPoint(PointD point)
        {
            double dist = double.MaxValue;
            // Takes the smallest MathHelper distance over all segments; a single-point line has no
            // segments and returns double.MaxValue.
            for (int i = 0; i < _points.Length - 1; i ++ )
            {
                dist = Math.Min(dist, MathHelper.DistanceFromPointToLine(point, ref _points[i], ref _points[i + 1]));
            }
            return dist;
        }

        /// <summary>
        /// 计算点与线段距离
        /// </summary>
        public double GetDistanceFromPoint(double x, double y)
        {
            PointD point = new PointD(x, y);
            return GetDistanceFromPoint(point);
        }

        /// <summary>
        /// 点捕捉
        /// </summary>
        /// <returns>捕捉结果</returns>
        public SnappedPoint SnapPoint(double x, double y)
        {
            double minDist = double.MaxValue;
            double dist = 0;
            double segStart = 0;
            int index = 0;
            PointD p = new PointD(x, y);
            // Finds the nearest segment (the first one on ties, since the comparison is strict)
            // and records in dist the length along the line up to that segment's start.
            for (int i = 0; i < _points.Length - 1; i++)
            {
                double dist2 = MathHelper.DistanceFromPointToLine(p, ref _points[i], ref _points[i + 1]);

                if (minDist > dist2)
                {
                    minDist = dist2;
                    index = i;
                    dist = segStart;
                }
                segStart += MathHelper.LineLength(_points[i], _points[i + 1]);
            }


            #region 计算垂足
            // A single-point line leaves index at 0, so reading _points[1] throws
            // IndexOutOfRangeException.
            PointD p1 = _points[index];
            PointD p2 = _points[index + 1];
            PointD p3 = p;

            //重新计算点的X,Y坐标
            double x1 = (p2.X - p1.X);
            double y1 = (p2.Y - p1.Y);
            double _t = x1 * x1 + y1 * y1;
            double _x = p1.X;
            double _y = p1.Y;
            // Foot of the perpendicular from p onto the line through p1 and p2, that is p1 + t(p2
            // − p1) with t = ((p − p1)·(p2 − p1)) / _t; _t is never zero because neighbouring
            // points differ. For segment (0,0)–(4,0) and p (2,3), _t is 16 and the result is
            // (2,0).
            PointD snappedPoint = new PointD(
                (_x * y1 * y1 + p3.X * x1 * x1 - x1 * (_y - p3.Y) * y1) / _t,
                (_y * x1 * x1 + p3.Y * y1 * y1 - x1 * (_x - p3.X) * y1) / _t);

            // 检查是不是垂足应当为端点之一
            if ((snappedPoint.X < p1.X && p2.X > snappedPoint.X) || (snappedPoint.X > p1.X && p2.X < snappedPoint.X))
            {
                // Reached when the foot lies beyond both ends in X, so it is replaced by the
                // nearer endpoint: p (6,1) on (0,0)–(4,0) gives a foot (6,0) and snaps to (4,0).
                // The Y test below catches the same case for vertical segments.
                if (Math.Abs(snappedPoint.X - p1.X) < Math.Abs(snappedPoint.X - p2.X))
                    snappedPoint = p1;
                else
                    snappedPoint = p2;
            }
            else if ((snappedPoint.Y < p1.Y && p2.Y > snappedPoint.Y) || (snappedPoint.Y > p1.Y && p2.Y < snappedPoint.Y))
            {
                if (Math.Abs(snappedPoint.Y - p1.Y) < Math.Abs(snappedPoint.Y - p2.Y))
                    snappedPoint = p1;
                else
                    snappedPoint = p2;
            }

            // Rounding to four decimals happens before the along-line distance is finished, so
            // dist measures to the rounded point.
            snappedPoint.X = Math.Round(snappedPoint.X, 4);
            snappedPoint.Y = Math.Round(snappedPoint.Y, 4);
            // dist becomes the distance from the line start to the snapped point: all earlier
            // segments plus the part of the chosen one.
            dist += MathHelper.LineLength(p1, snappedPoint);

            #endregion
            return new SnappedPoint(this, snappedPoint, dist);
        }

        /// <summary>
        /// 反转多线段要素
        /// </summary>
        public Polyline Reverse()
        {
            return new Polyline(this.Points.Reverse().ToArray(), this.DataIndex);
        }

        /// <summary>
        /// 连接起止点相连的多线段
        /// </summary>
        /// <param name="polylines">可排序的要素</param>
        public static Polyline MergeConnectedPolylines(IEnumerable<Polyline> polylines)
        {
            List<PointD> points = new List<PointD>();
            PointD? beginPoint = null;
            Polyline lastPolyline = null;
            foreach (var p in polylines)
            {
                int index_end = p.Count - 1;
                // The first polyline is always taken forward because beginPoint is still null; a
                // later one is flipped only if its last point equals the current chain end. Its
                // start point is not compared, so a forward polyline that does not touch the chain
                // is appended across the gap. Each one adds every point except the one it hands on
                // as the next chain end, so shared points appear once.
                bool reversed = beginPoint != null && beginPoint.Equals(p[index_end]);
                if (reversed)
                {
                    for (int j = index_end; j > 0; j--)
                    {
                        points.Add(p[j]);
                    }
                }
                else
                {
                    for (int j = 0; j < index_end; j ++)
                    {
                        points.Add(p[j]);
                    }
                }
                lastPolyline = p;
                beginPoint = reversed ? lastPolyline[0] : lastPolyline[index_end];
            }
            if (lastPolyline != null)
                points.Add(beginPoint.Value);
            // For (0,0)–(1,0) followed by (2,0)–(1,0), the second is flipped and the result is
            // (0,0), (1,0), (2,0) with DataIndex -1. An empty input gives an empty array, which
            // the constructor rejects by throwing.
            return new Polyline(points.ToArray());
        }

        /// <summary>
        /// Equal only with the same points in the same order, compared exactly, so a polyline and
        /// its reverse are not equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            Polyline p = obj as Polyline;
            if (p == null)
            {
                return false;
            }
            if (p.Count != this.Count)
            {
                return false;
            }
            for (int i = 0; i < this.Count; i++)
            {
                PointD point = this[i];
                if (!point.Equals(p[i]))
                {
                    return false;
                }
            }

            return true;
        }
    }
}
