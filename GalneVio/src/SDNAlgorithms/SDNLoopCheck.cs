/*
 * Flags any vertex reached a second time within one breadth-first walk along out-edges, whether by
 * a cycle or by two branches meeting. It then builds polyline lists for those vertices with a
 * shortest-path search. The instance-level visited array gathers every vertex reached across all
 * walks. HasLoops starts walks from each source, then from any vertex still unreached, which
 * covers parts of the graph with no source, such as a pure cycle.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GalneVio.SOLDETIXAlgorithms;

namespace GalneVio.SDNAlgorithms
{
    public class SDNLoopCheck : BaseNetworkAlgorithm
    {
        public SDNLoopCheck(Network network) :base(network)
        {
            // Sized once per instance and never cleared, so later HasLoops calls on the same
            // instance see the marks left by earlier ones.
            visited = new bool[Network.Graph.VertexCount];
        }

        /// <summary>
        /// From Source to Target
        /// </summary>
        /// <returns></returns>
        public IEnumerable<int> HasLoops()
        {
            var sSources = new SDNFindSourcesAlgorithm(Network);
            HashSet<int> hs = new HashSet<int>();
            var tmp = sSources.Execute();
            bool[] pEdgesVisited = new bool[Network.Graph.VertexCount];

            foreach (var src in tmp)
            {
                Check(hs, pEdgesVisited, src);
            }

            // Each Check marks at least its start vertex, so this loop always ends. IndexOf picks
            // the lowest unreached id as the next start.
            while (visited.Any(a => !a))
            { 
                var source = Array.IndexOf(visited,false );
                Check(hs, pEdgesVisited, source);
            }
            return hs.ToArray();
        }

        bool[] visited;

        /// <summary>
        /// Clears the per-walk marks and then walks from source. A vertex dequeued again in the
        /// same walk goes into loops and is not expanded a second time. For example, with edges
        /// 0→1, 1→2 and 2→0 starting at 0, vertex 0 comes back off the queue and is flagged.
        /// </summary>
        private void Check(HashSet<int> loops, bool[] pEdgesVisited, int source)
        {
            for (int i = 0; i < pEdgesVisited.Length; i++)
            {
                pEdgesVisited[i] = false;
            }

            Queue<int> vertices = new Queue<int>();
            vertices.Enqueue(source);

            while (vertices.Count > 0)
            {
                int v = vertices.Dequeue();
                if (pEdgesVisited[v])
                {
                    if (!loops.Contains(v))
                        loops.Add(v);
                    continue;
                }
                else
                {
                    pEdgesVisited[v] = true;
                    visited[v] = true;
                }

                IEnumerable<NetworkEdge> pEdges;
                if (Network.Graph.TryGetOutEdges(v, out pEdges))
                {
                    foreach (var target in pEdges)
                    {
                        int id = target.Target;
                        vertices.Enqueue(id);
                    }
                }



            }




        }

        /// <summary>
        /// For each flagged vertex, tries every out-edge: a shortest path from that edge's target
        /// back to the vertex, with the edge prepended, forms a closed loop keyed by the vertex.
        /// One vertex can yield several entries. A null path result counts as no path.
        /// </summary>
        public IEnumerable<Tuple<int, IEnumerable<PolylineResult>>> GetLoopPolylines()
        {
            var ret = new List<Tuple<int, IEnumerable<PolylineResult>>>();
            var loops = HasLoops();

            var sp = new DijkstraShortestPathAlgorithm(Network);
            
            foreach (var loop in loops)
            {
                bool bFound = false;
                foreach (var oe in Network.Graph.OutEdges(loop))
                {
                    var b = sp.Execute(oe.Target, loop)?.ToList();
                    if (b != null)
                    {
                        b.Insert(0, Network.GetPolylineResult(oe));
                        ret.Add(new Tuple<int, IEnumerable<PolylineResult>>(loop, b));
                        bFound = true;
                    }

                }

                // Only when no out-edge closes a loop does it try the in-edges. It looks for a
                // path from the vertex to each in-edge's source, prepends that in-edge, and keys
                // the entry by the in-edge's source.
                if (!bFound)
                {
                    foreach (var ie in Network.Graph.Edges.Where(a => a.Target == loop))
                    {

                        var b = sp.Execute(loop, ie.Source)?.ToList();
                        if (b != null)
                        {
                            b.Insert(0, Network.GetPolylineResult(ie));
                            ret.Add(new Tuple<int, IEnumerable<PolylineResult>>(ie.Source, b));
                        }

                    }


                }




            }


            return ret;



        }



    }
}
