// Stand-in for ArcMap's data access (ESRI.ArcGIS.Geodatabase, ESRI.ArcGIS.Geometry.esriGeometryType and the
// workspace factories of ESRI.ArcGIS.DataSourcesFile / DataSourcesGDB), with only the members the add-in CYVOVODesktop calls.
// A workspace is a folder of shapefiles or a file geodatabase (.gdb folder); a feature class's shape type is read
// from the data through OGR (stubs/OSGeo). The factories carry the ProgIDs the add-in creates them by.
using System;
using System.IO;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.Geometry;
using OSGeo.OGR;

namespace ESRI.ArcGIS.Geometry
{
    public enum esriGeometryType
    {
        esriGeometryNull = 0,
        esriGeometryPoint = 1,
        esriGeometryMultipoint = 2,
        esriGeometryPolyline = 3,
        esriGeometryPolygon = 4
    }
}

namespace ESRI.ArcGIS.Geodatabase
{
    public enum esriFeatureType
    {
        esriFTSimple = 1,
        esriFTAnnotation = 11
    }

    public enum esriWorkspaceType
    {
        esriFileSystemWorkspace = 0,
        esriLocalDatabaseWorkspace = 1,
        esriRemoteDatabaseWorkspace = 2
    }

    public interface IWorkspace
    {
        /// <summary>True for a folder of files (shapefiles), false for a geodatabase.</summary>
        bool IsDirectory();
        string PathName { get; }
        esriWorkspaceType Type { get; }
    }

    public interface IFeatureWorkspace
    {
        IFeatureClass OpenFeatureClass(string name);
    }

    public interface IWorkspaceFactory
    {
        IWorkspace OpenFromFile(string fileName, int hWnd);
    }

    public interface IDataset
    {
        IWorkspace Workspace { get; }
        string BrowseName { get; }
    }

    public interface IFeatureClass
    {
        esriFeatureType FeatureType { get; }
        esriGeometryType ShapeType { get; }
        string AliasName { get; }
    }

    /// <summary>A folder of shapefiles or a file geodatabase.</summary>
    public class Workspace : IWorkspace, IFeatureWorkspace
    {
        readonly bool directory;

        internal Workspace(string path, bool directory)
        {
            PathName = path;
            this.directory = directory;
        }

        public string PathName { get; }

        public esriWorkspaceType Type
        {
            get { return directory ? esriWorkspaceType.esriFileSystemWorkspace : esriWorkspaceType.esriLocalDatabaseWorkspace; }
        }

        public bool IsDirectory()
        {
            return directory;
        }

        /// <summary>A shapefile by its file name (with or without .shp) or a feature class of the geodatabase by its name.</summary>
        public IFeatureClass OpenFeatureClass(string name)
        {
            string source = directory ? Path.Combine(PathName, Path.HasExtension(name) ? name : name + ".shp") : PathName;
            string browseName = directory ? Path.GetFileNameWithoutExtension(name) : name;
            using (DataSource ds = Ogr.Open(source, 0))
            {
                if (ds == null) throw new IOException("Cannot open " + source);
                Layer layer = directory ? ds.GetLayerByIndex(0) : ds.GetLayerByName(name);
                if (layer == null) throw new IOException("No feature class " + name + " in " + source);
                return new FeatureClass(this, browseName, ShapeType(Ogr.GT_Flatten(layer.GetGeomType())));
            }
        }

        static esriGeometryType ShapeType(wkbGeometryType type)
        {
            switch (type)
            {
                case wkbGeometryType.wkbPoint: return esriGeometryType.esriGeometryPoint;
                case wkbGeometryType.wkbMultiPoint: return esriGeometryType.esriGeometryMultipoint;
                case wkbGeometryType.wkbLineString: case wkbGeometryType.wkbMultiLineString: return esriGeometryType.esriGeometryPolyline;
                case wkbGeometryType.wkbPolygon: case wkbGeometryType.wkbMultiPolygon: return esriGeometryType.esriGeometryPolygon;
                default: return esriGeometryType.esriGeometryNull;
            }
        }
    }

    public class FeatureClass : IFeatureClass, IDataset
    {
        internal FeatureClass(IWorkspace workspace, string name, esriGeometryType shapeType)
        {
            Workspace = workspace;
            BrowseName = name;
            ShapeType = shapeType;
        }

        public IWorkspace Workspace { get; }
        public string BrowseName { get; }
        public esriGeometryType ShapeType { get; }

        /// <summary>Simple features: annotation classes are not read here.</summary>
        public esriFeatureType FeatureType
        {
            get { return esriFeatureType.esriFTSimple; }
        }

        public string AliasName
        {
            get { return BrowseName; }
        }
    }
}

namespace ESRI.ArcGIS.DataSourcesFile
{
    [ProgId("esriDataSourcesFile.ShapefileWorkspaceFactory")]
    public class ShapefileWorkspaceFactory : Geodatabase.IWorkspaceFactory
    {
        /// <summary>The folder of shapefiles at fileName.</summary>
        public Geodatabase.IWorkspace OpenFromFile(string fileName, int hWnd)
        {
            if (!Directory.Exists(fileName)) throw new DirectoryNotFoundException("Cannot open workspace " + fileName);
            return new Geodatabase.Workspace(fileName, true);
        }
    }
}

namespace ESRI.ArcGIS.DataSourcesGDB
{
    [ProgId("esriDataSourcesGDB.FileGDBWorkspaceFactory")]
    public class FileGDBWorkspaceFactory : Geodatabase.IWorkspaceFactory
    {
        /// <summary>The file geodatabase (.gdb folder) at fileName.</summary>
        public Geodatabase.IWorkspace OpenFromFile(string fileName, int hWnd)
        {
            if (!Directory.Exists(fileName)) throw new DirectoryNotFoundException("Cannot open workspace " + fileName);
            return new Geodatabase.Workspace(fileName, false);
        }
    }
}
