/*
 * Builds an origin–destination table. For each origin, processed in parallel, it runs a Dijkstra
 * least-cost search to every destination and records the geometric length and the joined polyline
 * of the path found. Pairs with no path are left out.
 */
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace GalneVio.SOLDETIXAlgorithms
{
    /// <summary>
    /// Plain holder for one origin–destination pair, filled in field by field after construction.
    /// </summary>
    public class ODMatrixResult
    {
        private int m_origin;
        private int m_destination;
        private double m_distance;
        private Polyline m_path;
        public ODMatrixResult()
        { }
        public int Origin
        {
            get { return m_origin; }
            set { m_origin = value; }
        }

        public int Destination
        {
            get { return m_destination; }
            set { m_destination = value; }
        }

        public double Distance
        {
            get { return m_distance; }
            set { m_distance = value; }
        }

        public Polyline Path
        {
            get { return m_path; }
            set { m_path = value; }
        }
    }

    public class ODMatrixAlgorithm : BaseNetworkAlgorithm
    {
        public ODMatrixAlgorithm(Network network)
            : base(network)
        {

        }

        public IEnumerable<ODMatrixResult> Execute(IEnumerable<int> origins, IEnumerable<int> destinations)
        {
            List<ODMatrixResult> result = new List<ODMatrixResult>();
            // Each origin gets its own DijkstraShortestPathAlgorithm, while Network is read by all
            // threads at once. destinations is enumerated once per origin, and the order of the
            // rows in result varies between runs.
            ParallelLoopResult parres = Parallel.ForEach(origins, (inode) =>
                {
                    DijkstraShortestPathAlgorithm dijk = new DijkstraShortestPathAlgorithm(Network);
                    foreach (int targetNode in destinations)
                    {
                        // Execute rebuilds the shortest-path tree on every call, so each pair
                        // repeats the search from its origin.
                        IEnumerable<PolylineResult> path = dijk.Execute(inode, targetNode);
                        if (path != null)
                        {
                            // Distance is the sum of polyline lengths, not of the edge Tag costs
                            // that picked the path, so the two can differ in scale.
                            double distance = path.Sum((a) => a.GraphicPolyline.GetLength());
                            Polyline poly = new Polyline(path.Select((a) => a.GraphicPolyline));
                            ODMatrixResult odmr = new ODMatrixResult();
                            odmr.Origin = inode;
                            odmr.Destination = targetNode;
                            odmr.Distance = distance;
                            odmr.Path = poly;
                            // List<T> is not thread-safe, so additions from parallel iterations
                            // are serialized.
                            lock (result)
                            {
                                result.Add(odmr);
                            }
                        }
                    }
                });

            // Parallel.ForEach returns only after every origin has finished, so the list is
            // complete here.
            return result;
        }
    }
}
