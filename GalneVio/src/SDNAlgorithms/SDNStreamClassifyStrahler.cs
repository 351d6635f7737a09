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
            var into = Network.Graph.Edges.ToLookup(x => x.Target);
            TraverseDownStreamAll((a, e, f) =>
            {
                // Each visit recomputes the target from the orders of all edges into it (an edge's
                // order is its upper vertex's): the highest, plus one where two or more share it.
                var up = into[e.Target].Select(x => classify[x.Source]);
                int max = up.Max();
                classify[e.Target] = up.Count(x => x == max) > 1 ? max + 1 : max;
            });

            var result = Network.Graph.Edges.Select(a => Network.GetPolylineResult(a, classify[a.Source]));
            return result;


        }

    }
}
