/*
 * Finds one least-cost path between two vertices with QuickGraph's Dijkstra, using each edge's Tag
 * as its cost. It returns the path as polyline results in travel order, each stamped with the cost
 * accumulated before that edge, or null when no path exists.
 */
using QuickGraph;
using QuickGraph.Algorithms;
using QuickGraph.Algorithms.ShortestPath;
using System.Collections.Generic;

namespace GalneVio.SOLDETIXAlgorithms
{
    public class DijkstraShortestPathAlgorithm : BaseNetworkAlgorithm
    {
        public DijkstraShortestPathAlgorithm(Network network)
            : base(network)
        {

        }

        public IEnumerable<PolylineResult> Execute(int fromNode, int toNode)
        {
            // The shortest-path tree from fromNode is rebuilt on every call, so repeated calls
            // with the same origin redo the whole search.
            TryFunc<int, IEnumerable<NetworkEdge>> spf = Network.Graph.ShortestPathsDijkstra(
                (a) => a.Tag,
                fromNode);
            IEnumerable<NetworkEdge> path;
            if (spf(toNode, out path))
            {
                List<PolylineResult> result = new List<PolylineResult>();
                double accumulated = 0;
                foreach (NetworkEdge edge in path)
                {
                    PolylineResult pr = Network.GetPolylineResult(edge);
                    // The cost is stored before this edge's own Tag is added, so the first result
                    // gets 0; for tags 2, 3 and 4 the values are 0, 2 and 5.
                    pr.AccumulatedFromCosts = accumulated;
                    result.Add(pr);
                    accumulated += edge.Tag;
                }

                return result;
            }
            else
            {
                // Callers must check for null, as ODMatrixAlgorithm does, because an unreachable
                // target yields no list at all.
                return null;
            }
        }
    }
}
