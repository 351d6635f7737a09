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
            // Walks up from each pour point and copies the lower downstream value to the source.
            // Starting everywhere at 1, values never change, so every edge gets 1.
            TraverseUpStreamAll((a, e, f) =>
            {
                if (classify[e.Target] < classify[e.Source])
                {
                    classify[e.Source] = classify[e.Target] ;
                }
            });

            var result = Network.Graph.Edges.Select(a => Network.GetPolylineResult(a, classify[a.Target]));
            return result;


        }



    }
}
