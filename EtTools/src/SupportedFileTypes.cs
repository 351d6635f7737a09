using System.Linq;

namespace GeoCore.Tools
{
    /// <summary>
    /// The entries of the file dialog's type combo. ValbeLix.FilterFolder relies on the order:
    /// 1 grids, 2 TINs, 3 file geodatabases, 4 (the last) all supported files; at 0 only folders
    /// are listed.
    /// </summary>
    public static class SupportedFileTypes
    {
        public class Entry
        {
            public Entry(string userName, string mask, params string[] extensions)
            {
                UserName = userName;
                Mask = mask;
                Extensions = extensions;
            }

            public string UserName { get; private set; }

            public string Mask { get; private set; }

            /// <summary>Extensions without the dot.</summary>
            public string[] Extensions { get; private set; }
        }

        static readonly string[] Vector = { "shp", "dbf", "gpkg", "geojson", "kml", "dxf", "tab", "mif", "csv" };
        static readonly string[] Raster = { "tif", "tiff", "img", "asc", "jp2", "bil", "dem" };

        public static readonly Entry[] Array =
        {
            new Entry("Folders", "*."),
            new Entry("ESRI Grids", "w001001.adf"),
            new Entry("ESRI TINs", "tedg.adf"),
            new Entry("File Geodatabases", "*.gdb"),
            new Entry("All supported files", string.Join(";", Vector.Concat(Raster).Select(e => "*." + e)), Vector.Concat(Raster).ToArray())
        };

        public static readonly int AllSupportedIndex = Array.Length - 1;
    }
}
