using System;
using System.Collections.Generic;
using GalneVio;

namespace ralleTra
{
    /// <summary>
    /// Axis-aligned rectangle used to query the spatial index.
    /// </summary>
    internal sealed class rtRectangle
    {
        public rtRectangle(double minX, double minY, double maxX, double maxY)
        {
            this.MinX = minX;
            this.MinY = minY;
            this.MaxX = maxX;
            this.MaxY = maxY;
        }

        public double MinX { get; private set; }
        public double MinY { get; private set; }
        public double MaxX { get; private set; }
        public double MaxY { get; private set; }

        public bool Intersects(rtRectangle r)
        {
            return this.MinX <= r.MaxX && r.MinX <= this.MaxX && this.MinY <= r.MaxY && r.MinY <= this.MaxY;
        }
    }

    /// <summary>
    /// Spatial index of network edges by the bounding box of their polylines. Entries are kept in
    /// insertion order and scanned on each query.
    /// </summary>
    internal sealed class RTree<T>
    {
        private readonly List<KeyValuePair<rtRectangle, T>> entries = new List<KeyValuePair<rtRectangle, T>>();

        /// <summary>
        /// Adds an item; throws ArgumentException when it has no polyline to take a box from.
        /// </summary>
        public void Insert(T item)
        {
            object o = item;
            Polyline polyline = o is NetworkEdge ? ((NetworkEdge)o).Polyline : null;
            if (polyline == null)
                throw new ArgumentException("The item has no extent.", "item");
            PointD[] extent = polyline.GetExtent();
            this.entries.Add(new KeyValuePair<rtRectangle, T>(
                new rtRectangle(extent[0].X, extent[0].Y, extent[1].X, extent[1].Y), item));
        }

        /// <summary>
        /// Returns the items whose bounding box meets the rectangle, in insertion order.
        /// </summary>
        public List<T> Intersects(rtRectangle r)
        {
            var result = new List<T>();
            foreach (var e in this.entries)
            {
                if (e.Key.Intersects(r))
                    result.Add(e.Value);
            }
            return result;
        }
    }
}
