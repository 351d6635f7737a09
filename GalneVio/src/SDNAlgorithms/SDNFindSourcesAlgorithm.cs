/*
 * Returns the vertices that are the Target of no edge, as all vertices minus every edge target. It
 * is evaluated lazily and yields each vertex once.
 */
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public class SDNFindSourcesAlgorithm : BaseNetworkAlgorithm
    {
        public SDNFindSourcesAlgorithm(Network network) :
            base(network)
        { }


        /// <summary>
        /// Source ====>  Target
        /// </summary>
        /// <returns></returns>
        public IEnumerable<int> Execute()
        {
            return Network.Graph.Vertices.Except(Network.Graph.Edges.Select(a => a.Target));
            
        }
    }
}
