// Stand-in for GDAL's C# (SWIG) binding: P/Invoke over Debian's libgdal (libgdal.so.32, GDAL 3.6).
// This file holds the native declarations shared by OSGeo.OGR, OSGeo.OSR and OSGeo.GDAL, the UTF-8
// string helpers and the error model (a quiet handler; CE_Failure raised as ApplicationException like SWIG).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace OSGeo
{
    internal static class Native
    {
        internal const string Gdal = "libgdal.so.32";
        internal const CallingConvention CC = CallingConvention.Cdecl;

        internal const int CE_Failure = 3;
        internal const uint GDAL_OF_UPDATE = 0x01, GDAL_OF_VECTOR = 0x04, GDAL_OF_SHARED = 0x20, GDAL_OF_VERBOSE_ERROR = 0x40;

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        internal delegate void ErrorHandler(int eErrClass, int errNo, IntPtr msg);

        // Kept alive for the process: GDAL holds the pointer.
        internal static readonly ErrorHandler QuietHandler = (c, n, m) => { };
        internal static readonly ErrorHandler PrintHandler = (c, n, m) => Console.Error.WriteLine((c >= CE_Failure ? "ERROR " : "Warning ") + n + ": " + Str(m));

        // Raise CE_Failure as ApplicationException (SWIG's default); Gdal/Ogr/Osr.DontUseExceptions turn it off.
        internal static bool UseExceptions = true;

        static Native()
        {
            // The handler is set once for the whole process, so GDAL messages are only recorded in
            // the last-error state that Check and GetLastErrorMsg read. GDAL's own default handler
            // prints them to stderr instead.
            CPLSetErrorHandler(QuietHandler);
            // This is a process-wide default: every spatial reference then takes x as longitude or
            // easting. GDAL 3 on its own keeps the authority's axis order, which is latitude first
            // for EPSG:4326, unless a strategy is set on each object.
            CPLSetConfigOption("OSR_DEFAULT_AXIS_MAPPING_STRATEGY", "TRADITIONAL_GIS_ORDER");
        }

        /// <summary>Touching this runs the static constructor (quiet handler, axis order).</summary>
        internal static void Init() { }

        /// <summary>Registers all drivers on first use of a driver, when nobody has yet.</summary>
        internal static void Drivers()
        {
            // Drivers are registered here on demand whenever none are registered yet. With the
            // real binding, opening a data source or looking up a driver before Gdal.AllRegister
            // or Ogr.RegisterAll finds no driver.
            if (OGRGetDriverCount() == 0) GDALAllRegister();
        }

        /// <summary>Clears the last error before a checked call.</summary>
        internal static void R() { CPLErrorReset(); }

        /// <summary>Throws the last CE_Failure message, then passes the value on.</summary>
        internal static T C<T>(T value)
        {
            Check();
            return value;
        }

        internal static void Check()
        {
            if (UseExceptions && CPLGetLastErrorType() >= CE_Failure)
                throw new ApplicationException(Str(CPLGetLastErrorMsg()));
        }

        internal static void Fail(string message)
        {
            if (UseExceptions) throw new ApplicationException(message);
        }

        /// <summary>Decodes a GDAL-owned const char* as UTF-8 (never frees it).</summary>
        internal static string Str(IntPtr p)
        {
            if (p == IntPtr.Zero) return null;
            int n = 0;
            while (Marshal.ReadByte(p, n) != 0) n++;
            byte[] b = new byte[n];
            Marshal.Copy(p, b, 0, n);
            return Encoding.UTF8.GetString(b);
        }

        /// <summary>Decodes and frees a char* that GDAL allocated for the caller.</summary>
        internal static string StrFree(IntPtr p)
        {
            string s = Str(p);
            if (p != IntPtr.Zero) VSIFree(p);
            return s;
        }

        internal static string[] StrList(IntPtr p)
        {
            var list = new List<string>();
            if (p == IntPtr.Zero) return list.ToArray();
            for (int i = 0; ; i++)
            {
                IntPtr s = Marshal.ReadIntPtr(p, i * IntPtr.Size);
                if (s == IntPtr.Zero) break;
                list.Add(Str(s));
            }
            return list.ToArray();
        }

        /// <summary>A NUL-terminated UTF-8 copy in unmanaged memory (free with Marshal.FreeHGlobal).</summary>
        internal static IntPtr Utf8(string s)
        {
            byte[] b = Encoding.UTF8.GetBytes(s ?? "");
            IntPtr p = Marshal.AllocHGlobal(b.Length + 1);
            Marshal.Copy(b, 0, p, b.Length);
            Marshal.WriteByte(p, b.Length, 0);
            return p;
        }

        /// <summary>A char** string list (NULL-terminated) for GDAL options; Dispose frees it.</summary>
        internal sealed class Csl : IDisposable
        {
            readonly IntPtr[] items;
            internal readonly IntPtr Ptr;

            internal Csl(string[] list)
            {
                if (list == null) return;
                items = new IntPtr[list.Length];
                Ptr = Marshal.AllocHGlobal(IntPtr.Size * (list.Length + 1));
                for (int i = 0; i < list.Length; i++)
                {
                    items[i] = Utf8(list[i]);
                    Marshal.WriteIntPtr(Ptr, i * IntPtr.Size, items[i]);
                }
                Marshal.WriteIntPtr(Ptr, list.Length * IntPtr.Size, IntPtr.Zero);
            }

            public void Dispose()
            {
                if (items == null) return;
                foreach (IntPtr p in items) Marshal.FreeHGlobal(p);
                Marshal.FreeHGlobal(Ptr);
            }
        }

        // ---- CPL / GDAL core
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void CPLErrorReset();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int CPLGetLastErrorType();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int CPLGetLastErrorNo();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr CPLGetLastErrorMsg();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr CPLSetErrorHandler(ErrorHandler handler);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void CPLPushErrorHandler(ErrorHandler handler);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void CPLPopErrorHandler();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void CPLSetConfigOption(string key, string value);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr CPLGetConfigOption(string key, string defaultValue);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void VSIFree(IntPtr p);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void GDALAllRegister();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr GDALVersionInfo(string request);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr GDALOpenEx(string path, uint flags, IntPtr allowedDrivers, IntPtr openOptions, IntPtr siblingFiles);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void GDALClose(IntPtr ds);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int GDALFlushCache(IntPtr ds);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int GDALDatasetStartTransaction(IntPtr ds, int force);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int GDALDatasetCommitTransaction(IntPtr ds);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int GDALDatasetRollbackTransaction(IntPtr ds);

        // ---- OGR driver manager and drivers
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGRRegisterAll();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGRGetDriverCount();
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGRGetDriver(int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGRGetDriverByName(string name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_Dr_GetName(IntPtr drv);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_Dr_TestCapability(IntPtr drv, string cap);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_Dr_CreateDataSource(IntPtr drv, string name, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_Dr_CopyDataSource(IntPtr drv, IntPtr src, string name, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_Dr_DeleteDataSource(IntPtr drv, string name);

        // ---- data sources (GDALDatasetH)
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_DS_GetName(IntPtr ds);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_DS_GetLayerCount(IntPtr ds);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_DS_GetLayer(IntPtr ds, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_DS_GetLayerByName(IntPtr ds, string name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_DS_DeleteLayer(IntPtr ds, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_DS_GetDriver(IntPtr ds);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_DS_CreateLayer(IntPtr ds, string name, IntPtr srs, int geomType, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_DS_CopyLayer(IntPtr ds, IntPtr srcLayer, string name, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_DS_TestCapability(IntPtr ds, string cap);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_DS_ExecuteSQL(IntPtr ds, string sql, IntPtr spatialFilter, string dialect);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_DS_ReleaseResultSet(IntPtr ds, IntPtr layer);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_DS_SyncToDisk(IntPtr ds);

        // ---- layers
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetName(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_GetGeomType(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetSpatialFilter(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_L_SetSpatialFilter(IntPtr l, IntPtr geom);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_L_SetSpatialFilterRect(IntPtr l, double minX, double minY, double maxX, double maxY);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_SetAttributeFilter(IntPtr l, string query);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_L_ResetReading(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetNextFeature(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_SetNextByIndex(IntPtr l, long index);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetFeature(IntPtr l, long fid);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_SetFeature(IntPtr l, IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_CreateFeature(IntPtr l, IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_UpsertFeature(IntPtr l, IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_DeleteFeature(IntPtr l, long fid);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetLayerDefn(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetSpatialRef(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_FindFieldIndex(IntPtr l, string name, int exactMatch);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern long OGR_L_GetFeatureCount(IntPtr l, int force);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_GetExtent(IntPtr l, [Out] double[] envelope, int force);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_TestCapability(IntPtr l, string cap);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_CreateField(IntPtr l, IntPtr field, int approxOK);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_DeleteField(IntPtr l, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_AlterFieldDefn(IntPtr l, int i, IntPtr field, int flags);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_StartTransaction(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_CommitTransaction(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_RollbackTransaction(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_SyncToDisk(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetFIDColumn(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_L_GetGeometryColumn(IntPtr l);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_SetIgnoredFields(IntPtr l, IntPtr fields);

        // ---- feature definitions and field definitions
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_FD_Create(string name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_FD_Release(IntPtr fd);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_FD_Reference(IntPtr fd);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_FD_GetName(IntPtr fd);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_FD_GetFieldCount(IntPtr fd);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_FD_GetFieldDefn(IntPtr fd, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_FD_GetFieldIndex(IntPtr fd, string name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_FD_AddFieldDefn(IntPtr fd, IntPtr field);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_FD_GetGeomType(IntPtr fd);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_FD_SetGeomType(IntPtr fd, int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_FD_GetGeomFieldCount(IntPtr fd);

        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_Fld_Create(string name, int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_Destroy(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_Fld_GetNameRef(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_SetName(IntPtr fld, string name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_Fld_GetType(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_SetType(IntPtr fld, int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_Fld_GetSubType(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_SetSubType(IntPtr fld, int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_Fld_GetWidth(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_SetWidth(IntPtr fld, int width);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_Fld_GetPrecision(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_SetPrecision(IntPtr fld, int precision);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_Fld_IsNullable(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_SetNullable(IntPtr fld, int nullable);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_Fld_GetDefault(IntPtr fld);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_Fld_SetDefault(IntPtr fld, string value);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_GetFieldTypeName(int type);

        // ---- features
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_Create(IntPtr fd);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_Destroy(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetDefnRef(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_SetGeometry(IntPtr f, IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_SetGeometryDirectly(IntPtr f, IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetGeometryRef(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_StealGeometry(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_GetGeomFieldCount(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetGeomFieldRef(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_SetGeomField(IntPtr f, int i, IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_Clone(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_Equal(IntPtr f, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_GetFieldCount(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetFieldDefnRef(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_GetFieldIndex(IntPtr f, string name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_IsFieldSet(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_UnsetField(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_IsFieldNull(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_IsFieldSetAndNotNull(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldNull(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_GetFieldAsInteger(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern long OGR_F_GetFieldAsInteger64(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_F_GetFieldAsDouble(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetFieldAsString(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetFieldAsIntegerList(IntPtr f, int i, out int count);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetFieldAsDoubleList(IntPtr f, int i, out int count);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetFieldAsStringList(IntPtr f, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_GetFieldAsDateTimeEx(IntPtr f, int i, out int year, out int month, out int day, out int hour, out int minute, out float second, out int tzFlag);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldInteger(IntPtr f, int i, int value);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldInteger64(IntPtr f, int i, long value);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldDouble(IntPtr f, int i, double value);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldString(IntPtr f, int i, string value);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldIntegerList(IntPtr f, int i, int count, int[] values);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldDoubleList(IntPtr f, int i, int count, double[] values);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldStringList(IntPtr f, int i, IntPtr values);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetFieldDateTimeEx(IntPtr f, int i, int year, int month, int day, int hour, int minute, float second, int tzFlag);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern long OGR_F_GetFID(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_SetFID(IntPtr f, long fid);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_SetFrom(IntPtr f, IntPtr other, int forgiving);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_F_SetFromWithMap(IntPtr f, IntPtr other, int forgiving, int[] map);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_F_GetStyleString(IntPtr f);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_F_SetStyleString(IntPtr f, string style);

        // ---- geometries
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_CreateGeometry(int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_DestroyGeometry(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_CreateFromWkt(ref IntPtr wkt, IntPtr srs, out IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_CreateFromWkb(byte[] wkb, IntPtr srs, out IntPtr g, int size);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_CreateFromGML(string gml);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_CreateGeometryFromJson(string json);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_ExportToWkt(IntPtr g, out IntPtr wkt);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_ExportToIsoWkt(IntPtr g, out IntPtr wkt);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_ExportToWkb(IntPtr g, int byteOrder, [Out] byte[] buffer);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_ExportToIsoWkb(IntPtr g, int byteOrder, [Out] byte[] buffer);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_WkbSize(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ExportToJsonEx(IntPtr g, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ExportToKML(IntPtr g, string altitudeMode);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ExportToGMLEx(IntPtr g, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_GetGeometryType(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_GetGeometryName(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_GetDimension(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_GetCoordinateDimension(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_CoordinateDimension(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_SetCoordinateDimension(IntPtr g, int dim);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Is3D(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_IsMeasured(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_Set3D(IntPtr g, int is3D);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_SetMeasured(IntPtr g, int isMeasured);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_FlattenTo2D(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_CloseRings(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Clone(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_GetEnvelope(IntPtr g, [Out] double[] envelope);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_GetSpatialReference(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_AssignSpatialReference(IntPtr g, IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Transform(IntPtr g, IntPtr ct);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_TransformTo(IntPtr g, IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_Segmentize(IntPtr g, double maxLength);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_SwapXY(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_GetPointCount(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_GetX(IntPtr g, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_GetY(IntPtr g, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_GetZ(IntPtr g, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_GetM(IntPtr g, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_GetPoint(IntPtr g, int i, out double x, out double y, out double z);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_GetPointZM(IntPtr g, int i, out double x, out double y, out double z, out double m);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_SetPoint(IntPtr g, int i, double x, double y, double z);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_SetPoint_2D(IntPtr g, int i, double x, double y);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_SetPointM(IntPtr g, int i, double x, double y, double m);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_SetPointZM(IntPtr g, int i, double x, double y, double z, double m);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_AddPoint(IntPtr g, double x, double y, double z);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_AddPoint_2D(IntPtr g, double x, double y);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_AddPointM(IntPtr g, double x, double y, double m);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_AddPointZM(IntPtr g, double x, double y, double z, double m);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_GetGeometryCount(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_GetGeometryRef(IntPtr g, int i);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_AddGeometry(IntPtr g, IntPtr sub);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_AddGeometryDirectly(IntPtr g, IntPtr sub);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_RemoveGeometry(IntPtr g, int i, int delete);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_IsEmpty(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OGR_G_Empty(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_IsValid(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_IsSimple(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_IsRing(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_Length(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_Area(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Centroid(IntPtr g, IntPtr point);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_PointOnSurface(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Value(IntPtr g, double distance);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_Distance(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OGR_G_Distance3D(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Intersects(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Equals(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Disjoint(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Touches(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Crosses(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Within(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Contains(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_G_Overlaps(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Boundary(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ConvexHull(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ConcaveHull(IntPtr g, double ratio, int allowHoles);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Buffer(IntPtr g, double distance, int quadSegs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Intersection(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Union(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_UnionCascaded(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Difference(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_SymDifference(IntPtr g, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Simplify(IntPtr g, double tolerance);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_SimplifyPreserveTopology(IntPtr g, double tolerance);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_DelaunayTriangulation(IntPtr g, double tolerance, int onlyEdges);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Polygonize(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_MakeValidEx(IntPtr g, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_Normalize(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_GetLinearGeometry(IntPtr g, double maxAngleStepSizeDegrees, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ForceToPolygon(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ForceToMultiPolygon(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ForceToLineString(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ForceToMultiLineString(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ForceToMultiPoint(IntPtr g);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGR_G_ForceTo(IntPtr g, int type, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGRBuildPolygonFromEdges(IntPtr lines, int bestEffort, int autoClose, double tolerance, out int err);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OGRGeometryTypeToName(int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_Flatten(int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_HasZ(int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_HasM(int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_SetZ(int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_SetM(int type);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_SetModifier(int type, int setZ, int setM);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_IsSubClassOf(int type, int superType);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_GT_GetCollection(int type);

        // ---- layer algebra (the same signature for all seven)
        internal delegate int LayerAlgebra(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_Intersection(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_Union(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_SymDifference(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_Identity(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_Update(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_Clip(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OGR_L_Erase(IntPtr input, IntPtr method, IntPtr result, IntPtr options, OGR.Ogr.GDALProgressFuncDelegate progress, IntPtr progressArg);

        // ---- OSR
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OSRNewSpatialReference(string wkt);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OSRRelease(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRReference(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OSRClone(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OSRCloneGeogCS(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRImportFromEPSG(IntPtr srs, int code);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRImportFromWkt(IntPtr srs, ref IntPtr wkt);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRImportFromProj4(IntPtr srs, string proj4);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRImportFromESRI(IntPtr srs, IntPtr lines);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRSetFromUserInput(IntPtr srs, string definition);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRSetWellKnownGeogCS(IntPtr srs, string name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRExportToWktEx(IntPtr srs, out IntPtr wkt, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRExportToPrettyWkt(IntPtr srs, out IntPtr wkt, int simplify);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRExportToProj4(IntPtr srs, out IntPtr proj4);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OSRGetAuthorityCode(IntPtr srs, string key);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OSRGetAuthorityName(IntPtr srs, string key);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OSRGetAttrValue(IntPtr srs, string name, int child);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRAutoIdentifyEPSG(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRIsSameEx(IntPtr srs, IntPtr other, IntPtr options);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRIsSameGeogCS(IntPtr srs, IntPtr other);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRIsGeographic(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRIsProjected(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OSRGetLinearUnits(IntPtr srs, out IntPtr name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern double OSRGetAngularUnits(IntPtr srs, out IntPtr name);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OSRGetName(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRSetUTM(IntPtr srs, int zone, int north);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRGetUTMZone(IntPtr srs, out int north);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OSRSetAxisMappingStrategy(IntPtr srs, int strategy);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRGetAxisMappingStrategy(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRMorphToESRI(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRMorphFromESRI(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSRValidate(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OSREPSGTreatsAsLatLong(IntPtr srs);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern IntPtr OCTNewCoordinateTransformation(IntPtr src, IntPtr dst);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern void OCTDestroyCoordinateTransformation(IntPtr ct);
        [DllImport(Gdal, CallingConvention = CC)] internal static extern int OCTTransform(IntPtr ct, int count, [In, Out] double[] x, [In, Out] double[] y, [In, Out] double[] z);
    }
}
