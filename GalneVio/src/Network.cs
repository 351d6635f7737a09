using System;
using System.Collections.Generic;
using System.Linq;
using QuickGraph;
using ralleTra;

namespace GalneVio
{
    /// <summary>
    /// The core class that provides storage and manipulation capabilities for transportation networks.
    /// Provides capabilities for adding and removing(restoring) pseudo-vertices (split points, R&Ecirc;PL, <see href="http://en.wikipedia.org/wiki/REPL">Read-eval-print loop</see>),
    /// and other various helper functions and properties.
    /// </summary>
    public sealed class Network
    {
        /// <summary>
        /// Invariant: vertices[i] is the vertex whose entry in vertexIndices is i, and i is also
        /// its vertex id in the graph.
        /// </summary>
        private readonly List<NetworkVertex> vertices;
        private readonly Dictionary<NetworkVertex, int> vertexIndices;
        private readonly AdjacencyGraph<int, NetworkEdge> graph;
        /// <summary>
        /// Holds only the first edge inserted by each AddEdge call; reverse edges are not indexed,
        /// and removing an edge from the graph leaves it in here.
        /// </summary>
        private RTree<NetworkEdge> spatialIndex;
        /// <summary>
        /// Initializes a new instance of the <see cref="Network"/> class.
        /// </summary>
        public Network()
        {
            this.vertexIndices = new Dictionary<NetworkVertex, int>();
            this.graph = new AdjacencyGraph<int, NetworkEdge>();
            this.vertices = new List<NetworkVertex>();
            this.spatialIndex = new RTree<NetworkEdge>();
            this.removedEdges = new List<NetworkEdge>();
            this.pseudoVertices = new HashSet<NetworkVertex>();
            // Default parameters; the overload that takes parameters replaces them.
            this.Params = new NetworkParams();
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="Network"/> class
        /// using the specified <see cref="T:GalneVio.NetworkParams"/>.
        /// </summary>
        /// <param name="parameters">A <see cref="T:GalneVio.NetworkParams"/> instance.</param>
        public Network(NetworkParams parameters)
            : this()
        {
            this.Params = parameters;
        }
        /// <summary>
        /// Gets or sets the params.
        /// </summary>
        /// <value>The params.</value>
        public NetworkParams Params
        {
            get { return this.networkParams; }
            internal set { this.networkParams = value; }
        }
        private HashSet<NetworkVertex> pseudoVertexSet;
        private List<NetworkEdge> removedEdgeList;
        /// <summary>
        /// Gets or sets the set of pseudo vertices in the network.
        /// </summary>
        /// <value>The pseudo vertices.</value>
        private HashSet<NetworkVertex> pseudoVertices
        {
            get { return this.pseudoVertexSet; }
            set { this.pseudoVertexSet = value; }
        }
        /// <summary>
        /// Gets or sets a list of removed edges (used for serialization and REPLing).
        /// </summary>
        /// <value>Removes the edges.</value>
        private List<NetworkEdge> removedEdges
        {
            get { return this.removedEdgeList; }
            set { this.removedEdgeList = value; }
        }

        private NetworkParams networkParams;

        /// <summary>
        /// Gets the network's underlying graph structure.
        /// </summary>
        /// <value>The graph.</value>
        public AdjacencyGraph<int, NetworkEdge> Graph
        {
            get { return this.graph; }
        }

        /// <summary>
        /// Gets the network's vertices .
        /// </summary>
        /// <value>The vertices.</value>
        public IEnumerable<NetworkVertex> Vertices
        {
            get { return this.vertices; }
        }

        private string name;
        /// <summary>
        /// Gets or sets the name of the network.
        /// </summary>
        /// <value>The name of the network.</value>
        public string Name
        {
            get { return this.name; }
            set { this.name = value; }
        }

        /// <summary>
        /// Adds an edge.
        /// </summary>
        /// <param name="source">The source.</param>
        /// <param name="target">The target.</param>
        /// <param name="cost">The cost.</param>
        /// <param name="biDirectional">if set to <c>true</c> [bi directional].</param>
        /// <param name="polyline">The polyline.</param>
        public void AddEdge(int source, int target, double cost, bool biDirectional, Polyline polyline)
        {
            // Only this edge goes into the spatial index; lookups reach its reverse through
            // CreateReverseEdge.
            var tempEdge = new NetworkEdge(source, target, cost, polyline);
            tempEdge.Direction = this.GetEdgeDirection(tempEdge);
            this.graph.AddEdge(tempEdge);
            try
            {
                // If insertion throws ArgumentException the edge stays in the graph but not in the
                // spatial index, so GetEdgesAtPoint will never return it.
                this.spatialIndex.Insert(tempEdge);
            }
            catch (ArgumentException) { }

            if (biDirectional)
            {
                // Both directions share one polyline and one cost.
                var reversedEdge = new NetworkEdge(target, source, cost, polyline);
                reversedEdge.Direction = this.GetEdgeDirection(reversedEdge);
                this.graph.AddEdge(reversedEdge);
            }
        }

        /// <summary>
        /// Removes a link.
        /// </summary>
        /// <param name="source">The source.</param>
        /// <param name="target">The target.</param>
        public void RemoveLink(int source, int target)
        {
            // Removes the edges between the two vertices in both directions.
            var removed = this.graph.RemoveEdgeIf(e => (e.Source == source && e.Target == target) || (e.Source == target && e.Target == source));
        }

        /// <summary>
        /// Adds a vertex.
        /// </summary>
        /// <param name="vertex">The vertex.</param>
        /// <returns></returns>
        public int AddVertex(NetworkVertex vertex)
        {
            int index;
            // Equal vertices are deduplicated, so adding one again returns its existing index.
            // Indices run 0, 1, 2 in insertion order, so a new index is the count before the add.
            if (!this.vertexIndices.TryGetValue(vertex, out index))
            {
                index = this.vertexIndices.Count;
                this.vertexIndices.Add(vertex, index);
                this.vertices.Add(vertex);
                this.graph.AddVertex(index);
            }
            return index;
        }

        /// <summary>
        /// Removes a vertex from the network.
        /// </summary>
        /// <param name="vertex">The vertex to be removed.</param>
        private void RemoveVertex(NetworkVertex vertex)
        {
            int index;
            if (this.vertexIndices.TryGetValue(vertex, out index))
            {
                var removed = this.vertexIndices.Remove(vertex);
                this.vertices.RemoveAt(index);
                for (int i = index; i < this.vertices.Count; i++)
                    this.vertexIndices[this.vertices[i]] = i;

                var tempRemoved = this.graph.RemoveVertex(index);
            }
        }

        /// <summary>
        /// Removes an edge.
        /// </summary>
        /// <param name="edge">An <see cref="T:GalneVio.NetworkEdge"/> instance.</param>
        /// <returns><code>true</code> if the edge was successfully removed; <code>false</code> otherwise.</returns>
        public bool RemoveEdge(NetworkEdge edge)
        {
            return this.Graph.RemoveEdge(edge);
        }

        /// <summary>
        /// Adds a pseudo vertex to the specified network edge and returns an index of the pseudo vertex (split).
        /// </summary>
        /// <param name="pos">Position for the pseudo vertex.</param>
        /// <param name="edge">The edge's into which the vertex should be added.</param>
        /// <returns>The index of the pseudo vertex.</returns>
        private int InsertPseudoVertex(NetworkVertex pos, NetworkEdge edge)
        {
            var result = -1;

            //get the distances of the position to the edge's end vertices.
            var edgeFromPointDistance = MathHelper.LineLength(pos.Point, this.GetVertexAt(edge.Source).Point);
            var edgeToPointDistance = MathHelper.LineLength(pos.Point, this.GetVertexAt(edge.Target).Point);
            // The allowed distance is 1.1 times the position's distance from the polyline; for
            // example, 2.0 becomes 2.2. An end vertex that close is returned instead of splitting
            // the edge.
            var allowableDistance = (edge.Polyline.GetDistanceFromPoint(pos.Point) * 1.1);

            //add the vertex at the start of the segment if the point's distance
            //of the edge's from point is smaller than the allowable distance.
            if (edgeFromPointDistance <= allowableDistance)
                return edge.Source;

            // do the same for the  point's target node distance.
            if (edgeToPointDistance <= allowableDistance)
                return edge.Target;

            /*
             * Add a new pseudo node to the position if the position does not already exist in the network.
             */

            //get the position index from the current edge.
            if (this.vertexIndices.ContainsKey(pos))
                return this.vertexIndices[pos];

            /*
             * An indicisive point has been found for (possible) a new pseudo vertex on this segment.
             * 
             * Derived new split polyline parts.
             * 
             * Remove old link(s)
             * 
             * Set new attributes
             * 
             * Add new vertex and update the spatial index/dictionary/vertex list.
             * 
             * We're done.
             */

            // get the edge's vertex topology: forward, means equal to the position's vertex.
            var edgeTopology = (this.GetEdgePolylineDirection(edge) == PolylineDirection.Forward);

            // get both new sides of the old polyline
            var polyForward = edge.Polyline.GetSubpolyline(pos.Point, edgeTopology);
            // The two calls take the parts on either side of the position; which one comes first
            // depends on whether the polyline runs from the edge's source.
            var polyReversed = edge.Polyline.GetSubpolyline(pos.Point, !edgeTopology);

            //check for weird results (neither of them should be null)
            if (polyForward == null || polyReversed == null)
                return result;

            //remove the edge itself from the network.
            if (!this.Graph.RemoveEdge(edge))
                return result;

            //add the temporary vertex
            result = this.AddVertex(pos);
            // This point is reached only after the old edge was removed; if it was not in the
            // graph, -1 is returned and no vertex is added. The vertex is marked pseudo at once,
            // so IsPseudoEdge treats both new halves as pseudo edges.
            this.pseudoVertices.Add(pos);

            //reverse the other part of the polyline.
            var reversedPoly = polyReversed.Reverse();

            /*
             * Next, get the old cost per meter
             * and apply this cost on the old split polylines
             */

            //check if the old edge was deemed as an original line (not pseudo generated)
            if (!this.IsPseudoEdge(edge))
                this.removedEdges.Add(edge);

            /*
             * && for BD (bi-directional) links as well
             */
            var oldIsPseudoEdge = false;
            //create the reverse edge and remove it from the network
            var reversedEdge = edge.CreateReverseEdge();
            // This is true only when the edge's reverse was present and removed, that is, when the
            // link was two-way, and it then makes both new halves two-way. The reverse is found by
            // struct equality, so it must match the stored reverse's cost and polyline.
            oldIsPseudoEdge = this.Graph.RemoveEdge(reversedEdge);

            //check if the old edge was deemed as an original line (not pseudo generated)
            if (oldIsPseudoEdge)
            {
                if (!this.IsPseudoEdge(reversedEdge))
                    this.removedEdges.Add(reversedEdge);
            }

            //create the new forward polyline's cost, and extrapolate them from the old edge.
            double f = MathHelper.ExtrapolateCosts(edge, polyForward);
            // Each half gets the old cost times its share of the length: a cost of 80 split at a
            // quarter of the length gives 20 and 60. The reverse direction reuses these same
            // costs.
            double t = MathHelper.ExtrapolateCosts(edge, reversedPoly);

            // normal "forward" edge
            this.AddEdge(edge.Source, result, f, oldIsPseudoEdge, polyForward);
            //add the new "backward" edge
            this.AddEdge(result, edge.Target, t, oldIsPseudoEdge, reversedPoly);

            // The new vertex index, where both halves meet.
            return result;
        }

        /// <summary>
        /// Gets the nearest edge (with its reverse edge, if any) within the specified tolerance of the specified point.
        /// </summary>
        /// <param name="p">The point to check for.</param>
        /// <param name="tolerance">The tolerance.</param>
        /// <param name="edges">When this method returns, contains the edges found; otherwise <code>null</code>.</param>
        /// <returns><code>true</code> if an edge was found; otherwise <code>false</code>.</returns>
        public bool GetEdgesAtPoint(PointD p, double tolerance, out IEnumerable<NetworkEdge> edges)
        {
            // Starts above any real distance, so the first candidate always becomes the nearest.
            var distance = double.MaxValue;
            NetworkEdge? nearestSeg = null;

            //get any intersecting edges
            var box = new rtRectangle(p.X - tolerance, p.Y - tolerance,
                p.X + tolerance, p.Y + tolerance);
            // Candidates are edges whose bounding boxes meet the square of side 2 × tolerance
            // around p; the exact distance is checked below. With double.MaxValue the square
            // covers the whole index.
            List<NetworkEdge> edgesInTolerance = this.spatialIndex.Intersects(box);

            foreach (NetworkEdge e in edgesInTolerance)
            {
                //ignore removed segments in the network.
                if (!this.Graph.ContainsEdge(e))
                    continue;

                double dist = e.Polyline.GetDistanceFromPoint(p);

                // Only a strictly smaller distance replaces the best so far, so on a tie the edge
                // returned first by the index is kept.
                if (distance <= dist)
                    continue;

                distance = dist;
                nearestSeg = e;
            }

            //determine if the point tolerance is in range of a network edge.
            if (nearestSeg.HasValue && distance <= tolerance)
            {
                //create the list of edges
                var list = new List<NetworkEdge>();
                //add the original edge
                list.Add(nearestSeg.Value);
                //consider the reverse direction as well
                var reverseEdge = nearestSeg.Value.CreateReverseEdge();
                //only add it if it is part of the network.
                if (this.Graph.ContainsEdge(reverseEdge))
                    list.Add(reverseEdge);

                // The indexed edge comes first, then its reverse if the graph holds it;
                // TrySnapToEdge relies on this order. ContainsEdge compares the structs field by
                // field, so the reverse is found only with the same cost and polyline.
                edges = list;

                return true;
            }

            edges = null;

            return false;
        }

        /// <summary>
        /// Gets edges with all incident edges that lies on the specified point.
        /// </summary>
        /// <param name="p">The point to check for.</param>
        /// <param name="edges">When this method returns, contains the edges found; otherwise <code>null</code>.</param>
        /// <returns><code>true</code> if incident edges were found; otherwise <code>false</code>.</returns>
        public bool GetEdgesAtPoint(PointD p, out IEnumerable<NetworkEdge> edges)
        {
            // With double.MaxValue every indexed edge is a candidate, so the nearest edge anywhere
            // is returned if the network has any.
            return this.GetEdgesAtPoint(p, double.MaxValue, out edges);
        }

        /// <summary>
        /// Gets all edges which have the specified polyline data index and returns <code>true</code> if one or more was found.
        /// </summary>
        /// <param name="ID">The index of the polyline (edge) in its source data.</param>
        /// <param name="edges">When this methods returns, it contains all the edges with the specified polyline index; otherwise <code>null</code>.</param>
        /// <returns><code>true</code> if on or more edges were found; otherwise <code>false</code>.</returns>
        public bool GetEdgesByID(int ID, out IEnumerable<NetworkEdge> edges)
        {
            // The query is deferred: each enumeration rescans the current graph edges, and Any()
            // here runs it once.
            edges = this.Graph.Edges.Where(e => e.Polyline.DataIndex == ID);
            return (edges.Any());
        }

        /// <summary>
        /// Gets the vertex of an edge where the specified point lies within the specified tolerance.
        /// </summary>
        /// <param name="p">The point to check for.</param>
        /// <param name="tolerance">The tolerance (compensation) for checking.</param>
        /// <param name="snappedVertex">The vertex pertaining to the specified point after snapping.</param>
        /// <param name="edge">The edge in which the point's vertex was found.</param>
        /// <returns></returns>
        private bool TrySnapToEdge(PointD p, out NetworkVertex snappedVertex, out NetworkEdge edge, double tolerance)
        {
            IEnumerable<NetworkEdge> edges;
            if (this.GetEdgesAtPoint(p, tolerance, out edges))
            {
                // The first edge is the nearest indexed one, never its reverse.
                var e = edges.First();
                var snapEdgePoint = e.Polyline.SnapPoint(p.X, p.Y);
                // The snapped vertex takes the level of the edge's source vertex.
                snappedVertex = new NetworkVertex(snapEdgePoint.Point, this.vertices[e.Source].Level);
                edge = e;
                return true;
            }
            snappedVertex = default(NetworkVertex);
            edge = default(NetworkEdge);
            return false;
        }

        /// <summary>
        /// Adds the pseudo-vertex to the network using the specified point.
        /// </summary>
        /// <param name="p">The v.</param>
        /// <returns></returns>
        public int AddPseudoVertex(PointD p)
        {
            // Without a tolerance the point snaps to the nearest edge, however far away it is.
            return this.AddPseudoVertex(p, double.MaxValue);
        }

        /// <summary>
        /// Adds the pseudo vertex to the network using the specified point and tolerance.
        /// </summary>
        /// <param name="p">The v.</param>
        /// <param name="tolerance"></param>
        /// <returns></returns>
        public int AddPseudoVertex(PointD p, double tolerance)
        {
            NetworkVertex vertex;
            NetworkEdge edge;
            if (this.TrySnapToEdge(p, out vertex, out edge, tolerance))
                return this.InsertPseudoVertex(vertex, edge);

            // -1 when no edge lies within the tolerance; InsertPseudoVertex can also return -1.
            return -1;
        }

        /// <summary>
        /// Removes the edges at the specified point.
        /// </summary>
        /// <param name="p">The v.</param>
        /// <param name="tolerance">The tolerance.</param>
        public void RemoveEdgesAtPoint(PointD p, double tolerance)
        {
            IEnumerable<NetworkEdge> edges;
            if (this.GetEdgesAtPoint(p, tolerance, out edges))
            {
                foreach (var e in edges)
                {
                    // Removes the nearest edge and its reverse, if present.
                    var removed = this.RemoveEdge(e);
                }
            }
        }

        /// <summary>
        /// Removes the network edges at the specified point with the specified direction.
        /// </summary>
        /// <param name="p">The point to check for.</param>
        /// <param name="tolerance">Value for tolerance.</param>
        /// <param name="direction">The relative direction of the edge to remove.</param>
        public void RemoveEdgesAtPoint(PointD p, double tolerance, Direction direction)
        {
            // Bidirectional and None both remove both directions.
            if (direction == Direction.Bidirectional || direction == Direction.None)
            {
                this.RemoveEdgesAtPoint(p, tolerance);
                return;
            }
            IEnumerable<NetworkEdge> edges;
            if (this.GetEdgesAtPoint(p, tolerance, out edges))
            {
                // An edge is forward when the polyline is digitized from its source and backward
                // when it is digitized from its target; coordinates must be exactly equal.
                var edgeForward = edges.FirstOrDefault(e => this.IsForwardEdge(e));
                var edgeBackward = edges.FirstOrDefault(e => this.IsBackwardEdge(e));

                switch (direction)
                {
                    case Direction.FromTo:
                        this.RemoveEdge(edgeForward);
                        break;
                    case Direction.ToFrom:
                        var removed = this.RemoveEdge(edgeBackward);
                        break;
                }
            }
        }

        /// <summary>
        /// Restores the original network from any pseudo vertices added to it.
        /// </summary>
        public void RestoreNetwork()
        {
            throw new NotSupportedException("RestoreNetwork");
        }

        #region Helpers

        /// <summary>
        /// Returns a <see cref="T:GalneVio.NetworkVertex"/> from a <see cref="index"/>.
        /// </summary>
        /// <param name="index">Index of the <see cref="T:GalneVio.NetworkVertex"/> .</param>
        /// <returns>A <see cref="NetworkVertex"/> at a specified <see cref="index"/>.</returns>
        /// <exception cref="System.ArgumentOutOfRangeException">index is less than 0 -or- index is equal to or greater than <see cref="Count"/>.</exception>
        public NetworkVertex GetVertexAt(int index)
        {
            return this.vertices[index];
        }

        /// <summary>
        /// Returns a <see cref="System.Int32"/> value in the form of an index for the specified <see cref="T:GalneVio.NetworkVertex"/>.
        /// </summary>
        /// <param name="v">A <see cref="T:GalneVio.NetworkVertex"/> object.</param>
        /// <returns>The index of a <see cref="NetworkVertex"/> object.</returns>
        /// <exception cref="T:System.Collections.Generic.KeyNotFoundException">The property is retrieved and key does not exist in the collection.</exception>
        public int GetVertexIndex(NetworkVertex v)
        {
            return this.vertexIndices[v];
        }

        /// <summary>
        /// Returns the topology of the specified edge.  Either <see cref="F:GalneVio.PolylineDirection.Forward"/>
        /// or <see cref="F:GalneVio.PolylineDirection.Reversed"/>.
        /// </summary>
        /// <param name="e">A <see cref="T:GalneVio.NetworkEdge"/> object.</param>
        /// <returns>Returns the topology of the specified edge in the form of a <see cref="T:GalneVio.PolylineDirection"/> enumeration constant.</returns>
        public PolylineDirection GetEdgePolylineDirection(NetworkEdge e)
        {
            PointD p1 = e.Polyline.FromNode;
            // Coordinates are compared exactly, so an edge whose source matches neither end of the
            // polyline counts as Reversed.
            if (p1.Equals(this.GetVertexAt(e.Source).Point))
                return PolylineDirection.Forward;
            else
                return PolylineDirection.Reversed;
        }

        /// <summary>
        /// Determines whether the specified edge is a pseudo edge or not.
        /// </summary>
        /// <param name="edge">A <see cref="T:GalneVio.NetworkEdge"/> object.</param>
        /// <returns>
        /// 	<code>true</code> if the specified edge is a pseudo edge; otherwise, <code>false</code>.
        /// </returns>
        public bool IsPseudoEdge(NetworkEdge edge)
        {
            // An edge counts as pseudo when either end is a pseudo vertex, so the halves of a
            // split are pseudo and edges never split are not.
            return (this.pseudoVertices.Contains(this.vertices[edge.Source]) || this.pseudoVertices.Contains(this.vertices[edge.Target]));
        }

        /// <summary>
        /// Gets the edge directed points.
        /// </summary>
        /// <param name="edge">An <see cref="T:GalneVio.NetworkEdge"/> object.</param>
        /// <returns></returns>
        /// <exception cref="T:System.Exception">If the polyline is not valid and does not contain a a valid topology.</exception>
        public PointD[] GetEdgeDirectedPoints(NetworkEdge edge)
        {
            if (edge.Polyline == null)
                return null;
            PointD[] d;
            PointD p1 = edge.Polyline.FromNode;
            //check if the polyline runs from the edge's source vertex
            if (p1.Equals(this.vertices[edge.Source].Point))
            {
                // The points run from the source vertex to the target vertex.
                d = edge.Polyline.Points.ToArray();
            }
            else //reversed
            {
                d = edge.Polyline.Points.Reverse().ToArray();
            }
            return d;
        }

        /// <summary>
        /// Returns a <see cref="T:GalneVio.PolylineResult"/> object based
        /// on the specified <see cref="NetworkEdge"/>.
        /// </summary>
        /// <param name="edge">Network edge to use for extraction of the <see cref="T:GalneVio.PolylineResult"/> object.</param>
        /// <returns>A <see cref="T:GalneVio.PolylineResult"/> object for the specified <see cref="T:GalneVio.NetworkEdge"/> object.</returns>
        public PolylineResult GetPolylineResult(NetworkEdge edge)
        {
            // Edges built without a polyline yield null.
            if (edge.Polyline == null)
                return null;

            //get the polyline points
            Polyline p1 = new Polyline(GetEdgeDirectedPoints(edge));

            //get if the edge is not a pseudo edge in the network.
            var isPseudo = !this.IsPseudoEdge(edge);

            //get the edge's directionality
            var direction = this.GetEdgePolylineDirection(edge);

            //total costs that the polyline has been travelled along.
            double travelledCosts = 0.0f;

            //set the travelled costs for pseudo edges
            if (!isPseudo)
                travelledCosts = p1.GetLength();

            var result = new PolylineResult(p1,
                edge.Polyline.DataIndex,
                edge.Tag, isPseudo, direction, travelledCosts,
                null);

            return result;
        }

        /// <summary>
        /// Gets the polyline result.
        /// </summary>
        /// <param name="edge">An <see cref="T:GalneVio.NetworkEdge"/> object.</param>
        /// <param name="attr">An object associated with the polyline result.</param>
        /// <returns></returns>
        public PolylineResult GetPolylineResult(NetworkEdge edge, Object attr)
        {
            var result = GetPolylineResult(edge);

            // The attribute is set only when a result exists.
            if (result != null)
                result.Attribute = attr;
            return result;
        }
        #endregion

        #region Closures
        /// <summary>
        /// FromTo if the edge runs in the digitized direction of its polyline, else ToFrom.
        /// </summary>
        private Direction GetEdgeDirection(NetworkEdge a)
        {
            if (a.Polyline == null)
                return Direction.Bidirectional;
            return this.IsForwardEdge(a) ? Direction.FromTo : Direction.ToFrom;
        }

        /// <summary>
        /// Checks if the specified edge runs in the digitized direction of its polyline.
        /// </summary>
        /// <param name="a">A <see cref="T:GalneVio.NetworkEdge"/> object.</param>
        /// <returns></returns>
        private bool IsForwardEdge(NetworkEdge a)
        {
            var f = a.Polyline.FromNode;
            return f.Equals(this.vertices[a.Source].Point);
        }

        /// <summary>
        /// Checks if the specified edge runs against the digitized direction of its polyline.
        /// </summary>
        /// <param name="a">A <see cref="T:GalneVio.NetworkEdge"/> object.</param>
        /// <returns></returns>
        private bool IsBackwardEdge(NetworkEdge a)
        {
            var f = a.Polyline.FromNode;
            return f.Equals(this.vertices[a.Target].Point);
        }
        #endregion
    }
}
