using System;
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public class SDNStreamClassifyShreve : BaseSDNTraverseAlgorithm
    {
        public SDNStreamClassifyShreve(Network network)
            : base(network)
        { }

        public IEnumerable<PolylineResult> Execute()
        {
            int[] classify = new int[Network.Graph.Vertices.Count()];
            TraverseDownStreamAll((a, e, f) =>
            {
                // The walk from each source passes every edge below it once, so each edge's
                // upper vertex counts the sources upstream: the edge's magnitude.
                classify[e.Source] += 1;
            });

            var result = Network.Graph.Edges.Select(a => Network.GetPolylineResult(a, classify[a.Source]));
            return result;

        }

    }
}
