/*
 * Finds the vertices and polylines that breadth-first searches from a set of source vertices never
 * discover. FindUnreachablePolylines calls FindUnreachableVertices, takes the out-edges of each
 * unreachable vertex, groups them by polyline and converts one edge per group through
 * Network.GetPolylineResult. Nothing is kept between calls.
 */
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SOLDETIXAlgorithms
{
    public class UnreachableZonesAlgorithm : BaseNetworkAlgorithm
    {
        public UnreachableZonesAlgorithm(Network network)
            : base(network)
        {
        }

        /// <summary>
        /// Searches from every source fill one shared set, so a vertex reachable from any source is
        /// not returned.
        /// </summary>
        public IEnumerable<int> FindUnreachableVertices(
            IEnumerable<int> sources)
        {
            HashSet<int> visited = new HashSet<int>();
            foreach (int entry in sources)
            {
                QuickGraph.Algorithms.Search.BreadthFirstSearchAlgorithm<
                    int,
                    NetworkEdge> bfs;
                // A new search object is made for each source, and only the shared set carries
                // results from one source to the next.
                bfs = new QuickGraph.Algorithms.Search.BreadthFirstSearchAlgorithm<
                    int,
                    NetworkEdge>(this.Network.Graph);
                bfs.DiscoverVertex += (a) =>
                {
                    visited.Add(a);
                };

                bfs.Compute(entry);
            }

            // With no sources, no search runs and every vertex is returned.
            return this.Network.Graph.Vertices.Except(visited).ToArray();
        }

        public IEnumerable<PolylineResult> FindUnreachablePolylines(
            IEnumerable<int> sources)
        {
            IEnumerable<int> unreachableVertices = this.FindUnreachableVertices(sources);

            // A polyline reaches here through several out-edges, so grouping by polyline yields
            // one result for each segment.
            return unreachableVertices.SelectMany(
                this.GetOutEdges).GroupBy(a => a.Polyline).Select(
                this.GetPolylineResultFromUnreachableVertexEdge).ToArray();
        }

        private IEnumerable<NetworkEdge> GetOutEdges(int a)
        {
            return this.Network.Graph.OutEdges(a);
        }

        private PolylineResult GetPolylineResultFromUnreachableVertexEdge(
            IGrouping<Polyline, NetworkEdge> a)
        {
            // Only the first edge of each group is converted, so a two-way segment follows
            // whichever direction was enumerated first.
            NetworkEdge networkEdge = a.First();
            return this.Network.GetPolylineResult(networkEdge);
        }
    }
}
