using System;
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public class SDNStreamClassifyStrahler : BaseSDNTraverseAlgorithm
    {
        public SDNStreamClassifyStrahler(Network network)
            : base(network)
        { }

        public IEnumerable<PolylineResult> Execute()
        {
            int[] classify = new int[Network.Graph.Vertices.Count()];
            for (int i = 0; i < classify.Length; i++)
            {
                classify[i] = 1;
            }
            TraverseDownStreamAll((a, e, f) =>
            {
                // Raises the target by one whenever an upstream value is at least as high.
                // Repeated visits from several sources can push it above the source plus one.
                if (classify[e.Target] <= classify[e.Source])
                {
                    classify[e.Target] += 1;
                }
            });

            var result = Network.Graph.Edges.Select(a => Network.GetPolylineResult(a, classify[a.Target]));
            return result;


        }

    }
}
