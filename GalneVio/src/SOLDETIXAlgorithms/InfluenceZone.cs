/*
 * Splits the network into influence zones. Each Execute seeds one zone at a vertex with an
 * influence budget. Dijkstra over edge Tag costs then lets that zone claim every vertex where the
 * budget minus the distance beats the value already stored there. The per-vertex arrays persist
 * across Execute calls until Reset, so several zones compete and the highest leftover influence
 * wins. GetInfluenceZoneArea turns one zone's vertices into polyline results, using whole edges
 * where influence covers the cost and cut-down stretches where it runs out. GetNoMansLand does the
 * same for vertices and edge stretches that no zone reached.
 */
using GalneVio.SOLDETIXAlgorithms;
using QuickGraph.Algorithms;
using QuickGraph.Algorithms.ShortestPath;
using System;
using System.Collections.Generic;
using System.Linq;

namespace GalneVio.SOLDETIXAlgorithms
{
    /// <summary>
    /// Equality and hashing come from the default struct comparison of the single int field, so two
    /// zones with the same Value are equal and work as the same dictionary key.
    /// </summary>
    public struct NetworkInfluenceZone
    {
        private int m_index;

        public NetworkInfluenceZone(int value)
            : this()
        {
            this.Value = value;
        }

        public int Value
        {
            get { return m_index; }
            set { m_index = value; }
        }

        /// <summary>
        /// -1 marks an unclaimed vertex; each call returns a new instance, but it compares equal to
        /// any other -1 zone.
        /// </summary>
        public static NetworkInfluenceZone NoMansZone
        {
            get
            {
                return new NetworkInfluenceZone(-1);
            }
        }

        public override string ToString()
        {
            return this.Value.ToString();
        }
    }

    public sealed class InfluenceZoneResult
    {
        private List<PolylineResult> m_polylines;
        private List<NetworkVertex> m_vertices;

        public InfluenceZoneResult()
        {
            this.m_polylines = new List<PolylineResult>();
            this.m_vertices = new List<NetworkVertex>();
        }

        public IEnumerable<PolylineResult> Polylines
        {
            get
            {
                return this.m_polylines;
            }
        }

        public IEnumerable<NetworkVertex> EndVertices
        {
            get { return m_vertices; }
        }

        internal List<PolylineResult> BasePolylines
        {
            get
            {
                return m_polylines;
            }
        }

        internal void AddPolyline(PolylineResult item)
        {
            this.m_polylines.Add(item);
        }

        internal void AddEndVertex(NetworkVertex vertex)
        {
            this.m_vertices.Add(vertex);
        }
    }

    public sealed class InfluenceZoneAlgorithm : BaseNetworkAlgorithm
    {
        /// <summary>
        /// Indexed directly by vertex number, so vertices must run from 0 to VertexCount - 1.
        /// </summary>
        private readonly NetworkInfluenceZone[] m_vertexInfZone;
        /// <summary>
        /// Leftover influence at each vertex: the claiming zone's budget minus the vertex's
        /// distance from that zone's seed.
        /// </summary>
        private readonly double[] m_vertexInfluence;
        /// <summary>
        /// Budget last seeded for each zone; used to turn leftover influence back into a distance
        /// from the seed.
        /// </summary>
        private readonly Dictionary<NetworkInfluenceZone, double> m_totalInfluences;

        public InfluenceZoneAlgorithm(Network network)
            : base(network)
        {
            m_vertexInfZone = new NetworkInfluenceZone[network.Graph.VertexCount];
            m_vertexInfluence = new double[network.Graph.VertexCount];
            m_totalInfluences = new Dictionary<NetworkInfluenceZone, double>();

            InitializeAlgorithm();
        }

        /// <summary>
        /// m_totalInfluences is not cleared here, so a zone's budget stays until Execute seeds that
        /// zone again.
        /// </summary>
        private void InitializeAlgorithm()
        {
            for (int i = 0; i < m_vertexInfZone.Length; i++)
            {
                m_vertexInfZone[i] = NetworkInfluenceZone.NoMansZone;
            }

            for (int i = 0; i < m_vertexInfluence.Length; i++)
            {
                m_vertexInfluence[i] = 0;
            }
        }

        public void Reset()
        {
            InitializeAlgorithm();
        }

        /// <summary>
        /// Example: with influence 10, a vertex at distance 4 gets 6 if its stored value is below
        /// 6. Distances of 10 or more give 0 or less, which never beats the starting 0, so those
        /// vertices stay unclaimed. The strict comparison means that on a tie the zone already
        /// holding the vertex keeps it.
        /// </summary>
        public void Execute(int vertex, double influence, NetworkInfluenceZone zone)
        {
            m_vertexInfZone[vertex] = zone;
            m_vertexInfluence[vertex] = influence;
            if (m_totalInfluences.ContainsKey(zone))
            {
                m_totalInfluences[zone] = influence;
            }
            else
            {
                m_totalInfluences.Add(zone, influence);
            }

            // TryGetDistance fails for vertices that cannot be reached from the seed, and those
            // vertices are left untouched.
            var dijk = new QuickGraph.Algorithms.ShortestPath.DijkstraShortestPathAlgorithm<int, NetworkEdge>(
                Network.Graph,
                a => a.Tag,
                DistanceRelaxers.ShortestDistance);
            dijk.Compute(vertex);
            foreach (int ivertex in Network.Graph.Vertices)
            {
                double distance;
                if (dijk.TryGetDistance(ivertex, out distance))
                {
                    double dst = influence - distance;
                    if (m_vertexInfluence[ivertex] < dst)
                    {
                        m_vertexInfluence[ivertex] = dst;
                        m_vertexInfZone[ivertex] = zone;
                    }
                }
            }
        }

        /// <summary>
        /// For each vertex in the zone, every out-edge is either added whole or cut where the
        /// influence runs out. The vertex itself is then added as an end vertex if it is a tip of
        /// the zone.
        /// </summary>
        public InfluenceZoneResult GetInfluenceZoneArea(NetworkInfluenceZone zone)
        {
            if (zone.Equals(NetworkInfluenceZone.NoMansZone))
            {
                return GetNoMansLand();
            }

            InfluenceZoneResult result = new InfluenceZoneResult();
            HashSet<PolylineResult> polys = new HashSet<PolylineResult>();
            HashSet<Polyline> visited = new HashSet<Polyline>();

            var query =
                from vertex in this.Network.Graph.Vertices
                where this.m_vertexInfZone[vertex].Equals(zone)
                select vertex;

            foreach (int vertex in query)
            {
                foreach (NetworkEdge edge in Network.Graph.OutEdges(vertex))
                {
                    NetworkEdge currentEdge = edge;
                    double tag = currentEdge.Tag;
                    if (m_vertexInfZone[currentEdge.Target].Equals(zone))
                    {
                        #region Edge end in the same zone
                        // The whole edge is used when both ends are in this zone and the cost fits
                        // inside the source's leftover influence.
                        if (tag <= m_vertexInfluence[vertex])
                        {
                            if (!visited.Contains(currentEdge.Polyline))
                            {
                                double influence = m_vertexInfluence[vertex];
                                bool reverse = true;
                                // influence becomes the smaller of the two ends' values, and
                                // reverse is true when the source is the smaller or equal end.
                                if (influence > m_vertexInfluence[currentEdge.Target])
                                {
                                    influence = m_vertexInfluence[currentEdge.Target];
                                    reverse = false;
                                }

                                bool equals = currentEdge.Polyline.FromNode.Equals(
                                    Network.GetVertexAt(currentEdge.Source).Point);
                                Polyline poly = currentEdge.Polyline;
                                // Both branches orient the polyline so that it runs from the
                                // higher-influence end to the lower one, which is away from the
                                // seed.
                                if (reverse && equals)
                                {
                                    poly = poly.Reverse();
                                }
                                else if (!reverse && !equals)
                                {
                                    poly = poly.Reverse();
                                }

                                PolylineResult pr = new PolylineResult(
                                    poly,
                                    currentEdge.Polyline.DataIndex,
                                    currentEdge.Tag,
                                    true,
                                    PolylineDirection.Forward,
                                    0,
                                    zone);

                                // Budget minus the smaller end influence gives the distance from
                                // the seed to the far end; with budget 10 and end influences 6 and
                                // 3, this is 7.
                                pr.AccumulatedFromCosts = m_totalInfluences[zone] - influence;
                                polys.Add(pr);
                                // Marking the Polyline stops the twin edge in the opposite
                                // direction, which shares it, from adding the same stretch again.
                                visited.Add(currentEdge.Polyline);
                            }

                            continue;
                        }

                        #endregion
                    }

                    #region Split edge cost

                    double influenceCurrentSource = m_vertexInfluence[vertex]; ;
                    bool foundIt = false;
                    IEnumerable<NetworkEdge> targetOutEdges;
                    // foundIt is true when a reverse edge from target back to this vertex exists,
                    // so the edge is two-way.
                    if (Network.Graph.TryGetEdges(currentEdge.Target, currentEdge.Source, out targetOutEdges))
                    {
                        foundIt = targetOutEdges.Any(a => a.Target.Equals(vertex));
                    }

                    if (foundIt)
                    {
                        if (visited.Contains(currentEdge.Polyline))
                        {
                            continue;
                        }
                        else
                        {
                            // When the neighbor in the same zone can cover the whole cost, its own
                            // pass adds the edge whole, so no partial stretch is added from this
                            // side.
                            if (m_vertexInfZone[vertex].Equals(m_vertexInfZone[currentEdge.Target]))
                            {
                                double neighborVertexInfluence = m_vertexInfluence[currentEdge.Target];
                                if (neighborVertexInfluence >= tag)
                                {
                                    continue;
                                }
                            }
                        }
                    }

                    if (foundIt)
                    {
                        // On a two-way edge both ends push influence into it, so the divisor is
                        // their sum, floored at the edge cost. With source 6, target 5 and tag 10,
                        // the source gets 6/11 of the edge; with source 3, target 5 and tag 10,
                        // the divisor stays 10 and the source gets 3/10.
                        influenceCurrentSource += m_vertexInfluence[currentEdge.Target];
                    }

                    // On a one-way edge into another zone whose cost is within the source's
                    // influence, the divisor equals that influence, the ratio is 1 and the full
                    // length is kept.
                    influenceCurrentSource = influenceCurrentSource > tag ? influenceCurrentSource : tag;
                    double partialLength = 0;

                    partialLength = currentEdge.Polyline.GetLength();

                    // Length and cost are scaled by the same ratio; length 100, cost 10 and ratio
                    // 0.3 give a 30-unit stretch costing 3.
                    double length = partialLength * (m_vertexInfluence[vertex] / influenceCurrentSource);
                    double newcost = currentEdge.Tag * (m_vertexInfluence[vertex] / influenceCurrentSource);
                    // eq tells GetSubpolyline and the direction which end of the stored polyline
                    // sits at the source vertex.
                    bool eq = currentEdge.Polyline.FromNode.Equals(Network.GetVertexAt(currentEdge.Source).Point);
                    Polyline p = currentEdge.Polyline.GetSubpolyline(length, eq);
                    PolylineDirection d = eq ? PolylineDirection.Forward : PolylineDirection.Reverse;

                    var pres = new PolylineResult(
                                p,
                                currentEdge.Polyline.DataIndex,
                                newcost,
                                false,
                                d,
                                length,
                                zone);
                    // The distance to the source plus the partial cost; with budget 10, source
                    // influence 3 and newcost 3, this is 10, the edge of the zone.
                    pres.AccumulatedFromCosts = m_totalInfluences[zone] - m_vertexInfluence[vertex] + newcost;
                    polys.Add(pres);
                    // The cut point becomes an end vertex and takes the source vertex's Level.
                    result.AddEndVertex(
                        new NetworkVertex(
                        pres.GraphicPolyline.ToNode,
                        Network.GetVertexAt(vertex).Level));
                    #endregion
                }

                NetworkEdge[] resulta;
                // Take(2) is enough to tell zero, one or several out-edges apart.
                resulta = this.Network.Graph.OutEdges(vertex).Take(2).ToArray();
                // A vertex with no out-edges, or with a single out-edge whose target has no higher
                // influence, is a tip of the zone and is added as an end vertex.
                if (resulta.Length != 0)
                {
                    if (resulta.Length != 1)
                    {
                        continue;
                    }
                    else if (!(m_vertexInfluence[resulta.First().Target] > m_vertexInfluence[vertex]))
                    {
                        continue;
                    }
                }

                result.AddEndVertex(Network.GetVertexAt(vertex));
            }

            result.BasePolylines.AddRange(polys);
            return result;
        }

        /// <summary>
        /// Collects three kinds of stretch: whole edges with both ends unclaimed, the unreached far
        /// part of edges leaving a zone, and the uncovered middle of edges whose end influences
        /// together fall short of the cost.
        /// </summary>
        public InfluenceZoneResult GetNoMansLand()
        {
            InfluenceZoneResult result = new InfluenceZoneResult();

            HashSet<PolylineResult> polys = new HashSet<PolylineResult>();
            HashSet<Polyline> visited = new HashSet<Polyline>();

            var nozone =
                from vertex in this.Network.Graph.Vertices
                where this.m_vertexInfZone[vertex].Equals(NetworkInfluenceZone.NoMansZone)
                select vertex;

            foreach (int vertex in nozone)
            {
                foreach (var edge in Network.Graph.OutEdges(vertex))
                {
                    NetworkEdge currentEdge = edge;
                    double tag = currentEdge.Tag;

                    if (m_vertexInfZone[currentEdge.Target].Equals(NetworkInfluenceZone.NoMansZone))
                    {
                        var pres = Network.GetPolylineResult(currentEdge);
                        if (!polys.Contains(pres))
                        {
                            // Checking the Polyline keeps only one of the two twin edges of a
                            // two-way link.
                            if (!visited.Contains(currentEdge.Polyline))
                            {
                                polys.Add(pres);
                                visited.Add(currentEdge.Polyline);
                            }
                        }
                    }
                }
            }

            // Edges from a claimed vertex into an unclaimed one; only the part past the source's
            // influence is unreached.
            var query0 =
                from edge in this.Network.Graph.Edges
                where !this.m_vertexInfZone[edge.Source].Equals(
                    NetworkInfluenceZone.NoMansZone)
                where this.m_vertexInfZone[edge.Target].Equals(NetworkInfluenceZone.NoMansZone)
                select edge;

            foreach (var edge in query0)
            {
                double influenceZoneSource = this.m_vertexInfluence[edge.Source];
                // Example: length 100, tag 10 and source influence 4 give a 60-unit stretch
                // costing 6.
                double weight = edge.Polyline.GetLength() * ((edge.Tag - influenceZoneSource) / edge.Tag);
                double weight2 = edge.Tag - influenceZoneSource;
                // This compares against the target's point, because the kept stretch lies at the
                // target end.
                bool eq = edge.Polyline.FromNode.Equals(Network.GetVertexAt(edge.Target).Point);
                Polyline p = edge.Polyline.GetSubpolyline(weight, eq);
                PolylineDirection d = eq ? PolylineDirection.Forward : PolylineDirection.Reverse;
                PolylineResult ppress = new PolylineResult(
                        p,
                        edge.Polyline.DataIndex,
                        weight2,
                        false,
                        d,
                        weight,
                        NetworkInfluenceZone.NoMansZone);
                polys.Add(ppress);
            }

            // Edges whose ends are both claimed, possibly by different zones, but whose influences
            // leave a gap in the middle.
            var query =
                from edge in this.Network.Graph.Edges
                where !this.m_vertexInfZone[edge.Source].Equals(
                    NetworkInfluenceZone.NoMansZone)
                where !this.m_vertexInfZone[edge.Target].Equals(
                    NetworkInfluenceZone.NoMansZone)
                where (this.m_vertexInfluence[edge.Source]
                    + this.m_vertexInfluence[edge.Target]) < edge.Tag
                select edge;

            // Each Polyline is handled once, so the twin of a two-way edge does not add the same
            // gap again.
            HashSet<Polyline> currentPolylines = new HashSet<Polyline>();
            foreach (var edge in query)
            {
                if (!currentPolylines.Contains(edge.Polyline))
                {
                    currentPolylines.Add(edge.Polyline);
                    double inf0 = this.m_vertexInfluence[edge.Source];
                    double inf1 = this.m_vertexInfluence[edge.Target];
                    bool eq =
                        edge.Polyline.FromNode.Equals(
                            this.Network.GetVertexAt(edge.Source).Point);
                    // Example: length 100, tag 10, inf0 3 and inf1 2 give w0 30, w1 20 and a
                    // middle w2 of 50, with a gap cost pr of 5.
                    double w0 = edge.Polyline.GetLength() * (inf0 / edge.Tag);
                    double w1 = edge.Polyline.GetLength() * (inf1 / edge.Tag);
                    double w2 = edge.Polyline.GetLength() - w0 - w1;
                    Polyline p;
                    if (eq)
                    {
                        // First the w0 stretch is cut from the source end, then the middle w2 is
                        // kept from the source side of what is left.
                        p = edge.Polyline.GetSubpolyline(edge.Polyline.GetLength() - w0, false);
                        p = p.GetSubpolyline(w2, false);
                    }
                    else
                    {
                        // Same cut, with the flag flipped because the stored polyline begins at
                        // the edge's target.
                        p = edge.Polyline.GetSubpolyline(edge.Polyline.GetLength() - w0, true);
                        p = p.GetSubpolyline(w2, false);
                    }

                    double pr = edge.Tag - inf0 - inf1;

                    PolylineResult pp = new PolylineResult(
                        p,
                        edge.Polyline.DataIndex,
                        pr,
                        false,
                        PolylineDirection.Forward,
                        w0,
                        NetworkInfluenceZone.NoMansZone);
                    polys.Add(pp);
                }
            }

            result.BasePolylines.AddRange(polys);
            return result;
        }
    }
}
