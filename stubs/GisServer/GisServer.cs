// Stand-in for the web services the import wizards talk to: an ArcGIS Server REST service and an OGC WFS, as a
// small local HTTP service on 127.0.0.1 (HttpListener) that serves the vector files of one folder, each OGR layer
// of each file (.shp .gpkg .geojson .json .gml .kml .sqlite) as one service layer, read through OGR (stubs/OSGeo).
//   REST  <RestUrl>?f=json                  the MapServer "Data": its layers (id, name)
//         <RestUrl>/<id>?f=json             a layer: geometry type, fields, extent
//         <RestUrl>/<id>/query?...&f=json   features as ESRI JSON (where, geometry envelope, outFields,
//                                           returnGeometry, resultOffset, resultRecordCount; pages of MaxRecordCount)
//   WFS   <WfsUrl>?SERVICE=WFS&REQUEST=GetCapabilities | DescribeFeatureType&TYPENAME=n | GetFeature&TYPENAME=n
//         (WFS 1.1.0; the schema and the GML 3 features are written by OGR's GML driver)
// The tests start it in-process on a free port; Program.cs starts it from the command line.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using OSGeo.OGR;

namespace GisServer
{
    public sealed class GisServer : IDisposable
    {
        /// <summary>Largest page the query answers; more features set exceededTransferLimit.</summary>
        public int MaxRecordCount = 1000;

        static readonly string[] Served = { ".shp", ".gpkg", ".geojson", ".json", ".gml", ".kml", ".sqlite" };
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>One served layer: its name and where OGR finds it.</summary>
        sealed class Source
        {
            public string Name, File;
            public int Index;
        }

        readonly List<Source> layers = new List<Source>();
        readonly HttpListener listener = new HttpListener();
        readonly Thread loop;

        public int Port { get; private set; }
        public string RestUrl { get { return "http://127.0.0.1:" + Port + "/arcgis/rest/services/Data/MapServer"; } }
        public string WfsUrl { get { return "http://127.0.0.1:" + Port + "/wfs"; } }

        /// <summary>Serves the layers of the files in sFolder on 127.0.0.1:port (a free port when 0).</summary>
        public GisServer(string sFolder, int port = 0)
        {
            Ogr.RegisterAll();
            foreach (string f in Directory.GetFiles(sFolder).OrderBy(s => s, StringComparer.Ordinal))
            {
                if (!Served.Contains(Path.GetExtension(f).ToLowerInvariant())) continue;
                using (DataSource ds = Ogr.Open(f, 0))
                    for (int i = 0; ds != null && i < ds.GetLayerCount(); i++)
                        layers.Add(new Source { Name = ds.GetLayerByIndex(i).GetName(), File = f, Index = i });
            }
            if (port == 0)
            {
                var probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                port = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
            }
            Port = port;
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            loop = new Thread(Serve) { IsBackground = true };
            loop.Start();
        }

        public void Dispose()
        {
            listener.Close();
        }

        void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); }
                catch (Exception) { return; }
                string type = "application/json", body;
                int status = 200;
                try
                {
                    var q = new NameValueCollection(StringComparer.OrdinalIgnoreCase);
                    q.Add(ctx.Request.QueryString);
                    string path = ctx.Request.Url.AbsolutePath.TrimEnd('/');
                    // The f parameter is never read, so every REST path answers JSON; ArcGIS
                    // Server answers with HTML pages when f is html or missing.
                    if (path.Equals("/wfs", StringComparison.OrdinalIgnoreCase))
                    {
                        type = "text/xml";
                        body = Wfs(q);
                    }
                    else body = Rest(path, q);
                }
                catch (Exception ex)
                {
                    // Errors come back as plain text with HTTP status 404 or 400. An ArcGIS Server
                    // REST endpoint reports its errors as a JSON object under "error". A WFS that
                    // follows the OGC standard reports them as an XML ows:ExceptionReport
                    // document.
                    status = ex is KeyNotFoundException ? 404 : 400;
                    type = "text/plain";
                    body = ex.Message;
                }
                byte[] b = Encoding.UTF8.GetBytes(body);
                ctx.Response.StatusCode = status;
                ctx.Response.ContentType = type + "; charset=utf-8";
                ctx.Response.ContentLength64 = b.Length;
                ctx.Response.OutputStream.Write(b, 0, b.Length);
                ctx.Response.Close();
            }
        }

        Source Find(string name)
        {
            Source s = layers.FirstOrDefault(l => l.Name == name);
            if (s == null) throw new KeyNotFoundException("no layer " + name);
            return s;
        }

        /// <summary>Opens a served layer; the caller disposes the data source.</summary>
        static Layer Open(Source s, out DataSource ds)
        {
            ds = Ogr.Open(s.File, 0);
            return ds.GetLayerByIndex(s.Index);
        }

        // ---------------------------------------------------------------- ArcGIS REST
        string Rest(string path, NameValueCollection q)
        {
            const string root = "/arcgis/rest/services";
            const string service = root + "/Data/MapServer";
            if (path == root)
                return "{\"currentVersion\":10.81,\"folders\":[],\"services\":[{\"name\":\"Data\",\"type\":\"MapServer\"}]}";
            if (path == service)
                return "{\"currentVersion\":10.81,\"serviceDescription\":\"\",\"layers\":[" +
                       string.Join(",", layers.Select((l, i) => "{\"id\":" + i + ",\"name\":" + Str(l.Name) + ",\"parentLayerId\":-1,\"subLayerIds\":null}")) +
                       "],\"tables\":[],\"maxRecordCount\":" + MaxRecordCount + "}";
            if (!path.StartsWith(service + "/")) throw new KeyNotFoundException(path);
            string[] parts = path.Substring(service.Length + 1).Split('/');
            int id;
            if (!int.TryParse(parts[0], out id) || id < 0 || id >= layers.Count || parts.Length > 2 || (parts.Length == 2 && parts[1] != "query"))
                throw new KeyNotFoundException(path);
            DataSource ds;
            Layer lyr = Open(layers[id], out ds);
            using (ds)
                return parts.Length == 1 ? LayerInfo(id, lyr) : Query(lyr, q);
        }

        string LayerInfo(int id, Layer lyr)
        {
            var e = new Envelope();
            lyr.GetExtent(e, 1);
            wkbGeometryType t = Ogr.GT_Flatten(lyr.GetGeomType());
            return "{\"id\":" + id + ",\"name\":" + Str(lyr.GetName()) + ",\"type\":\"Feature Layer\",\"description\":\"\",\"copyrightText\":\"\"" +
                   ",\"geometryType\":\"" + EsriType(lyr) + "\",\"hasZ\":" + (Ogr.GT_HasZ(lyr.GetGeomType()) != 0 ? "true" : "false") +
                   ",\"hasM\":" + (Ogr.GT_HasM(lyr.GetGeomType()) != 0 ? "true" : "false") +
                   ",\"extent\":{\"xmin\":" + N(e.MinX) + ",\"ymin\":" + N(e.MinY) + ",\"xmax\":" + N(e.MaxX) + ",\"ymax\":" + N(e.MaxY) +
                   ",\"spatialReference\":" + SpatialReference(lyr) + "},\"objectIdField\":\"OBJECTID\",\"fields\":" + Fields(lyr, null) +
                   ",\"maxRecordCount\":" + MaxRecordCount + "}";
        }

        /// <summary>The query: features as ESRI JSON.</summary>
        string Query(Layer lyr, NameValueCollection q)
        {
            string where = q["where"];
            if (!string.IsNullOrWhiteSpace(where) && lyr.SetAttributeFilter(where) != 0) throw new ArgumentException("bad where: " + where);
            // The geometry parameter is always read as an envelope, and geometryType, spatialRel,
            // inSR and outSR are never read. ArcGIS Server also accepts points, polylines and
            // polygons, tests the relation that spatialRel names, and projects between inSR, the
            // layer and outSR. Here the envelope and the returned coordinates stay in the layer's
            // own coordinate system.
            string g = q["geometry"];
            if (!string.IsNullOrWhiteSpace(g))
            {
                double[] v = g.TrimStart().StartsWith("{")
                    ? new[] { "xmin", "ymin", "xmax", "ymax" }.Select(k => Number(g, k)).ToArray()
                    : g.Split(',').Select(s => double.Parse(s, Inv)).ToArray();
                lyr.SetSpatialFilterRect(v[0], v[1], v[2], v[3]);
            }
            string[] outFields = string.IsNullOrWhiteSpace(q["outFields"]) || q["outFields"].Trim() == "*" ? null
                : q["outFields"].Split(',').Select(s => s.Trim()).ToArray();
            bool geometry = !"false".Equals(q["returnGeometry"], StringComparison.OrdinalIgnoreCase);
            // returnCountOnly, returnIdsOnly, orderByFields and returnDistinctValues are not read,
            // so such requests still get whole features in the data's order. ArcGIS Server answers
            // them with a count, a list of ids, sorted rows or distinct rows.
            int offset = q["resultOffset"] == null ? 0 : int.Parse(q["resultOffset"], Inv);
            int count = q["resultRecordCount"] == null ? MaxRecordCount : Math.Min(MaxRecordCount, int.Parse(q["resultRecordCount"], Inv));

            FeatureDefn defn = lyr.GetLayerDefn();
            var sb = new StringBuilder();
            sb.Append("{\"objectIdFieldName\":\"OBJECTID\",\"geometryType\":\"").Append(EsriType(lyr))
              .Append("\",\"spatialReference\":").Append(SpatialReference(lyr))
              .Append(",\"fields\":").Append(Fields(lyr, outFields)).Append(",\"features\":[");
            int n = 0, i = 0;
            bool more = false;
            lyr.ResetReading();
            for (Feature f = lyr.GetNextFeature(); f != null; f = lyr.GetNextFeature(), i++)
            {
                using (f)
                {
                    if (i < offset) continue;
                    if (n == count) { more = true; break; }
                    if (n++ > 0) sb.Append(',');
                    sb.Append("{\"attributes\":{\"OBJECTID\":").Append(f.GetFID());
                    for (int k = 0; k < defn.GetFieldCount(); k++)
                    {
                        FieldDefn fd = defn.GetFieldDefn(k);
                        if (outFields != null && !outFields.Contains(fd.GetName(), StringComparer.OrdinalIgnoreCase)) continue;
                        sb.Append(',').Append(Str(fd.GetName())).Append(':');
                        if (!f.IsFieldSetAndNotNull(k)) sb.Append("null");
                        else if (fd.GetFieldType() == FieldType.OFTInteger || fd.GetFieldType() == FieldType.OFTInteger64) sb.Append(f.GetFieldAsInteger64(k));
                        else if (fd.GetFieldType() == FieldType.OFTReal) sb.Append(N(f.GetFieldAsDouble(k)));
                        else sb.Append(Str(f.GetFieldAsString(k)));
                    }
                    sb.Append('}');
                    Geometry geom = f.GetGeometryRef();
                    if (geometry && geom != null) sb.Append(",\"geometry\":").Append(EsriGeometry(geom));
                    sb.Append('}');
                }
            }
            return sb.Append("],\"exceededTransferLimit\":").Append(more ? "true" : "false").Append('}').ToString();
        }

        static string EsriType(Layer lyr)
        {
            wkbGeometryType t = Ogr.GT_Flatten(lyr.GetGeomType());
            if (t == wkbGeometryType.wkbUnknown)
            {
                lyr.ResetReading();
                using (Feature f = lyr.GetNextFeature())
                    if (f != null && f.GetGeometryRef() != null) t = Ogr.GT_Flatten(f.GetGeometryRef().GetGeometryType());
                lyr.ResetReading();
            }
            switch (t)
            {
                case wkbGeometryType.wkbPoint: return "esriGeometryPoint";
                case wkbGeometryType.wkbMultiPoint: return "esriGeometryMultipoint";
                case wkbGeometryType.wkbLineString:
                case wkbGeometryType.wkbMultiLineString: return "esriGeometryPolyline";
                default: return "esriGeometryPolygon";
            }
        }

        static string SpatialReference(Layer lyr)
        {
            OSGeo.OSR.SpatialReference srs = lyr.GetSpatialRef();
            if (srs == null) return "null";
            srs.AutoIdentifyEPSG();
            string code = srs.GetAuthorityCode(null);
            if (code != null) return "{\"wkid\":" + code + "}";
            string wkt;
            srs.ExportToWkt(out wkt);
            return "{\"wkt\":" + Str(wkt) + "}";
        }

        static string Fields(Layer lyr, string[] only)
        {
            FeatureDefn defn = lyr.GetLayerDefn();
            var list = new List<string> { "{\"name\":\"OBJECTID\",\"type\":\"esriFieldTypeOID\",\"alias\":\"OBJECTID\"}" };
            for (int k = 0; k < defn.GetFieldCount(); k++)
            {
                FieldDefn fd = defn.GetFieldDefn(k);
                if (only != null && !only.Contains(fd.GetName(), StringComparer.OrdinalIgnoreCase)) continue;
                string t = fd.GetFieldType() == FieldType.OFTInteger || fd.GetFieldType() == FieldType.OFTInteger64 ? "esriFieldTypeInteger"
                         : fd.GetFieldType() == FieldType.OFTReal ? "esriFieldTypeDouble" : "esriFieldTypeString";
                list.Add("{\"name\":" + Str(fd.GetName()) + ",\"type\":\"" + t + "\",\"alias\":" + Str(fd.GetName()) +
                         (t == "esriFieldTypeString" ? ",\"length\":" + Math.Max(fd.GetWidth(), 254) : "") + "}");
            }
            return "[" + string.Join(",", list) + "]";
        }

        /// <summary>ESRI JSON geometry: x/y, points, paths or rings (outer rings clockwise, holes anticlockwise).</summary>
        static string EsriGeometry(Geometry g)
        {
            wkbGeometryType t = Ogr.GT_Flatten(g.GetGeometryType());
            if (t == wkbGeometryType.wkbPoint)
                return "{\"x\":" + N(g.GetX(0)) + ",\"y\":" + N(g.GetY(0)) + (g.Is3D() != 0 ? ",\"z\":" + N(g.GetZ(0)) : "") + "}";
            var parts = new List<string>();
            if (t == wkbGeometryType.wkbMultiPoint)
            {
                for (int i = 0; i < g.GetGeometryCount(); i++) parts.Add(Coords(g.GetGeometryRef(i), 0).Trim('[', ']'));
                return "{\"points\":[[" + string.Join("],[", parts) + "]]}";
            }
            if (t == wkbGeometryType.wkbLineString) return "{\"paths\":[" + Coords(g, 0) + "]}";
            if (t == wkbGeometryType.wkbMultiLineString)
            {
                for (int i = 0; i < g.GetGeometryCount(); i++) parts.Add(Coords(g.GetGeometryRef(i), 0));
                return "{\"paths\":[" + string.Join(",", parts) + "]}";
            }
            var polygons = new List<Geometry>();
            if (t == wkbGeometryType.wkbPolygon) polygons.Add(g);
            else for (int i = 0; i < g.GetGeometryCount(); i++) polygons.Add(g.GetGeometryRef(i));
            foreach (Geometry p in polygons)
                for (int r = 0; r < p.GetGeometryCount(); r++) parts.Add(Coords(p.GetGeometryRef(r), r == 0 ? -1 : 1));
            return "{\"rings\":[" + string.Join(",", parts) + "]}";
        }

        /// <summary>[[x,y],...] of a line or ring; a ring is turned to run clockwise (iTurn -1) or anticlockwise (1).</summary>
        static string Coords(Geometry g, int iTurn)
        {
            int n = g.GetPointCount();
            var pts = Enumerable.Range(0, n).Select(i => "[" + N(g.GetX(i)) + "," + N(g.GetY(i)) + (g.Is3D() != 0 ? "," + N(g.GetZ(i)) : "") + "]").ToList();
            if (iTurn != 0)
            {
                double a = 0;
                for (int i = 0; i + 1 < n; i++) a += g.GetX(i) * g.GetY(i + 1) - g.GetX(i + 1) * g.GetY(i);
                if (Math.Sign(a) != iTurn) pts.Reverse();
            }
            return "[" + string.Join(",", pts) + "]";
        }

        static double Number(string json, string key)
        {
            int i = json.IndexOf("\"" + key + "\"", StringComparison.Ordinal);
            if (i < 0) throw new ArgumentException("no " + key + " in " + json);
            string rest = json.Substring(json.IndexOf(':', i) + 1);
            return double.Parse(new string(rest.TrimStart().TakeWhile(c => char.IsDigit(c) || "+-.eE".IndexOf(c) >= 0).ToArray()), Inv);
        }

        static string N(double v) { return v.ToString("R", Inv); }

        static string Str(string s)
        {
            var sb = new StringBuilder("\"");
            foreach (char c in s)
            {
                if (c == '"' || c == '\\') sb.Append('\\').Append(c);
                else if (c < ' ') sb.Append("\\u").Append(((int)c).ToString("x4"));
                else sb.Append(c);
            }
            return sb.Append('"').ToString();
        }

        // ---------------------------------------------------------------- WFS 1.1.0
        string Wfs(NameValueCollection q)
        {
            string request = q["REQUEST"] ?? "";
            if (request.Equals("GetCapabilities", StringComparison.OrdinalIgnoreCase)) return Capabilities();
            // Only REQUEST, TYPENAME or TYPENAMES, and MAXFEATURES or COUNT are read. VERSION,
            // BBOX, FILTER, SRSNAME, PROPERTYNAME and OUTPUTFORMAT, which WFS defines, are
            // ignored. Every answer is therefore WFS 1.1.0 GML 3 of whole layers in their own
            // coordinate system.
            List<Source> named = (q["TYPENAME"] ?? q["TYPENAMES"] ?? "").Split(',').Select(n => Find(n.Substring(n.IndexOf(':') + 1))).ToList();
            if (request.Equals("DescribeFeatureType", StringComparison.OrdinalIgnoreCase)) return Gml(named, 0, true);
            if (request.Equals("GetFeature", StringComparison.OrdinalIgnoreCase))
                return Gml(named, int.Parse(q["MAXFEATURES"] ?? q["COUNT"] ?? "-1", Inv), false);
            throw new ArgumentException("unknown request " + request);
        }

        string Capabilities()
        {
            string ops = string.Concat(new[] { "GetCapabilities", "DescribeFeatureType", "GetFeature" }.Select(op =>
                "<ows:Operation name=\"" + op + "\"><ows:DCP><ows:HTTP><ows:Get xlink:href=\"" + WfsUrl + "?\"/></ows:HTTP></ows:DCP></ows:Operation>"));
            var sb = new StringBuilder();
            foreach (Source s in layers)
            {
                DataSource ds;
                Layer lyr = Open(s, out ds);
                using (ds)
                {
                    var e = new Envelope();
                    lyr.GetExtent(e, 1);
                    OSGeo.OSR.SpatialReference srs = lyr.GetSpatialRef();
                    string code = null;
                    if (srs != null && srs.AutoIdentifyEPSG() == 0) code = srs.GetAuthorityCode(null);
                    if (srs != null && code != null)
                    {
                        var wgs = new OSGeo.OSR.SpatialReference("");
                        wgs.ImportFromEPSG(4326);
                        var ct = new OSGeo.OSR.CoordinateTransformation(srs, wgs);
                        double[] lo = { e.MinX, e.MinY, 0 }, hi = { e.MaxX, e.MaxY, 0 };
                        ct.TransformPoint(lo);
                        ct.TransformPoint(hi);
                        e = new Envelope { MinX = lo[0], MinY = lo[1], MaxX = hi[0], MaxY = hi[1] };
                    }
                    sb.Append("<FeatureType><Name>").Append(Xml(s.Name)).Append("</Name><Title>").Append(Xml(s.Name)).Append("</Title>")
                      .Append(code == null ? "<NoSRS/>" : "<DefaultSRS>urn:ogc:def:crs:EPSG::" + code + "</DefaultSRS>")
                      .Append("<ows:WGS84BoundingBox><ows:LowerCorner>").Append(N(e.MinX)).Append(' ').Append(N(e.MinY))
                      .Append("</ows:LowerCorner><ows:UpperCorner>").Append(N(e.MaxX)).Append(' ').Append(N(e.MaxY))
                      .Append("</ows:UpperCorner></ows:WGS84BoundingBox></FeatureType>");
                }
            }
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?><WFS_Capabilities version=\"1.1.0\" xmlns=\"http://www.opengis.net/wfs\"" +
                   " xmlns:ows=\"http://www.opengis.net/ows\" xmlns:xlink=\"http://www.w3.org/1999/xlink\">" +
                   "<ows:ServiceIdentification><ows:Title>GisServer</ows:Title><ows:ServiceType>WFS</ows:ServiceType>" +
                   "<ows:ServiceTypeVersion>1.1.0</ows:ServiceTypeVersion></ows:ServiceIdentification><ows:OperationsMetadata>" + ops +
                   "</ows:OperationsMetadata><FeatureTypeList>" + sb + "</FeatureTypeList></WFS_Capabilities>";
        }

        /// <summary>The layers written by OGR's GML driver (GML 3, at most iMax features each when iMax >= 0): the .xsd or the .gml.</summary>
        string Gml(List<Source> named, int iMax, bool bSchema)
        {
            string dir = Path.Combine(Path.GetTempPath(), "GisServer", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "layer.gml");
            try
            {
                using (DataSource ds = Ogr.GetDriverByName("GML").CreateDataSource(file, new[] { "FORMAT=GML3" }))
                    foreach (Source s in named)
                    {
                        DataSource src;
                        Layer lyr = Open(s, out src);
                        using (src)
                        {
                            Layer o = ds.CreateLayer(s.Name, lyr.GetSpatialRef(), lyr.GetGeomType(), null);
                            FeatureDefn defn = lyr.GetLayerDefn();
                            for (int k = 0; k < defn.GetFieldCount(); k++) o.CreateField(defn.GetFieldDefn(k), 1);
                            lyr.ResetReading();
                            int n = 0;
                            for (Feature f = lyr.GetNextFeature(); f != null && (iMax < 0 || n < iMax); f = lyr.GetNextFeature(), n++)
                                using (f)
                                using (var c = new Feature(o.GetLayerDefn()))
                                {
                                    c.SetFrom(f, 1);
                                    c.SetFID(f.GetFID());
                                    o.CreateFeature(c);
                                }
                        }
                    }
                if (bSchema) return File.ReadAllText(Path.ChangeExtension(file, ".xsd"));
                string gml = File.ReadAllText(file);
                return gml.Replace(Path.ChangeExtension(file, ".xsd"), Xml(WfsUrl + "?SERVICE=WFS&VERSION=1.1.0&REQUEST=DescribeFeatureType&TYPENAME=" + string.Join(",", named.Select(s => s.Name))));
            }
            finally { Directory.Delete(dir, true); }
        }

        static string Xml(string s) { return System.Security.SecurityElement.Escape(s); }
    }
}
