using System;

namespace GalneVio
{
    /// <summary>
    /// 道路搜索结果
    /// </summary>
    public class PolylineResult
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="graphicPolyline">图形</param>
        /// <param name="id">道路编号</param>
        /// <param name="cost">费用</param>
        /// <param name="fullLine">是否完整</param>
        /// <param name="direction">截取方向</param>
        /// <param name="distanceFromBeginning">距线起点的距离</param>
        public PolylineResult(Polyline graphicPolyline, int id, double cost, bool fullLine, PolylineDirection direction, double distanceFromBeginning, object attr)
        {
            this.GraphicPolyline = graphicPolyline;
            this.ID = id;
            this.Cost = cost;
            this.FullLine = fullLine;
            this.Direction = direction;
            this.DistanceFromBeginning = distanceFromBeginning;
            this.Attribute = attr;
        }

        /// <summary>
        /// 多线要素
        /// </summary>
        public Polyline GraphicPolyline { get; private set; }

        /// <summary>
        /// Polyline ID
        /// </summary>
        public int ID { get; private set; }

        /// <summary>
        /// 穿越该线段所需的费用
        /// </summary>
        public double Cost { get; set; }

        /// <summary>
        /// 从分析开始到穿越该线段的总费用
        /// </summary>
        public double AccumulatedFromCosts { get; set; }

        /// <summary>
        /// 是否是整线
        /// </summary>
        public bool FullLine { get; private set; }

        /// <summary>
        /// 截取的方向
        /// </summary>
        public PolylineDirection Direction { get; private set; }

        /// <summary>
        /// 距离当前线起始结点的距离
        /// </summary>
        public double DistanceFromBeginning { get; private set; }

        /// <summary>
        /// 附属信息
        /// </summary>
        public object Attribute { get; set; }
    }
}
