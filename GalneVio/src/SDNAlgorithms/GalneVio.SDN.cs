/*
 * Breadth-first walks over a stream network whose edges point from Source to Target. Downstream
 * walks follow edges forward and upstream walks follow them backward. An action runs for each edge
 * leaving an expanded vertex, together with the cost accumulated from edge Tags to reach that
 * vertex. The All variants repeat the walk from every pour point or every source and pass that
 * start vertex to the action as well.
 */
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SDNAlgorithms
{
    public class BaseSDNTraverseAlgorithm : BaseNetworkAlgorithm
    {

        public delegate void VisitNodeAction(NetworkEdge edge, double costToEdge);
        public delegate void VisitNodeWithStartAction(int startNode, NetworkEdge edge, double costToEdge);

        public BaseSDNTraverseAlgorithm(Network network)
            : base(network)
        { }

        /// <summary>
        /// Queue entry pairing a vertex id with the cost accumulated to reach it. The constructor
        /// zeroes the backing fields first because a struct's fields must all be assigned before
        /// its property setters can be called.
        /// </summary>
        public struct VertexCost
        {
            public VertexCost(int v, double c)
            {
                this._Vertex = 0;
                this._Cost = 0;
                this.Vertex = v;
                this.Cost = c;
            }
            int _Vertex;

            public int Vertex
            {
                get { return _Vertex; }
                set { _Vertex = value; }
            }

            double _Cost;

            public double Cost
            {
                get { return _Cost; }
                set { _Cost = value; }
            }


        }

        #region 2010-12-21  Rewritten with Linq

        /// <summary>
        /// Vertex ids index the visited array, so ids must lie between 0 and VertexCount−1. A
        /// vertex is marked when it is dequeued, not when it is queued, so it may sit in the queue
        /// several times; only its first dequeue expands it, using that entry's cost. Every edge is
        /// scanned for each expanded vertex. For example, with outlet 0, edge 1→0 with Tag 5 and
        /// edge 2→1 with Tag 3, the calls are (1→0, 0) and then (2→1, 5).
        /// </summary>
        protected void TraverseUpStream(int outlet, VisitNodeAction action)
        {
            Queue<VertexCost> vertices = new Queue<VertexCost>();

            bool[] visited = new bool[Network.Graph.VertexCount];
            for (int i = 0; i < visited.Length; i++)
            {
                visited[i] = false;
            }

            vertices.Enqueue(new VertexCost(outlet, 0));

            while (vertices.Count > 0)
            {
                VertexCost vc = vertices.Dequeue();
                if (visited[vc.Vertex])
                    continue;

                visited[vc.Vertex] = true;

                var edges = Network.Graph.Edges.Where(a => a.Target == vc.Vertex);
                foreach (var edge in edges)
                {
                    action(edge, vc.Cost);
                    vertices.Enqueue(new VertexCost(edge.Source, vc.Cost + edge.Tag));
                }
            }
        }

        /// <summary>
        /// Mirror of the upstream walk, following out-edges. The cost passed with each edge is the
        /// cost to reach its Source, not including that edge's own Tag.
        /// </summary>
        protected void TraverseDownStream(int inlet, VisitNodeAction action)
        {
            Queue<VertexCost> vertices = new Queue<VertexCost>();
            bool[] visited = new bool[Network.Graph.VertexCount];
            for (int i = 0; i < visited.Length; i++)
            {
                visited[i] = false;
            }

            vertices.Enqueue(new VertexCost(inlet, 0));

            while (vertices.Count > 0)
            {
                VertexCost vc = vertices.Dequeue();
                if (visited[vc.Vertex])
                    continue;

                visited[vc.Vertex] = true;

                var edges = Network.Graph.Edges.Where(a => a.Source == vc.Vertex);
                foreach (var edge in edges)
                {
                    action(edge, vc.Cost);
                    vertices.Enqueue(new VertexCost(edge.Target, vc.Cost + edge.Tag));
                }
            }
        }

        protected void TraverseUpStreamAll(VisitNodeWithStartAction action)
        {
            // Despite its name, this holds the pour points, the vertices with no out-edges, which
            // are the natural starts for an upstream walk.
            var inlets = new SDNFindPourPointsAlgorithm(Network).Execute();
             
            foreach (var inlet in inlets)
            {
                TraverseUpStream(inlet, (e, c) =>
                    {
                        action( inlet,  e,  c);
                    });
            }

        }

        protected void TraverseDownStreamAll(VisitNodeWithStartAction action)
        {
            // Despite its name, this holds the sources, the vertices with no in-edges, from which
            // each downstream walk starts.
            var outlets = new SDNFindSourcesAlgorithm(Network).Execute();
             

            foreach (var outlet in outlets)
            {
                TraverseDownStream(outlet, (e, c) =>
                {
                    action(outlet, e, c);
                });
            }
        }

        #endregion
    }
}
