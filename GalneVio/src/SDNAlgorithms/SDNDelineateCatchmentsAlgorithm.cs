/*
 * For each outlet in turn, a breadth-first walk follows edges against their direction, from target
 * to source, and adds each edge's Tag to a per-vertex distance array that all outlets share, so an
 * outlet's result depends on the outlets walked before it.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public class SDNDelineateCatchmentsAlgorithm : BaseNetworkAlgorithm
    {
        public SDNDelineateCatchmentsAlgorithm(Network network)
            : base(network)
        { }

        private double Tag(NetworkEdge a)
        {
            return a.Tag;
             
        }

        #region 2010-12-21  Rewritten with Linq and  modified on 2011-01-02

        /// <summary>
        /// Assigns each polyline the value of the outlet with the longest upstream path cost to it.
        /// Later outlets win ties only when strictly farther.
        /// </summary>
        public Dictionary<Polyline, object> Execute(Dictionary<int, object> outlets)
        {
            Dictionary<Polyline, object> ret = new Dictionary<Polyline, object>();

            // This array is shared across outlets, and a vertex keeps the largest cost any outlet
            // has reached it with.
            double[] distances = new double[Network.Graph.VertexCount];
            for (int i = 0; i < distances.Length; i++)
                distances[i] = 0;

            foreach (int poutlet in outlets.Keys)
            {

                Queue<int> vertices = new Queue<int>();
                vertices.Enqueue(poutlet);
                // The visited set is per outlet, so a vertex is expanded once per outlet, while
                // every edge into it is still scored.
                HashSet<int> visited = new HashSet<int>();
                visited.Add(poutlet);

                while (vertices.Count > 0)
                {
                    int dv = vertices.Dequeue();
                    // Scans every edge of the graph for each dequeued vertex, so one walk costs
                    // vertices times edges.
                    var edges = Network.Graph.Edges.Where(e => e.Target == dv);
                    foreach (var edge in edges)
                    {
                        if (visited.Add(edge.Source))
                            vertices.Enqueue(edge.Source);
                        // d is the path cost from this outlet to the edge's source, building on
                        // the longest distance recorded for its target.
                        double d = distances[edge.Target] + edge.Tag;
                        // The first outlet to reach a polyline claims it and raises the source's
                        // distance; a later outlet takes the polyline only when its d is strictly
                        // larger, e.g. a stored 5 and a d of 7 reassign it, while a d of 5 keeps
                        // the earlier outlet.
                        if (!ret.ContainsKey(edge.Polyline))
                        {
                            ret.Add(edge.Polyline, outlets[poutlet]);
                            distances[edge.Source] = Math.Max(distances[edge.Source], d);
                        }
                        else
                        {
                            if (d > distances[edge.Source])
                            {
                                distances[edge.Source] = d;
                                ret[edge.Polyline] = outlets[poutlet];
                            }
                        }

                    }

                }
            }

            return ret;
        }

        #endregion 



    }
}
