/*
 * Flags vertices whose edges run one way only yet number more than one: no incoming edge and
 * several outgoing, or no outgoing edge and several incoming.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace GalneVio
{
    /// <summary>
    /// 路径选择网络悬挂点检查
    /// </summary>
    public class SDNDanglingPointsCheck : BaseNetworkAlgorithm
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="network">交通网络</param>
        public SDNDanglingPointsCheck(Network network)
            : base(network)
        {
        }

        public bool CheckDanglingPoints(out IEnumerable<int> errors)
        {
            // The returned errors are evaluated lazily and count edges when the caller enumerates
            // them; errors is null when nothing is flagged.
            var ends = this.Network.Graph.Vertices.Except(this.Network.Graph.Edges.Select(a => a.Target)).ToArray();
            var temp1 = ends.Where(a => this.Network.Graph.OutEdges(a).Count() > 1);
            var starts = this.Network.Graph.Vertices.Except(this.Network.Graph.Edges.Select(a => a.Source)).ToArray();
            var temp2 = starts.Where(a => this.Network.Graph.Edges.Count(e => e.Target == a) > 1);

            if (temp1.Count() > 0 || temp2.Count() > 0)
            {
                errors = temp2.Union(temp1);
                return false;
            }

            errors = null;
            return true;
        }
    }
}
