namespace GalneVio
{
    /// <summary>
    /// 浮点二维坐标点
    /// </summary>
    public struct PointD
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public PointD(double x, double y) : this()
        {
            this.X = x;
            this.Y = y;
        }

        /// <summary>
        /// 横坐标
        /// </summary>
        public double X { get; set; }

        /// <summary>
        /// 纵坐标
        /// </summary>
        public double Y { get; set; }
    }
}
