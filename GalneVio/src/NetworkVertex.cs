namespace GalneVio
{
    /// <summary>
    /// 路网顶点
    /// </summary>
    public struct NetworkVertex
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="point">顶点坐标</param>
        /// <param name="level">顶点等级</param>
        public NetworkVertex(PointD point, int level) : this()
        {
            this.Point = point;
            this.Level = level;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public NetworkVertex(double x, double y, int level)
            : this(new PointD(x, y), level)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public NetworkVertex(PointD point)
            : this(point, 1)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public NetworkVertex(double x, double y)
            : this(new PointD(x, y))
        {
        }

        /// <summary>
        /// 顶点坐标
        /// </summary>
        public PointD Point { get; set; }

        /// <summary>
        /// 顶点等级
        /// </summary>
        public int Level { get; set; }

        public override string ToString()
        {
            return string.Format("{{X:{0}, Y:{1}, Level:{2}}}", this.Point.X, this.Point.Y, this.Level);
        }
    }
}
