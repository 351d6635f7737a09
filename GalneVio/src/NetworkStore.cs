/*
 * Saves a Network to a binary file and loads it back in one fixed layout: a version header, the
 * network parameters serialized with BinaryFormatter, then a counted list of vertices and a
 * counted list of edges, each edge with its polyline. WriteNetwork and ReadNetwork call the
 * section writers and readers in the same order on one FileStream, so a change to one side must be
 * mirrored on the other. Loading rebuilds the network through AddVertex and AddEdge and accepts
 * only header version 1.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace GalneVio
{
    public static class NetworkStore
    {
        /// <summary>
        /// Admits only the types the network parameters hold (NetworkParams and its NetworkType; the
        /// rest are strings and numbers), so a file naming any other type is refused before it is built.
        /// </summary>
        private sealed class NetworkParamsBinder : SerializationBinder
        {
            /// <summary>
            /// Matches on the full type name alone and ignores the assembly name; any other type
            /// throws SerializationException, which aborts ReadNetwork.
            /// </summary>
            public override Type BindToType(string assemblyName, string typeName)
            {
                if (typeName == typeof(NetworkParams).FullName)
                    return typeof(NetworkParams);
                if (typeName == typeof(NetworkType).FullName)
                    return typeof(NetworkType);
                throw new SerializationException("Invalid file.");
            }
        }

        private static void WriteHeader(BinaryWriter bw, Network network)
        {
            // Both values are length-prefixed strings; ReadHeader checks the first against "ver"
            // and parses the second as the version, which ReadNetwork requires to be 1.
            bw.Write("ver");
            bw.Write("1");
        }

        private static void WriteNetworkVertices(BinaryWriter bw, Network network)
        {
            // The count goes first so the reader knows how many x, y, level triples follow.
            bw.Write(network.Vertices.Count());
            foreach (var v in network.Vertices)
            {
                bw.Write(v.Point.X);
                bw.Write(v.Point.Y);
                bw.Write(v.Level);
            }
        }

        private static void WritePolyline(BinaryWriter bw, Polyline polyline)
        {
            bw.Write(polyline.DataIndex);
            bw.Write(polyline.Points.Count());
            foreach (var p in polyline.Points)
            {
                bw.Write(p.X);
                bw.Write(p.Y);
            }
        }

        private static void WriteNetworkEdges(BinaryWriter bw, Network network)
        {
            bw.Write(network.Graph.Edges.Count());
            foreach (var e in network.Graph.Edges)
            {
                // The order is source, target, Tag; ReadNetworkEdges reads the third value back
                // with ReadDouble as the weight, so it has to be written as a double for the
                // layout to line up.
                bw.Write(e.Source);
                bw.Write(e.Target);
                bw.Write(e.Tag);

                WritePolyline(bw, e.Polyline);
            }
        }

        public static void WriteNetwork(Network network, string fileName)
        {
            // FileMode.Create replaces any existing file of that name.
            using (FileStream fr = new FileStream(fileName, FileMode.Create))
            {
                using (BinaryWriter bw = new BinaryWriter(fr))
                {
                    WriteHeader(bw, network);
                    // Parameters go straight onto the FileStream between BinaryWriter calls, and
                    // ReadNetwork deserializes them from the same position, so this step must stay
                    // between the header and the vertices.
                    WriteNetworkParams(fr, network);
                    WriteNetworkVertices(bw, network);
                    WriteNetworkEdges(bw, network);
                }
            }
        }




        private static int ReadHeader(BinaryReader br, Network network)
        {
            string v1 = br.ReadString();
            string v2 = br.ReadString();
            if (v1 != "ver")
            {
                throw new InvalidDataException("Invalid file.");
            }
            // A second string that is not an integer makes int.Parse throw FormatException rather
            // than InvalidDataException.
            return int.Parse(v2);
        }

        private static void ReadNetworkVertices(BinaryReader br, Network network)
        {
            int count = br.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                // C# evaluates arguments left to right, so the reads take x, y and level in the
                // order they were written.
                var v = new NetworkVertex(br.ReadDouble(), br.ReadDouble(), br.ReadInt32());
                var vertex = network.AddVertex(v);
            }
        }

        private static Polyline ReadPolyline(BinaryReader br)
        {
            int dataIndex = br.ReadInt32();
            int pointCount = br.ReadInt32();
            // A count of zero gives an empty array, which the Polyline constructor rejects by
            // throwing when it reads the first point.
            PointD[] points = new PointD[pointCount];
            for (int j = 0; j < pointCount; j ++)
            {
                points[j].X = br.ReadDouble();
                points[j].Y = br.ReadDouble();
            }
            return new Polyline(points, dataIndex);
        }

        private static void ReadNetworkEdges(BinaryReader br, Network network)
        {
            int count = br.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                int source = br.ReadInt32();
                int target = br.ReadInt32();
                double weight = br.ReadDouble();
                Polyline pl = ReadPolyline(br);
                IEnumerable<NetworkEdge> edges;
                // When an edge in the opposite direction already carries an equal polyline (same
                // points in the same order), that instance is reused, so both directions share one
                // Polyline object.
                if (network.Graph.TryGetEdges(target, source, out edges))
                {
                    foreach (var e in edges)
                    {
                        if (e.Polyline.Equals(pl))
                        {
                            pl = e.Polyline;
                            break;
                        }
                    }
                }
                network.AddEdge(source, target, weight, false, pl);
            }
        }

        private static void ReadNetworkParams(Stream s, Network network)
        {
            var formatter = new BinaryFormatter() { Binder = new NetworkParamsBinder() };
            network.Params = ((NetworkParams)formatter.Deserialize(s));
        }

        private static void WriteNetworkParams(Stream s, Network network)
        {
            var formatter = new BinaryFormatter();
            formatter.Serialize(s, network.Params);
        }

        public static Network ReadNetwork(string fileName)
        {
            Network network = new Network();

            using (FileStream fr = new FileStream(fileName, FileMode.Open))
            {
                using (BinaryReader br = new BinaryReader(fr))
                {
                    int v = ReadHeader(br, network);
                    if (v != 1)
                    {
                        throw new InvalidDataException("Invalid Version.");
                    }
                    ReadNetworkParams(fr, network);
                    ReadNetworkVertices(br, network);
                    ReadNetworkEdges(br, network);
                }
            }

            return network;
        }
    }
}
