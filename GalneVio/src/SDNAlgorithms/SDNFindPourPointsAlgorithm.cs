using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public class SDNFindPourPointsAlgorithm : BaseNetworkAlgorithm
    {
        public SDNFindPourPointsAlgorithm(Network network):base(network)
        { }

        /// <summary>
        /// Source ====>  Target
        /// PourPoints are the vertices that are not the Source of any edge;
        /// </summary>
        /// <returns></returns>
        public IEnumerable<int> Execute()
        {
            // Vertices with no outgoing edge. Isolated vertices count too.
            return Network.Graph.Vertices.Except(Network.Graph.Edges.Select(a => a.Source));
        }
    }
}
