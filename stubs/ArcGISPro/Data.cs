// Stand-in for ArcGIS Pro's data access (ArcGIS.Core.Data, ArcGIS.Core.Geometry.GeometryType): a feature
// class, its datastore and its shape type, with only the members the Pro add-ins VelriVanForPro3 and VelriVanForPro2 call. The
// shape type is read from the data through OGR (stubs/OSGeo).
using System;
using System.IO;
using OSGeo.OGR;
using ArcGIS.Core.Geometry;

namespace ArcGIS.Core.Geometry
{
    public enum GeometryType { Unknown, Point, Multipoint, Polyline, Polygon }
}

namespace ArcGIS.Core.Data
{
    public abstract class Datastore
    {
        readonly string path;

        internal Datastore(string path)
        {
            this.path = path;
        }

        /// <summary>"DATABASE=" followed by the folder (or .gdb folder) that holds the data.</summary>
        public string GetConnectionString()
        {
            return "DATABASE=" + path;
        }
    }

    /// <summary>A folder of files such as shapefiles.</summary>
    public class FileSystemDatastore : Datastore
    {
        internal FileSystemDatastore(string folder) : base(folder) { }
    }

    /// <summary>A file geodatabase (.gdb folder).</summary>
    public class Geodatabase : Datastore
    {
        internal Geodatabase(string gdbPath) : base(gdbPath) { }
    }

    public abstract class Dataset
    {
        readonly string name;
        readonly Datastore datastore;

        internal Dataset(string name, Datastore datastore)
        {
            this.name = name;
            this.datastore = datastore;
        }

        public string GetName()
        {
            return name;
        }

        public Datastore GetDatastore()
        {
            return datastore;
        }
    }

    public class FeatureClassDefinition
    {
        readonly GeometryType shapeType;

        internal FeatureClassDefinition(GeometryType shapeType)
        {
            this.shapeType = shapeType;
        }

        public GeometryType GetShapeType()
        {
            return shapeType;
        }
    }

    public class FeatureClass : Dataset
    {
        readonly FeatureClassDefinition definition;

        FeatureClass(string name, Datastore datastore, GeometryType shapeType) : base(name, datastore)
        {
            definition = new FeatureClassDefinition(shapeType);
        }

        public FeatureClassDefinition GetDefinition()
        {
            return definition;
        }

        /// <summary>
        /// Opens the data at path: "x.gdb/name" is the feature class name in the file geodatabase x.gdb; any other path
        /// is a file (a shapefile, ...) whose dataset name is the file name without extension.
        /// </summary>
        internal static FeatureClass Open(string path)
        {
            path = path.Replace('\\', '/');
            int gdb = path.IndexOf(".gdb/", StringComparison.OrdinalIgnoreCase);
            string source = gdb >= 0 ? path.Substring(0, gdb + 4) : path;
            string name = gdb >= 0 ? path.Substring(gdb + 5) : Path.GetFileNameWithoutExtension(path);
            Datastore store = gdb >= 0 ? (Datastore)new Geodatabase(source) : new FileSystemDatastore(Path.GetDirectoryName(path));
            return new FeatureClass(name, store, ReadShapeType(source, gdb >= 0 ? name : null));
        }

        static GeometryType ReadShapeType(string source, string layerName)
        {
            using (DataSource ds = Ogr.Open(source, 0))
            {
                if (ds == null) throw new IOException("Cannot open " + source);
                Layer layer = layerName == null ? ds.GetLayerByIndex(0) : ds.GetLayerByName(layerName);
                if (layer == null) throw new IOException("No feature class " + layerName + " in " + source);
                switch (Ogr.GT_Flatten(layer.GetGeomType()))
                {
                    case wkbGeometryType.wkbPoint: return GeometryType.Point;
                    case wkbGeometryType.wkbMultiPoint: return GeometryType.Multipoint;
                    case wkbGeometryType.wkbLineString: case wkbGeometryType.wkbMultiLineString: return GeometryType.Polyline;
                    case wkbGeometryType.wkbPolygon: case wkbGeometryType.wkbMultiPolygon: return GeometryType.Polygon;
                    default: return GeometryType.Unknown;
                }
            }
        }
    }
}
