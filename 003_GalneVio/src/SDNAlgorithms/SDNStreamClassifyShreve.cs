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
                // Each downstream edge sets the target to source plus one. Later visits overwrite
                // earlier ones, so the result depends on traversal order rather than summing
                // tributaries. Sources stay at 0.
                classify[e.Target] = classify[e.Source] + 1;
            });

            var result = Network.Graph.Edges.Select(a => Network.GetPolylineResult(a, classify[a.Target]));
            return result;

        }

    }
}
