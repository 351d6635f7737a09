using System;
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public class SDNStreamClassifyTopological : BaseSDNTraverseAlgorithm
    {
        public SDNStreamClassifyTopological(Network network)
            : base(network)
        { }

        public IEnumerable<PolylineResult> Execute()
        {


            int[] classify = new int[Network.Graph.Vertices.Count()];
            for (int i = 0; i < classify.Length; i++)
            {
                classify[i] = 1;
            }
            // Walks up from each pour point and gives the source one more than its downstream value.
            // Starting everywhere at 1, each vertex keeps the largest count of edges to its pour point.
            TraverseUpStreamAll((a, e, f) =>
            {
                if (classify[e.Target] + 1 > classify[e.Source])
                {
                    classify[e.Source] = classify[e.Target] + 1;
                }
            });

            var result = Network.Graph.Edges.Select(a => Network.GetPolylineResult(a, classify[a.Target]));
            return result;


        }



    }
}
