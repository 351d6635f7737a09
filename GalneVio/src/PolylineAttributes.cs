using System;

namespace GalneVio
{
    /// <summary>
    /// Provides additional attributes for a polyline that is
    /// required in conjunction with polylines/working with shortest
    /// path routines for finding the shortest/fastest route, as well
    /// as determining one-way/bi-directional polylines.
    /// </summary>
    public struct PolylineAttributes
    {
        /// <summary>
        /// This is a mutable struct: setting a property on a copy, such as one read from a list or
        /// returned by a method, leaves the original unchanged. Every member starts at its default
        /// value.
        /// </summary>
        private Int32 fromNodeLevel;
        /// <summary>
        /// A <see cref="System.Int32"/> value representing the FromNode level.
        /// </summary>
        public Int32 FromNodeLevel
        {
            get { return fromNodeLevel; }
            set { fromNodeLevel = value; }
        }

        private Int32 toNodeLevel;
        /// <summary>
        /// A <see cref="System.Int32"/> value representing the ToNode level.
        /// </summary>
        public Int32 ToNodeLevel
        {
            get { return toNodeLevel; }
            set { toNodeLevel = value; }
        }

        private Direction direction;
        /// <summary>
        /// Gets or sets the direction.
        /// </summary>
        /// <value>The direction.</value>
        public Direction Direction
        {
            get { return direction; }
            set { direction = value; }
        }

        private Double costs;
        /// <summary>
        /// Gets or sets the costs.
        /// </summary>
        /// <value>The costs.</value>
        public double Costs
        {
            get { return costs; }
            set { costs = value; }
        }

        private Double tfCosts;
        /// <summary>
        /// Gets or sets the T f_ costs.
        /// </summary>
        /// <value>The T f_ costs.</value>
        public double TFCosts
        {
            get { return tfCosts; }
            set { tfCosts = value; }
        }
    }
}
