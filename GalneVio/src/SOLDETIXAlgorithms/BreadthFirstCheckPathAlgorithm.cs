/*
 * Runs a breadth-first search over the network graph from one source vertex and returns those
 * given targets that the search reached, in the order they were discovered.
 */
using System.Collections.Generic;
using System.Linq;
using QuickGraph.Algorithms.Search;

namespace GalneVio.SOLDETIXAlgorithms
{
    public class BreadthFirstCheckPathAlgorithm : BaseNetworkAlgorithm
    {
        public BreadthFirstCheckPathAlgorithm(Network network)
            : base(network)
        {

        }

        public IEnumerable<int> Execute(int source, IEnumerable<int> targets)
        {
            List<int> visited = new List<int>(Network.Graph.VertexCount);
            BreadthFirstSearchAlgorithm<int, NetworkEdge> bfs =
                new BreadthFirstSearchAlgorithm<int, NetworkEdge>(Network.Graph);

            bfs.DiscoverVertex += (a) =>
                {
                    visited.Add(a);
                };

            bfs.Compute(source);

            // Intersect keeps the order of visited and drops duplicates, so a target listed twice
            // is returned once, and an unreachable target is left out.
            return visited.Intersect(targets).ToArray();
        }
    }
}
