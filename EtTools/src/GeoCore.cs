using System;

namespace GeoCore
{
    /// <summary>
    /// Kind of data a layer holds, as the file dialog reports it in GeoFileItem.GeoType. Text and
    /// Vector (a layer of any vector geometry) are kinds the wizards ask the host's layer lists for;
    /// the dialog itself never assigns them.
    /// </summary>
    public enum GeoType
    {
        Unknown,
        Point,
        Multipoint,
        Polyline,
        Polygon,
        Surface,
        Raster,
        Table,
        Text,
        Vector
    }

    /// <summary>Format of the file or container a GeoFileItem comes from.</summary>
    public enum GeoFileType
    {
        Unknown,
        Folder,
        Shapefile,
        FileGDB,
        EsriRaster,
        EsriTin,
        Raster,
        GeoPackage,
        GeoJSON,
        KML,
        DXF,
        MapInfo,
        CSV
    }

    /// <summary>
    /// A layer (or folder) chosen in the file dialog. FullFeatureName is the name a wizard hands the
    /// engine: the file itself, or for a layer inside a container (file geodatabase, GeoPackage or
    /// other file of several layers) the container path, Tools.FileItem.FilePartSeparator and the
    /// layer name.
    /// </summary>
    public class GeoFileItem
    {
        private string fullFeatureName;

        public string FullFileName { get; set; }

        public string FullFeatureName
        {
            get { return fullFeatureName ?? FullFileName; }
            set { fullFeatureName = value; }
        }

        public string LayerName { get; set; }

        public int LayerIndex { get; set; }

        public GeoFileType FileType { get; set; }

        public GeoType GeoType { get; set; }
    }
}
