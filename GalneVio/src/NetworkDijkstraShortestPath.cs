using System.Collections.Generic;
using QuickGraph;
using QuickGraph.Algorithms.Observers;
using QuickGraph.Algorithms.ShortestPath;

namespace GalneVio
{
    /// <summary>
    /// Provides Dijkstra's algorithm for finding the shortest distance between a source
    /// node/vertex which to all other specified nodes in the network. (Tag attribute values of the edges in a network are used as costs.)
    /// </summary>
    public class NetworkDijkstraShortestPath
    {
        /// <summary>
        /// Network on which the algorithm operates.
        /// </summary>
        private AdjacencyGraph<int, NetworkEdge> graph;
        /// <summary>
        /// Dijkstra's algorithm instance.
        /// </summary>
        private DijkstraShortestPathAlgorithm<int, NetworkEdge> dijkstra;
        /// <summary>
        /// Observer instance that records the best route to vertices visited.
        /// </summary>
        private VertexPredecessorRecorderObserver<int, NetworkEdge> predecessorObserver;

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkDijkstraShortestPath"/> class
        /// using the specified network.
        /// </summary>
        /// <param name="network">The network on which the algorithm will operate.</param>
        public NetworkDijkstraShortestPath(Network network)
        {
            this.graph = network.Graph;
            // Edge Tag values are the weights, and Dijkstra needs them to be non-negative. The
            // algorithm keeps the graph itself, so edges split or removed later count on the next
            // ComputeForRoot.
            this.dijkstra = new DijkstraShortestPathAlgorithm<int, NetworkEdge>(this.graph, (edge) => edge.Tag);
        }

        /// <summary>
        /// Computes the shorted route for a specified root vertex.
        /// </summary>
        /// <param name="root">The index of the root vertex.</param>
        public void ComputeForRoot(int root)
        {
            // A fresh observer for each root keeps predecessors recorded for an earlier root out
            // of the new result.
            this.predecessorObserver = new VertexPredecessorRecorderObserver<int, NetworkEdge>();
            // Disposing the attachment detaches the observer after the run; its recorded
            // predecessors stay readable.
            using (this.predecessorObserver.Attach(this.dijkstra))
                this.dijkstra.Compute(root);
        }

        /// <summary>
        /// Tries to get the shortest distance to the specified vertex, if any exists.
        /// </summary>
        /// <param name="vertex">The index of the vertex.</param>
        /// <param name="distance">When this method returns, contains the distance, if vertex was found;
        /// otherwise double precision positive infinity.</param>
        /// <returns>true if the vertex was found; otherwise false.</returns>
        public bool TryGetDistance(int vertex, out double distance)
        {
            return this.dijkstra.TryGetDistance(vertex, out distance);
        }

        /// <summary>
        /// Try to get the shortest path to the specified vertex, if any exists.
        /// </summary>
        /// <param name="vertex">The index of the vertex to which the shortest path is 
        /// required.</param>
        /// <param name="path">When this method returns a list of edges forming the shortest
        /// path.</param>
        /// <returns><code>true</code> if the shortest path existed and was found; otherwise, <code>false</code></returns>
        public bool TryGetPath(int vertex, out IEnumerable<NetworkEdge> path)
        {
            // ComputeForRoot must run first, because the observer field is null until then.
            return this.predecessorObserver.TryGetPath(vertex, out path);
        }
    }
}
