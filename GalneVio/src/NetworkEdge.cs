using System;
using System.Collections.Generic;
using QuickGraph;

namespace GalneVio
{
    /// <summary>
    /// Represents a network edge that provides qualities to correspond on a polyline.
    /// </summary>
    [System.Diagnostics.DebuggerDisplay("{Source}->{Target}:{Tag}")]
    public struct NetworkEdge : IEdge<int>, ITagged<Double>
    {
        /// <summary>
        /// Value representing the source vertex.
        /// </summary>
        private readonly Int32 source;
        /// <summary>
        /// Value representing the target vertex.
        /// </summary>
        private readonly Int32 target;
        /// <summary>
        /// Value representing the cost of traversing the edge.
        /// </summary>
        private Double tag;
        /// <summary>
        /// Value containing the actual polyline.
        /// </summary>
        private Polyline polyline;
        /// <summary>
        /// Represents the event handler to invoke during a tag change.
        /// </summary>
        private EventHandler tagChanged;
        /// <summary>
        /// Way the edge runs along its polyline: FromTo or ToFrom (set by Network.AddEdge).
        /// </summary>
        private Direction direction;

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkEdge"/> structure.
        /// </summary>
        /// <param name="source">Value representing the source vertex.</param>
        /// <param name="target">Value representing the target vertex.</param>
        /// <param name="tag">Value representing the cost of traversing the network edge.</param>
        public NetworkEdge(Int32 source, Int32 target, Double tag)
        {
            // This constructor leaves Polyline null. GetEdgeDirectedPoints and GetPolylineResult
            // return null for such edges, while other Network methods read the polyline directly.
            this.source = source;
            this.target = target;
            this.tag = tag;
            this.tagChanged = null;
            this.polyline = null;
            this.direction = Direction.Bidirectional;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkEdge"/> structure.
        /// </summary>
        /// <param name="source">Value representing the source vertex.</param>
        /// <param name="target">Value representing the target vertex.</param>
        /// <param name="tag">Value representing the cost of traversing the network edge.</param>
        /// <param name="polyline">Value representing the the actual polyline.</param>
        public NetworkEdge(Int32 source, Int32 target, Double tag, Polyline polyline)
            : this(source, target, tag)
        {
            this.polyline = polyline;
        }

        /// <summary>
        /// Gets or sets the source vertex.
        /// </summary>
        /// <value>The source vertex.</value>
        public Int32 Source
        {
            get { return this.source; }
        }

        /// <summary>
        /// Gets or sets the target vertex.
        /// </summary>
        /// <value>The target vertex.</value>
        public Int32 Target
        {
            get { return this.target; }
        }

        /// <summary>
        /// Occurs when [tag changed].
        /// </summary>
        public event EventHandler TagChanged
        {
            add
            {
                // Retry loop: the combined delegate is stored only if the field still holds the
                // list it was built from; otherwise it is rebuilt from the current value.
                EventHandler temp = this.tagChanged;
                EventHandler temp2;
                do
                {
                    temp2 = temp;
                    EventHandler value2 = (EventHandler)Delegate.Combine(temp2, value);
                    temp = System.Threading.Interlocked.CompareExchange(ref this.tagChanged, value2, temp2);
                } while (temp != temp2);
            }
            remove
            {
                EventHandler temp = this.tagChanged;
                EventHandler temp2;
                do
                {
                    temp2 = temp;
                    EventHandler value2 = (EventHandler)Delegate.Remove(temp2, value);
                    temp = System.Threading.Interlocked.CompareExchange(ref this.tagChanged, value2, temp2);
                } while (temp != temp2);
            }
        }

        /// <summary>
        /// Fires the on changed.
        /// </summary>
        /// <param name="e">The <see cref="T:System.EventArgs"/> instance containing the event data.</param>
        private void OnTagChanged(EventArgs e)
        {
            if (this.tagChanged != null)
                this.tagChanged(this, e);
        }

        /// <summary>
        /// Gets or sets the cost
        /// </summary>
        /// <value>The cost of the network edge.</value>
        public Double Tag
        {
            get
            {
                return this.tag;
            }
            set
            {
                // Object.Equals on doubles treats NaN as equal to NaN, so setting NaN twice raises
                // the event only once.
                if (!Object.Equals(tag, value))
                {
                    // NetworkEdge is a struct compared field by field, so a changed Tag, Polyline
                    // or subscriber list makes it unequal to the copy stored in a graph, and
                    // RemoveEdge and ContainsEdge then miss it. Subscribing on a copy affects only
                    // that copy.
                    tag = value;
                    this.OnTagChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Gets or sets the polyline.
        /// </summary>
        /// <value>The polyline.</value>
        public Polyline Polyline
        {
            get { return this.polyline; }
            set { this.polyline = value; }
        }

        /// <summary>
        /// Gets the way the edge runs along its polyline: <see cref="F:GalneVio.Direction.FromTo"/> from its
        /// first point, <see cref="F:GalneVio.Direction.ToFrom"/> from its last; Bidirectional for an edge
        /// that Network.AddEdge did not add.
        /// </summary>
        public Direction Direction
        {
            get { return this.direction; }
            internal set { this.direction = value; }
        }

        /// <summary>
        /// Creates the reverse edge of the current edge and returns it as a new edge.
        /// </summary>
        /// <returns>A <see cref="T:GalneVio.NetworkEdge"/> that represents the reverse of the original.</returns>
        public NetworkEdge CreateReverseEdge()
        {
            // The reverse shares the same cost and polyline and starts with no subscribers.
            var reverse = new NetworkEdge(this.Target, this.Source, this.Tag, this.Polyline);
            reverse.direction = this.direction == Direction.FromTo ? Direction.ToFrom
                : this.direction == Direction.ToFrom ? Direction.FromTo : this.direction;
            return reverse;
        }

        /// <summary>
        /// Returns a <see cref="System.String"/> that represents this instance.
        /// </summary>
        /// <returns>
        /// A <see cref="System.String"/> that represents this instance.
        /// </returns>
        public override string ToString()
        {
            return String.Format("{0}->{1}:{2}", this.Source, this.Target, this.Tag);
        }
    }
}
