// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OGR: P/Invoke over Debian's libgdal (libgdal.so.32).
// The static Ogr class, OGR's enums (values equal to OGR's numbers) and Envelope.
using System;
using System.Runtime.InteropServices;
using OSGeo.OSR;
using static OSGeo.Native;

namespace OSGeo.OGR
{
    public enum wkbGeometryType
    {
        wkbUnknown = 0, wkbPoint = 1, wkbLineString = 2, wkbPolygon = 3, wkbMultiPoint = 4, wkbMultiLineString = 5,
        wkbMultiPolygon = 6, wkbGeometryCollection = 7, wkbCircularString = 8, wkbCompoundCurve = 9, wkbCurvePolygon = 10,
        wkbMultiCurve = 11, wkbMultiSurface = 12, wkbCurve = 13, wkbSurface = 14, wkbPolyhedralSurface = 15, wkbTIN = 16,
        wkbTriangle = 17, wkbNone = 100, wkbLinearRing = 101,
        wkbCircularStringZ = 1008, wkbCompoundCurveZ = 1009, wkbCurvePolygonZ = 1010, wkbMultiCurveZ = 1011,
        wkbMultiSurfaceZ = 1012, wkbCurveZ = 1013, wkbSurfaceZ = 1014, wkbPolyhedralSurfaceZ = 1015, wkbTINZ = 1016, wkbTriangleZ = 1017,
        wkbPointM = 2001, wkbLineStringM = 2002, wkbPolygonM = 2003, wkbMultiPointM = 2004, wkbMultiLineStringM = 2005,
        wkbMultiPolygonM = 2006, wkbGeometryCollectionM = 2007, wkbCircularStringM = 2008, wkbCompoundCurveM = 2009,
        wkbCurvePolygonM = 2010, wkbMultiCurveM = 2011, wkbMultiSurfaceM = 2012, wkbCurveM = 2013, wkbSurfaceM = 2014,
        wkbPolyhedralSurfaceM = 2015, wkbTINM = 2016, wkbTriangleM = 2017,
        wkbPointZM = 3001, wkbLineStringZM = 3002, wkbPolygonZM = 3003, wkbMultiPointZM = 3004, wkbMultiLineStringZM = 3005,
        wkbMultiPolygonZM = 3006, wkbGeometryCollectionZM = 3007, wkbCircularStringZM = 3008, wkbCompoundCurveZM = 3009,
        wkbCurvePolygonZM = 3010, wkbMultiCurveZM = 3011, wkbMultiSurfaceZM = 3012, wkbCurveZM = 3013, wkbSurfaceZM = 3014,
        wkbPolyhedralSurfaceZM = 3015, wkbTINZM = 3016, wkbTriangleZM = 3017,
        wkbPoint25D = unchecked((int)0x80000001), wkbLineString25D = unchecked((int)0x80000002),
        wkbPolygon25D = unchecked((int)0x80000003), wkbMultiPoint25D = unchecked((int)0x80000004),
        wkbMultiLineString25D = unchecked((int)0x80000005), wkbMultiPolygon25D = unchecked((int)0x80000006),
        wkbGeometryCollection25D = unchecked((int)0x80000007)
    }

    public enum FieldType
    {
        OFTInteger = 0, OFTIntegerList = 1, OFTReal = 2, OFTRealList = 3, OFTString = 4, OFTStringList = 5,
        OFTWideString = 6, OFTWideStringList = 7, OFTBinary = 8, OFTDate = 9, OFTTime = 10, OFTDateTime = 11,
        OFTInteger64 = 12, OFTInteger64List = 13
    }

    public enum FieldSubType { OFSTNone = 0, OFSTBoolean = 1, OFSTInt16 = 2, OFSTFloat32 = 3, OFSTJSON = 4, OFSTUUID = 5 }

    public enum wkbByteOrder { wkbXDR = 0, wkbNDR = 1 }

    /// <summary>OGREnvelope: filled by Layer.GetExtent and Geometry.GetEnvelope.</summary>
    public class Envelope
    {
        public double MinX { get; set; }
        public double MaxX { get; set; }
        public double MinY { get; set; }
        public double MaxY { get; set; }

        internal void Set(double[] e) { MinX = e[0]; MaxX = e[1]; MinY = e[2]; MaxY = e[3]; }
    }

    public static class Ogr
    {
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int GDALProgressFuncDelegate(double Complete, IntPtr Message, IntPtr Data);

        public const int OGRERR_NONE = 0, OGRERR_NOT_ENOUGH_DATA = 1, OGRERR_NOT_ENOUGH_MEMORY = 2,
            OGRERR_UNSUPPORTED_GEOMETRY_TYPE = 3, OGRERR_UNSUPPORTED_OPERATION = 4, OGRERR_CORRUPT_DATA = 5,
            OGRERR_FAILURE = 6, OGRERR_UNSUPPORTED_SRS = 7, OGRERR_INVALID_HANDLE = 8, OGRERR_NON_EXISTING_FEATURE = 9;
        public const int wkb25DBit = unchecked((int)0x80000000);
        public const long NullFID = -1;
        public const int ALTER_NAME_FLAG = 1, ALTER_TYPE_FLAG = 2, ALTER_WIDTH_PRECISION_FLAG = 4,
            ALTER_NULLABLE_FLAG = 8, ALTER_DEFAULT_FLAG = 16, ALTER_ALL_FLAG = 31;
        public const string OLCRandomRead = "RandomRead", OLCSequentialWrite = "SequentialWrite", OLCRandomWrite = "RandomWrite",
            OLCFastSpatialFilter = "FastSpatialFilter", OLCFastFeatureCount = "FastFeatureCount", OLCFastGetExtent = "FastGetExtent",
            OLCCreateField = "CreateField", OLCDeleteField = "DeleteField", OLCAlterFieldDefn = "AlterFieldDefn",
            OLCDeleteFeature = "DeleteFeature", OLCTransactions = "Transactions", OLCStringsAsUTF8 = "StringsAsUTF8",
            ODsCCreateLayer = "CreateLayer", ODsCDeleteLayer = "DeleteLayer", ODsCTransactions = "Transactions",
            ODrCCreateDataSource = "CreateDataSource", ODrCDeleteDataSource = "DeleteDataSource";

        public static void UseExceptions() { Native.UseExceptions = true; }
        public static void DontUseExceptions() { Native.UseExceptions = false; }

        public static void RegisterAll() { OGRRegisterAll(); }
        public static int GetDriverCount() { return OGRGetDriverCount(); }
        public static Driver GetDriver(int index) { Drivers(); return Driver.Wrap(OGRGetDriver(index)); }
        public static Driver GetDriverByName(string name) { Drivers(); return Driver.Wrap(OGRGetDriverByName(name)); }

        /// <summary>GDALOpenEx as a vector dataset; null on failure, the reason in Gdal.GetLastErrorMsg().</summary>
        public static DataSource Open(string utf8_path, int update)
        {
            return DataSource.OpenEx(utf8_path, update, null);
        }

        public static DataSource OpenShared(string utf8_path, int update)
        {
            return DataSource.OpenEx(utf8_path, update, null, GDAL_OF_SHARED);
        }

        public static Geometry CreateGeometryFromWkt(ref string val, SpatialReference reference)
        {
            return Geometry.FromWkt(val, reference);
        }

        public static Geometry CreateGeometryFromWkb(byte[] wkb, SpatialReference reference)
        {
            return Geometry.FromWkb(wkb, reference);
        }

        public static Geometry CreateGeometryFromJson(string input_string) { return Geometry.CreateFromJson(input_string); }
        public static Geometry CreateGeometryFromGML(string input_string) { return Geometry.CreateFromGML(input_string); }

        // The ForceTo* calls take a clone, so the argument stays the caller's.
        public static Geometry ForceToPolygon(Geometry geom_in) { return Force(geom_in, OGR_G_ForceToPolygon); }
        public static Geometry ForceToMultiPolygon(Geometry geom_in) { return Force(geom_in, OGR_G_ForceToMultiPolygon); }
        public static Geometry ForceToLineString(Geometry geom_in) { return Force(geom_in, OGR_G_ForceToLineString); }
        public static Geometry ForceToMultiLineString(Geometry geom_in) { return Force(geom_in, OGR_G_ForceToMultiLineString); }
        public static Geometry ForceToMultiPoint(Geometry geom_in) { return Force(geom_in, OGR_G_ForceToMultiPoint); }

        public static Geometry ForceTo(Geometry geom_in, wkbGeometryType eTargetType, string[] options = null)
        {
            using (var o = new Csl(options))
                return Force(geom_in, g => OGR_G_ForceTo(g, (int)eTargetType, o.Ptr));
        }

        static Geometry Force(Geometry g, Func<IntPtr, IntPtr> force)
        {
            if (g == null) return null;
            R();
            return C(Geometry.Own(force(OGR_G_Clone(g.Handle))));
        }

        public static Geometry BuildPolygonFromEdges(Geometry hLineCollection, int bBestEffort = 0, int bAutoClose = 0, double dfTolerance = 0)
        {
            int err;
            R();
            // The OGRErr written to err is never read here, so only an error that libgdal itself
            // raises reaches Check(). GDAL's binding also reports any nonzero code from this call
            // as a CPL failure.
            IntPtr p = OGRBuildPolygonFromEdges(Geometry.H(hLineCollection), bBestEffort, bAutoClose, dfTolerance, out err);
            Check();
            return Geometry.Own(p);
        }

        public static string GeometryTypeToName(wkbGeometryType eType) { return Str(OGRGeometryTypeToName((int)eType)); }
        public static string GetFieldTypeName(FieldType type) { return Str(OGR_GetFieldTypeName((int)type)); }
        public static wkbGeometryType GT_Flatten(wkbGeometryType eType) { return (wkbGeometryType)OGR_GT_Flatten((int)eType); }
        public static int GT_HasZ(wkbGeometryType eType) { return OGR_GT_HasZ((int)eType); }
        public static int GT_HasM(wkbGeometryType eType) { return OGR_GT_HasM((int)eType); }
        public static wkbGeometryType GT_SetZ(wkbGeometryType eType) { return (wkbGeometryType)OGR_GT_SetZ((int)eType); }
        public static wkbGeometryType GT_SetM(wkbGeometryType eType) { return (wkbGeometryType)OGR_GT_SetM((int)eType); }
        public static wkbGeometryType GT_SetModifier(wkbGeometryType eType, int bSetZ, int bSetM) { return (wkbGeometryType)OGR_GT_SetModifier((int)eType, bSetZ, bSetM); }
        public static int GT_IsSubClassOf(wkbGeometryType eType, wkbGeometryType eSuperType) { return OGR_GT_IsSubClassOf((int)eType, (int)eSuperType); }
        public static wkbGeometryType GT_GetCollection(wkbGeometryType eType) { return (wkbGeometryType)OGR_GT_GetCollection((int)eType); }
    }
}
