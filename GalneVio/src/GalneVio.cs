/*
 * Builds a directed Network from a polyline shapefile and its paired .dbf table, and later
 * rewrites edge costs from a .dbf table. The delegate-based CreateFromShapefile reads shapes and
 * table records in lockstep and turns each shape part into a polyline. It asks the delegate for
 * that part's direction, costs and node levels, then adds one or two directed edges for it. The
 * NetworkParams and SDN overloads supply that delegate and set net.Params after the build.
 * UpdateNetworkCosts orders edges by the record index stored on their polylines, then walks the
 * table once and retags each record's edges.
 */
using System;
using System.Linq;
using QuickGraph;
using System.IO;
using ET.ShapeFile;
using System.Data;
using GalneVio.SOLDETIXAlgorithms;
using GalneVio.SDNAlgorithms;
 

namespace GalneVio
{
    public class ShapefileSupport
    {
        public ShapefileSupport()
        { }

        /// <summary>
        /// Trims the text, then matches it exactly and case-sensitively: "&lt;FT&gt;" gives FromTo,
        /// "&lt;TF&gt;" gives ToFrom and "&lt;Block&gt;" gives None. Any other text, including an
        /// empty string, falls through to Bidirectional.
        /// </summary>
        public static Direction StringToDirection(string direction)
        {
            Direction dir = Direction.Bidirectional;
            direction = direction.Trim();
            if (direction == "<FT>")
                dir = Direction.FromTo;
            else if (direction == "<TF>")
                dir = Direction.ToFrom;
            else if (direction == "<Block>")
                dir = Direction.None;
            
            return dir;
        }

        /// <summary>
        /// Copies X and Y point by point, so the output has the same length and order as the input.
        /// </summary>
        public static PointD[] ConvertShapePointToPointD(ET.ShapeFile.Point[] points)
        {
            PointD[] pds = new PointD[points.Length];
            for (int i = 0; i < points.Length; i++)
            {
                pds[i] = new PointD(points[i].X, points[i].Y);
            }

            return pds;
        }

        /// <summary>
        /// An empty polyline returns a default-constructed shape polyline with no bounding box set.
        /// Otherwise the result has one part holding every point, and the box is the running min
        /// and max seeded from the first point. For example, points (0,5) and (3,1) give the box
        /// (0,1,3,5).
        /// </summary>
        public static ET.ShapeFile.Polyline ConvertPolylineToShapePolyline(Polyline polyline)
        {
            if(polyline.Count ==0)
                return new ET.ShapeFile.Polyline();
            ET.ShapeFile.Polyline pline = new ET.ShapeFile.Polyline(1, polyline.Count);
            double minx, miny, maxx, maxy;
            minx = polyline[0].X;
            miny = polyline[0].Y;
            maxx = polyline[0].X;
            maxy = polyline[0].Y;
            for (int i = 0; i < polyline.Count; i++)
            {
                PointD pt = polyline[i];
                pline[i] = new ET.ShapeFile.Point(pt.X, pt.Y);
                minx = Math.Min(minx, pt.X);
                miny = Math.Min(miny, pt.Y);
                maxx = Math.Max(maxx, pt.X);
                maxy = Math.Max(maxy, pt.Y);

            }
            pline.BoundingBox = new ET.ShapeFile.Box(minx, miny, maxx, maxy);
            return pline; 

        }

        public static ET.ShapeFile.Polyline[] ConvertPolylinesToShapePolylines(Polyline[] polylines)
        {
            ET.ShapeFile.Polyline[] pls = new ET.ShapeFile.Polyline[polylines.Length];
            for (int i = 0; i < polylines.Length; i++)
            {
                pls[i] = ConvertPolylineToShapePolyline(polylines[i]);
            }

            return pls;

        }

        /// <summary>
        /// Shape records and .dbf records are read in step, so index is the zero-based record
        /// number and is stored on every part's polyline as its data index. That number is what
        /// UpdateNetworkCosts later matches against table rows. Each part of a multi-part shape
        /// becomes its own edge or edge pair, and all of them share the same index. Both readers
        /// are closed in finally, even when the type check or the delegate throws.
        /// </summary>
        public static Network CreateFromShapefile(string fileName, FuncGetPolylineAttrbites funcGetAttributes)
        {
            Network net = null;
            int index = -1;
            string dbfFileName = Path.ChangeExtension(fileName, ".dbf");
            ShapeFileReader shpReader = null;
            DBFReader dbfReader = null;
 
            try
            {
                shpReader = new ShapeFileReader(fileName);
                 
                // Only PolyLine and PolyLineZ are accepted; any other type throws before the .dbf
                // is opened.
                if (shpReader.MainHeader.ShapeType != ShapeTypes.PolyLine 
                    && shpReader.MainHeader.ShapeType != ShapeTypes.PolyLineZ)
                {
                    throw new Exception("Currently only Polyline and PolylineZ are supported.");
                }

                dbfReader = new DBFReader(dbfFileName);
 
                net = new Network();
                net.Name = Path.GetFileNameWithoutExtension(fileName);
          
                while (shpReader.MoveNext())
                {
                    index++;

                    // The table cursor advances before the empty-shape check so that skipping an
                    // empty shape still consumes its record. Without this, every later shape would
                    // be paired with the wrong row.
                    dbfReader.MoveNext();

                    ET.ShapeFile.Polyline pl = (ET.ShapeFile.Polyline)shpReader.Current;
                    if (pl.NumPoints == 0)
                    {
                        continue;
                    }

                    // The only case is default, so both accepted shape types go through the same
                    // per-part handling.
                    switch (shpReader.MainHeader.ShapeType)
                    {
             
                        default:
                            for (int i = 0; i < pl.NumParts; i++)
                            {
                                 
                                #region Start and End nodes;

                                Polyline rawPL = new Polyline(ConvertShapePointToPointD( pl.GetPart(i)), index);
                                PolylineAttributes attributes = funcGetAttributes(rawPL, dbfReader);

                                // A blocked part adds no vertices and no edges.
                                if (attributes.Direction == Direction.None)
                                    continue;

                                NetworkVertex source = new NetworkVertex(rawPL.FromNode, attributes.FromNodeLevel);
                                NetworkVertex target = new NetworkVertex(rawPL.ToNode, attributes.ToNodeLevel);

                                int sourceId = net.AddVertex(source);
                                int targetId = net.AddVertex(target);
                                switch (attributes.Direction)
                                {
                                    // Both edges share the same polyline object: the forward edge
                                    // carries Costs and the reverse edge carries TFCosts.
                                    case Direction.Bidirectional:
                                        net.AddEdge(sourceId, targetId, attributes.Costs, false, rawPL);
                                        net.AddEdge(targetId, sourceId, attributes.TFCosts, false, rawPL);
                                        break;
                                    case Direction.FromTo:
                                        net.AddEdge(sourceId, targetId, attributes.Costs, false, rawPL);
                                       
                                        break;
                                    case Direction.ToFrom:
                                        net.AddEdge(targetId, sourceId, attributes.TFCosts, false, rawPL);
                                       
                                        break;

                                }

                                #endregion

                            }
                            break;
                    }


                }


            }
            finally
            {
                if (shpReader != null)
                    shpReader.Close();
                if (dbfReader != null)
                    dbfReader.Close();
            }


            return net;
        }

        /// <summary>
        /// Tries an integer conversion first. If that throws, it tries a double and clamps only
        /// values below 0 to 0 and above 255 to 255. An in-range double that failed the integer
        /// step keeps the default 1; for example, the string "2.5" fails ToInt32 and parses as 2.5,
        /// so it stays 1. If both conversions throw, the result is also 1.
        /// </summary>
        static int ToNetworkLevel(object a)
        {
            int level = 1;
            try
            {
                try
                {
                    level = Convert.ToInt32(a);
                }
                catch
                {
                    var doubleValue = Convert.ToDouble(a);
                    if (doubleValue < 0)
                    {
                        level = 0;
                    }
                    else if (doubleValue > 255)
                    {
                        level = 255;
                    }
                }
            }
            catch
            {
                level = 1;
            }

            return level;
        }


        /// <summary>
        /// Node levels follow the same pattern as costs. With no level attribute, the from and to
        /// levels are NetworkALevel and NetworkBLevel. With one, the from level comes from that
        /// field and the to level is always 1.
        /// </summary>
        public static Network CreateFromShapefile(string fileName, NetworkParams attributeNames)
        {
            // With no cost attribute, both directions use the constants AConst and BConst. With
            // one, both directions cost the value times AConst.
            Network net = CreateFromShapefile(fileName, (a, b) =>
            {
                double aCost, bCost;
                if (attributeNames.AttributeName == null ||
                    attributeNames.AttributeName.Length == 0)
                {
                    aCost = attributeNames.AConst;
                    bCost = attributeNames.BConst;
                }
                else
                {
                    aCost = Convert.ToDouble(b.GetRecord()[attributeNames.AttributeName]) * attributeNames.AConst;
                    bCost = aCost;
                }

                int fromLevel, toLevel;
                fromLevel = 1;
                toLevel = 1;

                if (attributeNames == null ||
                    attributeNames.NetworkLevelName == null ||
                    attributeNames.NetworkLevelName.Length == 0)
                {
                    fromLevel = attributeNames.NetworkALevel;
                    toLevel = attributeNames.NetworkBLevel;
                }
                else
                {
                    fromLevel = ToNetworkLevel(b.GetRecord()[attributeNames.NetworkLevelName]);
                    toLevel = 1;
                }



                // attributeNames.Direction holds the name of the table column, not a direction
                // value.
                Direction dir = StringToDirection(Convert.ToString(b.GetRecord()[attributeNames.Direction]));

                return new PolylineAttributes() { Direction = dir, Costs = aCost, TFCosts = bCost, FromNodeLevel = fromLevel, ToNodeLevel = toLevel };
            });

            net.Params = attributeNames;
            return net;
        }


        /// <summary>
        /// Every part costs its record's Shape_Leng value times 1000 in the forward direction.
        /// TFCosts and the node levels are left unset. Params records the source path, the SDN type
        /// and the direction column name.
        /// </summary>
        public static Network CreateSDNFromShapefile(string fileName, string directionAttrName)
        {
            Network net = CreateFromShapefile(fileName, (a, b) =>
            {
                double costs = Convert.ToDouble(b.GetRecord()["Shape_Leng"]) * 1000;

                Direction dir = StringToDirection(Convert.ToString(b.GetRecord()[ directionAttrName]));

                return new PolylineAttributes() { Direction= dir, Costs = costs };



            });

            NetworkParams p = new NetworkParams()
            {
                DataSourceFullPath = fileName ,
                NetworkType = NetworkType.SDN,
                Direction = directionAttrName 
            };
            net.Params = p;
            return net;
        }

        /// <summary>
        /// Makes one pass over the table. Before each MoveNext, every edge whose polyline data
        /// index equals the current record number is taken out of the graph, given a new Tag from
        /// compute while the reader sits on that record, and added back. For example, edges with
        /// data indices 0, 0 and 2 get updated on records 0, 0 and 2, and record 1 updates nothing.
        /// Edges with an index past the last record are left unchanged.
        /// </summary>
        public static void UpdateNetworkCosts(Network network, string dbfFileName, Func<NetworkEdge, DBFReader, double> compute)
        {
            dbfFileName = Path.ChangeExtension(dbfFileName, ".dbf");
            DBFReader dbfReader = new DBFReader(dbfFileName);

            try
            {
                int edgeIndex = 0;
                // The zero-based record number, which the edges carry as DataIndex.
                int recordIndex = 0;
                // Sorting by data index lets a single forward cursor over the edges stay aligned
                // with the forward-only table reader.
                var edges = network.Graph.Edges.ToArray().OrderBy(a=>a.Polyline.DataIndex).ToArray();
                while (dbfReader.MoveNext())
                {

                    while (edgeIndex < edges.Length && edges[edgeIndex].Polyline.DataIndex == recordIndex)
                    {
                       
                        bool bRemove =
                            network.Graph.RemoveEdge(edges[edgeIndex]);

                        NetworkEdge ne = edges[edgeIndex];
                        ne.Tag = compute(edges[edgeIndex], dbfReader);

                     
                        bool bAdd = network.Graph.AddEdge(ne);

                        edgeIndex++;
                    }

                    recordIndex++;


                }


            }
            finally
            {
                dbfReader.Close();
            }




        }

        /// <summary>
        /// Every edge, in either direction, takes the raw value of one column, with no AConst
        /// scaling.
        /// </summary>
        public static void UpdateNetworkCosts(Network network, string dbfFileName, string newCostAttr)
        {
            UpdateNetworkCosts(network, dbfFileName, (a, b) =>
            {
                return Convert.ToDouble(b.GetRecord()[newCostAttr]);
            });

        }

        /// <summary>
        /// FromTo edges read the FT column and ToFrom edges read the TF column, each times
        /// network.Params.AConst, so Params must be set. An edge with any other direction, or whose
        /// matching column name is null or empty, gets cost 0.
        /// </summary>
        public static void UpdateNetworkCosts(Network network, string dbfFileName, string newFTCostAttr, string newTFCostAttr)
        {
            UpdateNetworkCosts(network, dbfFileName, (a, b) =>
            {
                double d = 0 ;
                if (a.Direction == Direction.FromTo && newFTCostAttr!=null 
                    && newFTCostAttr.Length>0)
                {
                    d = Convert.ToDouble(b.GetRecord()[newFTCostAttr]) * network.Params.AConst;

                }
                else if (a.Direction == Direction.ToFrom && newTFCostAttr!=null 
                    && newTFCostAttr.Length >0)
                {
                    d = Convert.ToDouble(b.GetRecord()[newTFCostAttr]) * network.Params.AConst;
                   

                }

                return d;

            });

        }
    }

    /// <summary>
    /// Holds a point on a polyline together with DistanceA and DistanceB, all fixed at
    /// construction. DistanceB is the polyline's length minus DistanceA; a length of 10 and a
    /// DistanceA of 3 give 7.
    /// </summary>
    public class SnappedPoint
    {
        public SnappedPoint(Polyline polyline, PointD point, double distanceA)
        {
            this.Polyline = polyline;
            this.Point = point;
            this.DistanceA = distanceA;
            this.DistanceB = polyline.GetLength() - distanceA;
        }

        PointD _Point;

        public PointD Point
        {
            get { return _Point; }
            private set { _Point = value; }
        }

        Polyline _Polyline;

        public Polyline Polyline
        {
            get { return _Polyline; }
            private set { _Polyline = value; }
        }

        double _DistanceA;

        public double DistanceA
        {
            get { return _DistanceA; }
            private set { _DistanceA = value; }
        }
        double _DistanceB;

        public double DistanceB
        {
            get { return _DistanceB; }
            private set { _DistanceB = value; }
        }



    }

}
