using System;

namespace GeoCore.Tools
{
    /// <summary>What a row of the file dialog shows; it picks the row's icon.</summary>
    public enum FileType
    {
        Unknown,
        Folder,
        FileGdb,
        EsriRaster,
        EsriTin,
        Point,
        Multipoint,
        Polyline,
        Polygon,
        Surface,
        Table,
        Raster
    }

    /// <summary>A row of the file dialog: the shell item behind it and the layer it stands for.</summary>
    public class FileItem
    {
        /// <summary>
        /// Stands between a container's path and a layer name inside it ("...\city.gdb\Wells"), as the
        /// host add-ins send geodatabase layers.
        /// </summary>
        public static readonly string FilePartSeparator = "\\";

        public Shell.ShellItem ShellItem { get; set; }

        public string FullPath { get; set; }

        public string Name { get; set; }

        public GeoFileItem GeoItem { get; set; }

        public FileType Type { get; set; }

        public long Size { get; set; }

        public DateTime LastWriteTime { get; set; }

        /// <summary>
        /// Index of the row's icon in the dialog's image lists: the designer's images (points,
        /// polylines, polygons, table, raster, surface, TIN, geodatabase) then the shell's folder and
        /// file icons, appended at 9 and 10.
        /// </summary>
        public int IconIndex
        {
            get
            {
                switch (Type)
                {
                    case FileType.Point:
                    case FileType.Multipoint: return 0;
                    case FileType.Polyline: return 1;
                    case FileType.Polygon: return 2;
                    case FileType.Table: return 3;
                    case FileType.Raster:
                    case FileType.EsriRaster: return 4;
                    case FileType.Surface: return 5;
                    case FileType.EsriTin: return 6;
                    case FileType.FileGdb: return 7;
                    case FileType.Folder: return 9;
                    default: return 10;
                }
            }
        }
    }
}
