/*
 * Lists up to count least-cost paths from source to target, ranked by summed edge Tag, using
 * QuickGraph's Hoffman–Pavley algorithm; each path is returned as its sequence of edges.
 */
using System.Collections.Generic;
using QuickGraph;
using QuickGraph.Algorithms.RankedShortestPath;
using QuickGraph.Algorithms;

namespace GalneVio.SOLDETIXAlgorithms
{
    public class RankedShortestPathsAlgorithm : BaseNetworkAlgorithm
    {
        public RankedShortestPathsAlgorithm(Network network)
            : base(network)
        {

        }

        public IEnumerable<IEnumerable<NetworkEdge>> Execute(
            int source,
            int target,
            int count)
        {
             BidirectionAdapterGraph<int, NetworkEdge> g;
             // The ranking algorithm takes a bidirectional graph, so the network graph is wrapped
             // in an adapter.
             g = new BidirectionAdapterGraph<int, NetworkEdge>(Network.Graph);
    
            
            HoffmanPavleyRankedShortestPathAlgorithm<int, NetworkEdge> hoffmanPavley;
            hoffmanPavley = new HoffmanPavleyRankedShortestPathAlgorithm<int, NetworkEdge>(g, (e) => e.Tag);
            // Caps the number of paths returned; fewer come back when fewer paths exist.
            hoffmanPavley.ShortestPathCount = count;
            hoffmanPavley.Compute(source, target);
            return hoffmanPavley.ComputedShortestPaths;
        }
    }
}
