/*
 * Collects the polyline result of each edge handled by a single upstream or downstream walk from
 * one vertex, in breadth-first order.
 */
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public enum SDNTraceDirection
    {
        UpStream,  // search from target to source
        DownStream // search from source to target
    }
    public class SDNTraceStreamAlgorithm : BaseSDNTraverseAlgorithm
    {
        public SDNTraceStreamAlgorithm(Network network) : base(network)
        { }

        /// <summary>
        /// Upstream walks follow edges into startNode and everything above it; DownStream follows
        /// edges out of it. A start vertex with no edges in the chosen direction yields an empty
        /// list.
        /// </summary>
        public IEnumerable<PolylineResult> Execute(int startNode, SDNTraceDirection direction)
        {
            var result = new List<PolylineResult>();
            VisitNodeAction act = (e, c) =>
            {
                result.Add(Network.GetPolylineResult(e));
            };

            if (direction == SDNTraceDirection.UpStream)
            {
                TraverseUpStream(startNode, act);
            }
            else
            {
                TraverseDownStream(startNode, act);
            }

            return result;

        }

    }
}
