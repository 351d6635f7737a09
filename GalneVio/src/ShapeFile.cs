using System;
using System.IO;

namespace ET.ShapeFile
{
    /// <summary>
    /// Shape type codes of the shapefile format.
    /// </summary>
    public enum ShapeTypes
    {
        Null = 0,
        Point = 1,
        PolyLine = 3,
        Polygon = 5,
        MultiPoint = 8,
        PointZ = 11,
        PolyLineZ = 13,
        PolygonZ = 15,
        MultiPointZ = 18,
        PointM = 21,
        PolyLineM = 23,
        PolygonM = 25,
        MultiPointM = 28,
        MultiPatch = 31
    }

    public class Box
    {
        public Box(double minX, double minY, double maxX, double maxY)
        {
            this.MinX = minX;
            this.MinY = minY;
            this.MaxX = maxX;
            this.MaxY = maxY;
        }

        public double MinX { get; private set; }
        public double MinY { get; private set; }
        public double MaxX { get; private set; }
        public double MaxY { get; private set; }
    }

    public class Point
    {
        public Point(double x, double y)
        {
            this.X = x;
            this.Y = y;
        }

        public double X { get; private set; }
        public double Y { get; private set; }
    }

    /// <summary>
    /// Parts and points (X, Y) of a PolyLine record, of any M or Z variant. Polygon, PolygonM and
    /// MultiPatch records are read into this class too, their rings as parts.
    /// </summary>
    public class Polyline
    {
        private int[] parts;
        private Point[] points;

        public Polyline()
            : this(0, 0)
        {
        }

        /// <summary>
        /// Every part starts at point 0 until the reader sets the part starts.
        /// </summary>
        public Polyline(int numParts, int numPoints)
        {
            this.parts = new int[numParts];
            this.points = new Point[numPoints];
        }

        public int NumParts
        {
            get { return this.parts.Length; }
        }

        public int NumPoints
        {
            get { return this.points.Length; }
        }

        public Box BoundingBox { get; set; }

        public Point this[int index]
        {
            get { return this.points[index]; }
            set { this.points[index] = value; }
        }

        /// <summary>
        /// Returns the points of part <paramref name="index"/>, up to the start of the next part.
        /// </summary>
        public Point[] GetPart(int index)
        {
            int start = this.parts[index];
            int end = index + 1 < this.parts.Length ? this.parts[index + 1] : this.points.Length;
            Point[] part = new Point[end - start];
            Array.Copy(this.points, start, part, 0, part.Length);
            return part;
        }

        internal void SetPartStart(int index, int start)
        {
            this.parts[index] = start;
        }
    }

    /// <summary>
    /// A PolygonZ record: its rings as parts (X and Y; the Z and M values are not kept).
    /// </summary>
    public class PolygonZ : Polyline
    {
        public PolygonZ(int numParts, int numPoints)
            : base(numParts, numPoints)
        {
        }
    }

    /// <summary>
    /// The 100-byte main file header.
    /// </summary>
    public class ShapeFileHeader
    {
        public ShapeTypes ShapeType { get; internal set; }

        /// <summary>Length of the whole file in bytes.</summary>
        public long FileLength { get; internal set; }
    }

    /// <summary>
    /// Reads the records of a .shp file one after another (ESRI Shapefile Technical Description,
    /// 1998). Current is a Point for point records, a Point[] for multipoint records, a PolygonZ
    /// for PolygonZ records and a Polyline for the other part-based records. A Null record gives
    /// an empty shape of the file's class (null in point files).
    /// </summary>
    public class ShapeFileReader
    {
        private readonly BinaryReader reader;

        public ShapeFileReader(string fileName)
        {
            this.reader = new BinaryReader(File.OpenRead(fileName));
            byte[] h = this.reader.ReadBytes(100);
            if (h.Length < 100 || ReadInt32BigEndian(h, 0) != 9994)
            {
                this.reader.Close();
                throw new InvalidDataException("Not a shapefile: " + fileName);
            }
            this.MainHeader = new ShapeFileHeader
            {
                FileLength = ReadInt32BigEndian(h, 24) * 2L,
                ShapeType = (ShapeTypes)BitConverter.ToInt32(h, 32)
            };
        }

        public ShapeFileHeader MainHeader { get; private set; }

        /// <summary>The shape of the record MoveNext last read.</summary>
        public object Current { get; private set; }

        /// <summary>
        /// Reads the next record into Current; false at the end of the file.
        /// </summary>
        public bool MoveNext()
        {
            Stream s = this.reader.BaseStream;
            long end = Math.Min(this.MainHeader.FileLength, s.Length);
            if (s.Position + 8 > end)
                return false;
            byte[] recordHeader = this.reader.ReadBytes(8);
            int contentLength = ReadInt32BigEndian(recordHeader, 4) * 2;
            byte[] c = this.reader.ReadBytes(contentLength);
            this.Current = ReadShape(c, (ShapeTypes)BitConverter.ToInt32(c, 0));
            return true;
        }

        public void Close()
        {
            this.reader.Close();
        }

        private object ReadShape(byte[] c, ShapeTypes type)
        {
            switch (type)
            {
                case ShapeTypes.Null:
                    ShapeTypes t = this.MainHeader.ShapeType;
                    if (t == ShapeTypes.Null || t == ShapeTypes.Point || t == ShapeTypes.PointM || t == ShapeTypes.PointZ)
                        return null;
                    return ReadShape(new byte[44], t);
                case ShapeTypes.Point:
                case ShapeTypes.PointM:
                case ShapeTypes.PointZ:
                    return new Point(BitConverter.ToDouble(c, 4), BitConverter.ToDouble(c, 12));
                case ShapeTypes.MultiPoint:
                case ShapeTypes.MultiPointM:
                case ShapeTypes.MultiPointZ:
                    Point[] mp = new Point[BitConverter.ToInt32(c, 36)];
                    for (int i = 0; i < mp.Length; i++)
                        mp[i] = new Point(BitConverter.ToDouble(c, 40 + 16 * i), BitConverter.ToDouble(c, 48 + 16 * i));
                    return mp;
                default:
                    // Box, NumParts, NumPoints, Parts[NumParts], (MultiPatch: PartTypes[NumParts]), Points.
                    int numParts = BitConverter.ToInt32(c, 36);
                    int numPoints = BitConverter.ToInt32(c, 40);
                    Polyline pl = type == ShapeTypes.PolygonZ ? new PolygonZ(numParts, numPoints) : new Polyline(numParts, numPoints);
                    pl.BoundingBox = new Box(BitConverter.ToDouble(c, 4), BitConverter.ToDouble(c, 12),
                        BitConverter.ToDouble(c, 20), BitConverter.ToDouble(c, 28));
                    for (int i = 0; i < numParts; i++)
                        pl.SetPartStart(i, BitConverter.ToInt32(c, 44 + 4 * i));
                    int p = 44 + 4 * numParts * (type == ShapeTypes.MultiPatch ? 2 : 1);
                    for (int i = 0; i < numPoints; i++)
                        pl[i] = new Point(BitConverter.ToDouble(c, p + 16 * i), BitConverter.ToDouble(c, p + 8 + 16 * i));
                    return pl;
            }
        }

        private static int ReadInt32BigEndian(byte[] b, int offset)
        {
            return (b[offset] << 24) | (b[offset + 1] << 16) | (b[offset + 2] << 8) | b[offset + 3];
        }
    }
}
