/*
 * Builds small networks by hand and checks routing, zone, reachability, editing and stream-network
 * (SDN) algorithms against worked values. Vertices takes flat x,y pairs and numbers the vertices
 * from 0 in order. Link gives each polyline the edge count from before its AddEdge call, so a
 * two-way link in Road takes two edge slots and the next polyline ID rises by two. FileTests also
 * uses Road.
 */
using System.Collections.Generic;
using System.Linq;
using GalneVio;
using GalneVio.SDNAlgorithms;
using GalneVio.SOLDETIXAlgorithms;
using Xunit;

namespace GalneVio.Tests
{
    /// <summary>Algorithms on small hand-built networks.</summary>
    public class NetworkTests
    {
        /// <summary>Square 0(0,0) 1(10,0) 2(10,10) 3(0,10), two-way cost 10, diagonal 0-2 cost 15, isolated 4(50,50).</summary>
        internal static Network Road()
        {
            // Vertex 4 at (50,50) gets no links and serves the unreachable cases.
            var net = Vertices(0, 0, 10, 0, 10, 10, 0, 10, 50, 50);
            Link(net, 0, 1, 10, true); Link(net, 1, 2, 10, true); Link(net, 2, 3, 10, true);
            // Road ends with ten directed edges and polyline IDs 0, 2, 4, 6 and 8.
            Link(net, 3, 0, 10, true); Link(net, 0, 2, 15, true);
            return net;
        }

        /// <summary>Streams flowing down: 0->2, 1->2, 2->3, 4->3 (ids 0..3).</summary>
        static Network Streams()
        {
            var net = Vertices(0, 10, 10, 10, 5, 5, 5, 0, 10, 0);
            // One-way links get IDs 0 to 3 in call order. Vertices 0, 1 and 4 have no inflow, and
            // 3 has no outflow.
            Link(net, 0, 2, 1, false); Link(net, 1, 2, 1, false); Link(net, 2, 3, 1, false); Link(net, 4, 3, 1, false);
            return net;
        }

        static Network Vertices(params double[] xy)
        {
            var net = new Network();
            for (int i = 0; i < xy.Length; i += 2)
                net.AddVertex(new NetworkVertex(xy[i], xy[i + 1]));
            return net;
        }

        static void Link(Network net, int a, int b, double cost, bool twoWay)
        {
            // The polyline ID is EdgeCount before AddEdge; UnreachableZones relies on this to
            // expect ID 10.
            var pl = new Polyline(new[] { net.GetVertexAt(a).Point, net.GetVertexAt(b).Point }, net.Graph.EdgeCount);
            net.AddEdge(a, b, cost, twoWay, pl);
        }

        /// <summary>
        /// Sums drawn lengths, not costs.
        /// </summary>
        static double Length(IEnumerable<PolylineResult> r) => r.Sum(p => p.GraphicPolyline.GetLength());

        [Fact]
        public void Dijkstra_FindsCheapestPathOrNull()
        {
            var net = Road();
            // From 1 to 3 the cheapest route is two sides of cost 10; any route using the diagonal
            // costs at least 25.
            var path = new DijkstraShortestPathAlgorithm(net).Execute(1, 3).ToList();
            Assert.Equal(new[] { 10.0, 10.0 }, path.Select(p => p.Cost));
            // AccumulatedFromCosts is the cost reached before each step: 0, then 10.
            Assert.Equal(new[] { 0.0, 10.0 }, path.Select(p => p.AccumulatedFromCosts));
            Assert.Equal(new PointD(10, 0), path[0].GraphicPolyline.FromNode);
            Assert.Equal(new PointD(0, 10), path[1].GraphicPolyline.ToNode);
            // The isolated vertex 4 yields null, not an empty path.
            Assert.Null(new DijkstraShortestPathAlgorithm(net).Execute(0, 4));

            var nd = new NetworkDijkstraShortestPath(net);
            nd.ComputeForRoot(0);
            Assert.True(nd.TryGetDistance(2, out double d));
            // 15 along the diagonal beats 20 round the square, so the path is one edge into 2.
            Assert.Equal(15, d);
            Assert.True(nd.TryGetPath(2, out IEnumerable<NetworkEdge> edges));
            Assert.Equal(2, edges.Single().Target);
        }

        [Fact]
        public void RankedShortestPaths_GivesKCheapest()
        {
            var paths = new RankedShortestPathsAlgorithm(Road()).Execute(0, 2, 3).ToList();
            // Tag holds the edge cost: first the diagonal alone (15), then the two ways round the
            // square (20 each).
            Assert.Equal(new[] { 15.0, 20.0, 20.0 }, paths.Select(p => p.Sum(e => e.Tag)));
        }

        [Fact]
        public void ODMatrix_GivesReachablePairsWithMergedPaths()
        {
            var od = new ODMatrixAlgorithm(Road()).Execute(new[] { 0, 1 }, new[] { 2, 3, 4 })
                .OrderBy(r => r.Origin).ThenBy(r => r.Destination).ToList();
            // No origin reaches vertex 4, so its pairs are left out rather than listed.
            Assert.Equal(new[] { "0>2", "0>3", "1>2", "1>3" }, od.Select(r => r.Origin + ">" + r.Destination));
            // Distance measures geometry, not cost: 0>2 takes the diagonal, cost 15 but length
            // √200 ≈ 14.142.
            Assert.Equal(new[] { 14.142, 10, 10, 20 }, od.Select(r => System.Math.Round(r.Distance, 3)));
            // The 1>3 route merges two sides into one polyline of three points, length 20.
            var p = od[3].Path;
            Assert.Equal(3, p.Count);
            Assert.Equal(new PointD(10, 0), p.FromNode);
            Assert.Equal(new PointD(0, 10), p.ToNode);
            Assert.Equal(20, p.GetLength(), 6);
        }

        [Fact]
        public void InfluenceZone_SplitsNetworkIntoZoneAndNoMansLand()
        {
            var iz = new InfluenceZoneAlgorithm(Road());
            // Budget 12 from vertex 0: the sides to 1 and 3 (cost 10, length 10) are covered
            // fully, the remaining 2 reaches 2 units along each next side, and the diagonal (cost
            // 15) is covered for 12/15 of its length.
            iz.Execute(0, 12, new NetworkInfluenceZone(1));
            var zone = iz.GetInfluenceZoneArea(new NetworkInfluenceZone(1));
            var rest = iz.GetNoMansLand();
            Assert.Equal(5, zone.Polylines.Count());
            Assert.Equal(3, zone.EndVertices.Count());
            Assert.Equal(20 + 2 + 2 + 12 / 15.0 * System.Math.Sqrt(200), Length(zone.Polylines), 6);
            Assert.Equal(3, rest.Polylines.Count());
            // The zone and the three leftover pieces together make up the whole network, 40 +
            // √200.
            Assert.Equal(40 + System.Math.Sqrt(200), Length(zone.Polylines) + Length(rest.Polylines), 6);

            // Influences 2 and 3 on a link of cost 10 and length 100 leave the stretch from 20 to 70.
            var line = Vertices(0, 0, 100, 0);
            Link(line, 0, 1, 10, false);
            iz = new InfluenceZoneAlgorithm(line);
            iz.Execute(0, 2, new NetworkInfluenceZone(1));
            iz.Execute(1, 3, new NetworkInfluenceZone(2));
            var gap = iz.GetNoMansLand().Polylines.Single().GraphicPolyline;
            // Cost 2 of 10 covers 20 of the 100 units from vertex 0. Cost 3 covers 30 units back
            // from vertex 1, down to x = 70.
            Assert.Equal(new[] { 20.0, 70.0 }, gap.Points.Select(p => p.X).OrderBy(x => x));
        }

        [Fact]
        public void UnreachableZones_AndBreadthFirstCheck()
        {
            var net = Road();
            net.AddVertex(new NetworkVertex(60, 50));
            // This polyline gets ID 10, the edge count after Road.
            Link(net, 4, 5, 1, true);
            var uz = new UnreachableZonesAlgorithm(net);
            Assert.Equal(new[] { 4, 5 }, uz.FindUnreachableVertices(new[] { 0 }).OrderBy(v => v));
            Assert.Equal(10, uz.FindUnreachablePolylines(new[] { 0 }).Single().ID);
            // With 5 as a second source, the separate pair is reached too.
            Assert.Empty(uz.FindUnreachableVertices(new[] { 0, 5 }));

            // Returns the asked targets that 0 reaches, so 4 is left out.
            Assert.Equal(new[] { 2, 3 }, new BreadthFirstCheckPathAlgorithm(net).Execute(0, new[] { 2, 4, 3 }).OrderBy(v => v));
        }

        [Fact]
        public void PseudoVertexAndBarriers_SplitAndRemoveEdges()
        {
            var net = Road();
            // (5,0.5) lies 0.5 from side 0-1, within tolerance 2. New vertex 5 splits both
            // directions of that cost-10 side into halves of cost 5, so 10 edges become 12.
            Assert.Equal(5, net.AddPseudoVertex(new PointD(5, 0.5), 2));
            Assert.Equal(6, net.Vertices.Count());
            Assert.Equal(12, net.Graph.EdgeCount);
            Assert.Equal(new[] { 5.0, 5.0, 5.0, 5.0 },
                net.Graph.Edges.Where(e => e.Source == 5 || e.Target == 5).Select(e => e.Tag));
            // (5,5.5) is about 0.354 from the diagonal y = x and at least 4.5 from every side, all
            // beyond 0.1, so the result is -1.
            Assert.Equal(-1, net.AddPseudoVertex(new PointD(5, 5.5), 0.1));

            net = Road();
            // Direction FromTo removes only 1->2 near (10,5) and keeps 2->1.
            net.RemoveEdgesAtPoint(new PointD(10, 5), 1, Direction.FromTo);
            Assert.False(net.Graph.ContainsEdge(1, 2));
            Assert.True(net.Graph.ContainsEdge(2, 1));
            // Without a direction, both ways of side 2-3 near (5,10) go.
            net.RemoveEdgesAtPoint(new PointD(5, 10), 1);
            Assert.False(net.Graph.ContainsEdge(2, 3) || net.Graph.ContainsEdge(3, 2));
        }

        [Fact]
        public void SDN_SourcesPourPointsAndDanglingPoints()
        {
            var net = Streams();
            Assert.Equal(new[] { 0, 1, 4 }, new SDNFindSourcesAlgorithm(net).Execute().OrderBy(v => v));
            Assert.Equal(new[] { 3 }, new SDNFindPourPointsAlgorithm(net).Execute());
            Assert.False(new SDNDanglingPointsCheck(net).CheckDanglingPoints(out IEnumerable<int> errors));
            // Streams alone fails the check, with vertex 3 reported.
            Assert.Equal(new[] { 3 }, errors);

            net.AddVertex(new NetworkVertex(20, 0));
            Link(net, 4, 5, 1, false);
            Assert.False(new SDNDanglingPointsCheck(net).CheckDanglingPoints(out errors));
            // Once vertex 4 also flows to 5, 4 is reported as well.
            Assert.Equal(new[] { 3, 4 }, errors);
        }

        [Fact]
        public void SDN_TraceUpAndDownStream()
        {
            var trace = new SDNTraceStreamAlgorithm(Streams());
            // Upstream from 3: first the links into 3 (IDs 2 and 3), then the links into 2 (0 and
            // 1).
            Assert.Equal(new[] { 2, 3, 0, 1 }, trace.Execute(3, SDNTraceDirection.UpStream).Select(p => p.ID));
            // Downstream from 0: link 0 into 2, then link 2 into 3.
            Assert.Equal(new[] { 0, 2 }, trace.Execute(0, SDNTraceDirection.DownStream).Select(p => p.ID));
        }

        [Fact]
        public void SDN_DelineateCatchments()
        {
            var algo = new SDNDelineateCatchmentsAlgorithm(Streams());
            var all = algo.Execute(new Dictionary<int, object> { { 3, "C1" } });
            Assert.Equal(4, all.Count);
            Assert.All(all.Values, v => Assert.Equal("C1", v));
            var upper = algo.Execute(new Dictionary<int, object> { { 2, "A" } });
            // Keys are polylines, checked by DataIndex: outlet 2 takes only links 0 and 1 above
            // it.
            Assert.Equal(new[] { 0, 1 }, upper.Keys.Select(p => p.DataIndex).OrderBy(i => i));

            // A loop above the outlet (0->2->0) is walked once.
            var looped = Streams();
            // Adds link 4, from 2 back to 0.
            Link(looped, 2, 0, 1, false);
            // Runs on a task with a 10-second wait, so an endless walk fails the test instead of
            // hanging it; all five links must be labelled.
            var run = System.Threading.Tasks.Task.Run(() => new SDNDelineateCatchmentsAlgorithm(looped).Execute(new Dictionary<int, object> { { 3, "C1" } }));
            Assert.True(run.Wait(10000));
            Assert.Equal(5, run.Result.Count);
        }

        [Fact]
        public void SDN_LoopCheck_FlagsCyclesAndRejoins()
        {
            Assert.Empty(new SDNLoopCheck(Streams()).HasLoops());

            var cycle = Vertices(0, 0, 10, 0, 5, 5);
            Link(cycle, 0, 1, 1, false); Link(cycle, 1, 2, 1, false); Link(cycle, 2, 0, 1, false);
            // The cycle 0->1->2->0 is reported at vertex 0, as one loop of three links.
            Assert.Equal(new[] { 0 }, new SDNLoopCheck(cycle).HasLoops());
            var route = new SDNLoopCheck(cycle).GetLoopPolylines().Single();
            Assert.Equal(0, route.Item1);
            Assert.Equal(3, route.Item2.Count());

            var diamond = Vertices(5, 10, 0, 5, 10, 5, 5, 0);
            Link(diamond, 0, 1, 1, false); Link(diamond, 0, 2, 1, false);
            Link(diamond, 1, 3, 1, false); Link(diamond, 2, 3, 1, false);
            // Vertex 0 splits into two paths that rejoin at 3; the rejoin is reported at 3, though
            // there is no cycle.
            Assert.Equal(new[] { 3 }, new SDNLoopCheck(diamond).HasLoops());
        }

        /// <summary>Streams() plus 3->5 and a separate 6->7: Shreve magnitude, Strahler order, Topological edges to the pour point.</summary>
        [Fact]
        public void SDN_StreamOrders()
        {
            // Links: 0 is 0->2, 1 is 1->2, 2 is 2->3, 3 is 4->3, 4 is 3->5, and 5 is the separate
            // 6->7.
            var net = Vertices(0, 10, 10, 10, 5, 5, 5, 0, 10, 0, 5, -5, 20, 10, 20, 0);
            Link(net, 0, 2, 1, false); Link(net, 1, 2, 1, false); Link(net, 2, 3, 1, false);
            Link(net, 4, 3, 1, false); Link(net, 3, 5, 1, false); Link(net, 6, 7, 1, false);
            // Shreve adds the inflowing magnitudes: link 2 gets 1+1 = 2, and link 4 gets 2+1 = 3.
            Assert.Equal(new[] { 1, 1, 2, 1, 3, 1 }, new SDNStreamClassifyShreve(net).Execute().OrderBy(p => p.ID).Select(p => (int)p.Attribute));
            // Strahler rises only where equal orders meet: link 2 gets 2, and link 4 stays 2 where
            // 2 meets 1.
            Assert.Equal(new[] { 1, 1, 2, 1, 2, 1 }, new SDNStreamClassifyStrahler(net).Execute().OrderBy(p => p.ID).Select(p => (int)p.Attribute));
            // Counts links down to the pour point: links 0 and 1 get 3 (through 2 and 4), while
            // link 4 and the separate 6->7 get 1.
            Assert.Equal(new[] { 3, 3, 2, 2, 1, 1 }, new SDNStreamClassifyTopological(net).Execute().OrderBy(p => p.ID).Select(p => (int)p.Attribute));
        }
    }
}
