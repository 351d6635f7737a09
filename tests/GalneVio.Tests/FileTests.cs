/*
 * Checks three GalneVio file paths: NetworkStore's binary network file, DBFReader over a dBase
 * table that WriteDbf writes byte by byte, and ShapefileSupport building networks and costs from
 * shapefiles. The shapefiles are converted by the ogr2ogr program from GeoJSON text, so that
 * program must be on the path. Each test works in its own temporary folder, which Dispose removes.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using GalneVio;
using Xunit;

namespace GalneVio.Tests
{
    /// <summary>Network file, .dbf reader and networks built from shapefiles.</summary>
    public class FileTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "galnevio-" + Guid.NewGuid().ToString("N"));

        public FileTests() { Directory.CreateDirectory(dir); }

        public void Dispose() { Directory.Delete(dir, true); }

        [Fact]
        public void NetworkStore_RoundTrip()
        {
            // The square road network from NetworkTests: five vertices and ten directed edges.
            var net = NetworkTests.Road();
            net.Params.NetworkType = NetworkType.SDN;
            net.Params.AConst = 2.5;
            net.Params.Direction = "DIR";
            string file = Path.Combine(dir, "road.net");
            NetworkStore.WriteNetwork(net, file);

            var back = NetworkStore.ReadNetwork(file);
            Assert.Equal(net.Vertices, back.Vertices);
            Assert.Equal(net.Graph.Edges.Select(e => e.ToString() + e.Direction + e.Polyline.DataIndex),
                back.Graph.Edges.Select(e => e.ToString() + e.Direction + e.Polyline.DataIndex));
            Assert.Equal(net.Graph.Edges.SelectMany(e => e.Polyline.Points), back.Graph.Edges.SelectMany(e => e.Polyline.Points));
            Assert.Equal(NetworkType.SDN, back.Params.NetworkType);
            Assert.Equal(2.5, back.Params.AConst);
            Assert.Equal("DIR", back.Params.Direction);
            // A pseudo vertex added to the read-back network gets id 5, the next after the five
            // stored vertices, so the restored geometry works for editing and not only for
            // comparison.
            Assert.Equal(5, back.AddPseudoVertex(new PointD(5, 0.5), 2));
        }

        [Fact]
        public void NetworkStore_RejectsOtherFiles()
        {
            string file = Path.Combine(dir, "bad.net");
            // BinaryWriter prefixes each string with its length. A first string other than "ver"
            // is reported as an invalid file.
            using (var bw = new BinaryWriter(File.Create(file))) { bw.Write("abc"); bw.Write("1"); }
            Assert.Equal("Invalid file.", Assert.Throws<InvalidDataException>(() => NetworkStore.ReadNetwork(file)).Message);
            // A correct marker followed by version "2" is refused with the version message.
            using (var bw = new BinaryWriter(File.Create(file))) { bw.Write("ver"); bw.Write("2"); }
            Assert.Equal("Invalid Version.", Assert.Throws<InvalidDataException>(() => NetworkStore.ReadNetwork(file)).Message);

            // Parameters naming a type other than NetworkParams are refused before that type is built.
            using (var fs = File.Create(file))
            using (var bw = new BinaryWriter(fs)) { bw.Write("ver"); bw.Write("1"); bw.Flush(); new BinaryFormatter().Serialize(fs, new OtherParams()); }
            // Built is static and set only by the deserialization callback; serializing does not
            // set it, and it is cleared before the read.
            OtherParams.Built = false;
            // The header was flushed before the formatter wrote to the same stream, so the file
            // holds a valid header followed by the foreign object.
            Assert.Throws<SerializationException>(() => NetworkStore.ReadNetwork(file));
            // Built stays false, which shows the reader refused the type before any OtherParams
            // instance finished deserializing.
            Assert.False(OtherParams.Built);
        }

        [Serializable]
        public class OtherParams
        {
            /// <summary>
            /// Static, because the test never gets hold of the deserialized object.
            /// </summary>
            public static bool Built;

            [OnDeserialized]
            void OnDeserialized(StreamingContext context) { Built = true; }
        }

        [Fact]
        public void DBFReader_ReadsTypesAndSkipsDeleted()
        {
            string file = Path.Combine(dir, "t.dbf");
            // Seven fields give a 48-byte record: 1 flag byte plus 8+8+4+8+10+1+8. The second
            // record starts with '*', the dBase deleted flag.
            WriteDbf(file, new[] { "NAME:C:8", "NUM:N:8", "CNT:N:4", "DAT:D:8", "MEMO:M:10", "OK:L:1", "F:F:8" },
                " alpha      12.50   320240229         1Y    1.25",
                "*beta        1.00   120240101          N    2.00",
                " gamma       0.10  42                  N  abc   ",
                " delta       0.00   1                  T   -1.25");
            var r = new DBFReader(file);
            try
            {
                // The first record, alpha: NUM gives decimal 12.5m, CNT (width 4, no decimals)
                // gives int 3, and OK 'Y' gives true.
                Assert.True(r.MoveNext());
                Assert.Equal(12.5m, r.GetValue("NUM"));
                Assert.Equal(3, r.GetValue("CNT"));
                Assert.Equal(new DateTime(2024, 2, 29), r.GetValue(3));
                Assert.Equal(true, r.GetValue("OK"));
                Assert.Equal(1.25, r.GetValue("F"));
                Assert.Equal("alpha", r.GetRecord()["NAME"]);
                // Field names are matched case-sensitively, so "name" is not found.
                Assert.Equal(-1, r.GetFieldIndex("name"));

                // MoveNext skips the deleted beta record and lands on gamma.
                Assert.True(r.MoveNext());
                Assert.Equal("gamma", r.GetValue("NAME"));
                Assert.Equal(42, r.GetValue("CNT"));
                // The blank date reads as DBNull, and the unparsable "abc" in F reads as float 0.
                Assert.Equal(DBNull.Value, r.GetRecord()["DAT"]);
                Assert.Equal(false, r.GetValue("OK"));
                Assert.Equal(0f, r.GetValue("F"));

                Assert.True(r.MoveNext());
                Assert.Equal(true, r.GetValue("OK"));
                Assert.Equal(-1.25, r.GetValue("F"));
                // 'T' reads as true and a blank memo as DBNull; no fourth live record follows.
                Assert.Equal(DBNull.Value, r.GetValue("MEMO"));
                Assert.False(r.MoveNext());

                // MoveTo(0) goes back to the first record even after the end was reached.
                r.MoveTo(0);
                Assert.Equal("alpha", r.GetValue("NAME"));
            }
            finally { r.Close(); }
        }

        /// <summary>Directions FT, TF, Block, a null shape and a blank two-part record; PolyLine and PolyLineZ files.</summary>
        [Fact]
        public void ShapefileSupport_BuildsNetworksAndUpdatesCosts()
        {
            // In string.Format the doubled braces are literal braces. The six slots fill DIR,
            // COST, CFT, CTF, Shape_Leng and the geometry.
            const string f = "{{\"type\":\"Feature\",\"properties\":{{\"DIR\":\"{0}\",\"COST\":{1},\"CFT\":{2},\"CTF\":{3},\"Shape_Leng\":{4}}},\"geometry\":{5}}}";
            // Five features: FT, TF and Block lines on the square, a null shape, and a
            // blank-direction MultiLineString whose second part lies apart. For feature index i,
            // COST is 1.5 + i, CFT is i + 2 and CTF is ten times CFT.
            string json = "{\"type\":\"FeatureCollection\",\"features\":[" + string.Join(",",
                string.Format(f, "<FT>", 1.5, 2, 20, 0.01, "{\"type\":\"LineString\",\"coordinates\":[[0,0],[10,0]]}"),
                string.Format(f, "<TF>", 2.5, 3, 30, 0.01, "{\"type\":\"LineString\",\"coordinates\":[[10,0],[10,10]]}"),
                string.Format(f, "<Block>", 3.5, 4, 40, 0.01, "{\"type\":\"LineString\",\"coordinates\":[[10,10],[0,10]]}"),
                string.Format(f, "", 4.5, 5, 50, 0.01, "null"),
                string.Format(f, "", 5.5, 6, 60, 0.02, "{\"type\":\"MultiLineString\",\"coordinates\":[[[0,10],[0,0]],[[20,20],[30,30]]]}")) + "]}";
            File.WriteAllText(Path.Combine(dir, "roads.geojson"), json);

            foreach (string shpt in new[] { "ARC", "ARCZ" })
            {
                string shp = Path.Combine(dir, "roads" + shpt + ".shp");
                // SHPT=ARC and SHPT=ARCZ make ogr2ogr write PolyLine and PolyLineZ shapefiles.
                Ogr2Ogr(shp, "roads.geojson", "-lco SHPT=" + shpt);

                var net = ShapefileSupport.CreateFromShapefile(shp, new NetworkParams { Direction = "DIR", AConst = 3, BConst = 4 });
                // Six vertices: four square corners plus the two ends of the separate part.
                Assert.Equal(6, net.Vertices.Count());
                // In the expected strings, FromTo edges show 3 (AConst) and ToFrom edges 4
                // (BConst). The TF line yields only the reversed edge 2->1, Block and the null
                // shape yield none, and each blank-direction part yields an edge each way, all
                // with DataIndex 4. Sorting is ordinal because edge order is not asserted.
                Assert.Equal(new[] { "0->1:3 FromTo 0", "0->3:4 ToFrom 4", "2->1:4 ToFrom 1", "3->0:3 FromTo 4", "4->5:3 FromTo 4", "5->4:4 ToFrom 4" },
                    net.Graph.Edges.Select(e => e + " " + e.Direction + " " + e.Polyline.DataIndex).OrderBy(s => s, StringComparer.Ordinal));

                // A cost field gives each edge, either way along its line, the field's value times AConst.
                var costed = ShapefileSupport.CreateFromShapefile(shp, new NetworkParams { Direction = "DIR", AttributeName = "COST", AConst = 2 });
                Assert.Equal(6, costed.Graph.EdgeCount);
                // An edge with DataIndex 0 expects 2 * 1.5 = 3; one with DataIndex 4 expects 2 *
                // 5.5 = 11.
                Assert.All(costed.Graph.Edges, e => Assert.Equal(2 * (1.5 + e.Polyline.DataIndex), e.Tag));

                ShapefileSupport.UpdateNetworkCosts(net, shp, "COST");
                // Updating from a single field sets each edge to the field value itself, with no
                // AConst factor, although the network's AConst is 3.
                Assert.All(net.Graph.Edges, e => Assert.Equal(1.5 + e.Polyline.DataIndex, e.Tag));
                ShapefileSupport.UpdateNetworkCosts(net, shp, "CFT", "CTF");
                // With two fields, FromTo edges take CFT and ToFrom edges take CTF, times AConst
                // 3. The TF edge (DataIndex 1) gets 3 * 3 * 10 = 90.
                Assert.All(net.Graph.Edges, e => Assert.Equal(3 * (e.Polyline.DataIndex + 2) * (e.Direction == Direction.FromTo ? 1 : 10), e.Tag));

                var sdn = ShapefileSupport.CreateSDNFromShapefile(shp, "DIR");
                Assert.Equal(NetworkType.SDN, sdn.Params.NetworkType);
                Assert.Equal(new[] { 0, 0, 0, 10.0, 20, 20 }, sdn.Graph.Edges.Select(e => e.Tag).OrderBy(t => t));
            }

            File.WriteAllText(Path.Combine(dir, "pts.geojson"), "{\"type\":\"FeatureCollection\",\"features\":[{\"type\":\"Feature\",\"properties\":{\"DIR\":\"\"},\"geometry\":{\"type\":\"Point\",\"coordinates\":[1,2]}}]}");
            Ogr2Ogr(Path.Combine(dir, "pts.shp"), "pts.geojson", "");
            // A point shapefile is refused with a plain Exception; Assert.Throws matches that
            // exact type only.
            Assert.Throws<Exception>(() => ShapefileSupport.CreateFromShapefile(Path.Combine(dir, "pts.shp"), new NetworkParams()));
        }

        void Ogr2Ogr(string output, string input, string options)
        {
            // Runs in the test folder so the bare input name resolves there; with UseShellExecute
            // false, ogr2ogr is started directly.
            var psi = new ProcessStartInfo("ogr2ogr", "-f \"ESRI Shapefile\" " + options + " \"" + output + "\" \"" + input + "\"")
            { WorkingDirectory = dir, UseShellExecute = false };
            using (var p = Process.Start(psi))
            {
                p.WaitForExit();
                // A failed conversion fails the test here rather than later on a missing file.
                Assert.Equal(0, p.ExitCode);
            }
        }

        /// <summary>Writes a dBase III file; fields are "NAME:TYPE:LENGTH", records are the raw record texts (flag byte first).</summary>
        static void WriteDbf(string file, string[] fields, params string[] records)
        {
            // The DBFReader test's fields give 1 + 47 = 48.
            int recordLength = 1 + fields.Sum(x => int.Parse(x.Split(':')[2]));
            using (var w = new BinaryWriter(File.Create(file)))
            {
                // dBase III header: version byte 3, then three last-update bytes.
                w.Write((byte)3); w.Write(new byte[] { 124, 1, 1 });
                // Record count, written as a 4-byte int.
                w.Write(records.Length);
                // Header length counts the 32-byte header, a 32-byte descriptor for each field and
                // the terminator byte; seven fields give 257.
                w.Write((short)(32 + 32 * fields.Length + 1));
                w.Write((short)recordLength);
                w.Write(new byte[20]);
                foreach (var fd in fields)
                {
                    var p = fd.Split(':');
                    // Each descriptor is 32 bytes: the name zero-padded to 11, the type letter, a
                    // 4-byte zero, the length byte and 15 zero bytes.
                    w.Write(Encoding.ASCII.GetBytes(p[0].PadRight(11, '\0')));
                    w.Write((byte)p[1][0]);
                    w.Write(0);
                    w.Write(byte.Parse(p[2]));
                    w.Write(new byte[15]);
                }
                // Byte 13 ends the descriptors. Each record is padded to the record length so the
                // fields line up, and byte 26 marks the end of the file.
                w.Write((byte)13);
                foreach (var r in records)
                    w.Write(Encoding.ASCII.GetBytes(r.PadRight(recordLength)));
                w.Write((byte)26);
            }
        }
    }
}
