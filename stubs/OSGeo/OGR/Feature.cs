// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OGR.Feature: P/Invoke over Debian's libgdal (libgdal.so.32).
// A feature from GetNextFeature/GetFeature/New/Clone is owned and destroyed on Dispose; the geometry from
// GetGeometryRef stays the feature's (do not use it after the feature is disposed).
using System;
using System.Runtime.InteropServices;
using static OSGeo.Native;

namespace OSGeo.OGR
{
    public class Feature : IDisposable
    {
        IntPtr h;
        bool own;

        Feature(IntPtr handle, bool owned)
        {
            h = handle;
            own = owned;
        }

        public Feature(FeatureDefn feature_def)
        {
            Init();
            h = OGR_F_Create(feature_def.Handle);
            own = true;
        }

        ~Feature() { Dispose(); }

        internal static Feature Own(IntPtr handle) { return handle == IntPtr.Zero ? null : new Feature(handle, true); }

        internal IntPtr Handle { get { return h; } }

        public FeatureDefn GetDefnRef() { return FeatureDefn.Borrow(OGR_F_GetDefnRef(h), this); }

        public long GetFID() { return OGR_F_GetFID(h); }
        public int SetFID(long fid) { return OGR_F_SetFID(h, fid); }

        public Feature Clone() { return Own(OGR_F_Clone(h)); }
        public bool Equal(Feature feature) { return OGR_F_Equal(h, feature.h) != 0; }

        // ---- geometry
        public Geometry GetGeometryRef() { return Geometry.Borrow(OGR_F_GetGeometryRef(h), this); }

        /// <summary>Sets a copy of the geometry.</summary>
        public int SetGeometry(Geometry geom)
        {
            R();
            return C(OGR_F_SetGeometry(h, Geometry.H(geom)));
        }

        /// <summary>Hands the geometry over to the feature (the Geometry object no longer owns it).</summary>
        public int SetGeometryDirectly(Geometry geom)
        {
            R();
            int err = C(OGR_F_SetGeometryDirectly(h, Geometry.H(geom)));
            if (geom != null) geom.Disown(this);
            return err;
        }

        public Geometry StealGeometry() { return Geometry.Own(OGR_F_StealGeometry(h)); }

        public int GetGeomFieldCount() { return OGR_F_GetGeomFieldCount(h); }
        public Geometry GetGeomFieldRef(int iField) { return Geometry.Borrow(OGR_F_GetGeomFieldRef(h, iField), this); }

        public int SetGeomField(int iField, Geometry geom)
        {
            R();
            return C(OGR_F_SetGeomField(h, iField, Geometry.H(geom)));
        }

        // ---- fields
        public int GetFieldCount() { return OGR_F_GetFieldCount(h); }
        public int GetFieldIndex(string field_name) { return OGR_F_GetFieldIndex(h, field_name); }
        public FieldDefn GetFieldDefnRef(int id) { return FieldDefn.Borrow(OGR_F_GetFieldDefnRef(h, id), this); }
        public FieldDefn GetFieldDefnRef(string field_name) { return GetFieldDefnRef(Index(field_name)); }
        public FieldType GetFieldType(int id) { return GetFieldDefnRef(id).GetFieldType(); }
        public FieldType GetFieldType(string field_name) { return GetFieldType(Index(field_name)); }

        /// <summary>The index of a field by name; a missing name raises "No such field" like SWIG.</summary>
        int Index(string name)
        {
            int i = OGR_F_GetFieldIndex(h, name);
            if (i < 0) Fail("No such field: '" + name + "'");
            return i;
        }

        public bool IsFieldSet(int id) { return OGR_F_IsFieldSet(h, id) != 0; }
        public bool IsFieldSet(string field_name) { return IsFieldSet(Index(field_name)); }
        public bool IsFieldNull(int id) { return OGR_F_IsFieldNull(h, id) != 0; }
        public bool IsFieldNull(string field_name) { return IsFieldNull(Index(field_name)); }
        public bool IsFieldSetAndNotNull(int id) { return OGR_F_IsFieldSetAndNotNull(h, id) != 0; }
        public bool IsFieldSetAndNotNull(string field_name) { return IsFieldSetAndNotNull(Index(field_name)); }
        public void UnsetField(int id) { OGR_F_UnsetField(h, id); }
        public void UnsetField(string field_name) { UnsetField(Index(field_name)); }
        public void SetFieldNull(int id) { OGR_F_SetFieldNull(h, id); }
        public void SetFieldNull(string field_name) { SetFieldNull(Index(field_name)); }

        public string GetFieldAsString(int id) { return Str(OGR_F_GetFieldAsString(h, id)); }
        public string GetFieldAsString(string field_name) { return GetFieldAsString(Index(field_name)); }
        public int GetFieldAsInteger(int id) { return OGR_F_GetFieldAsInteger(h, id); }
        public int GetFieldAsInteger(string field_name) { return GetFieldAsInteger(Index(field_name)); }
        public long GetFieldAsInteger64(int id) { return OGR_F_GetFieldAsInteger64(h, id); }
        public long GetFieldAsInteger64(string field_name) { return GetFieldAsInteger64(Index(field_name)); }
        public double GetFieldAsDouble(int id) { return OGR_F_GetFieldAsDouble(h, id); }
        public double GetFieldAsDouble(string field_name) { return GetFieldAsDouble(Index(field_name)); }

        public void GetFieldAsDateTime(int id, out int pnYear, out int pnMonth, out int pnDay, out int pnHour, out int pnMinute, out float pfSecond, out int pnTZFlag)
        {
            OGR_F_GetFieldAsDateTimeEx(h, id, out pnYear, out pnMonth, out pnDay, out pnHour, out pnMinute, out pfSecond, out pnTZFlag);
        }

        public void GetFieldAsDateTime(string field_name, out int pnYear, out int pnMonth, out int pnDay, out int pnHour, out int pnMinute, out float pfSecond, out int pnTZFlag)
        {
            GetFieldAsDateTime(Index(field_name), out pnYear, out pnMonth, out pnDay, out pnHour, out pnMinute, out pfSecond, out pnTZFlag);
        }

        public int[] GetFieldAsIntegerList(int id, out int count)
        {
            IntPtr p = OGR_F_GetFieldAsIntegerList(h, id, out count);
            var r = new int[count];
            if (count > 0) Marshal.Copy(p, r, 0, count);
            return r;
        }

        public double[] GetFieldAsDoubleList(int id, out int count)
        {
            IntPtr p = OGR_F_GetFieldAsDoubleList(h, id, out count);
            var r = new double[count];
            if (count > 0) Marshal.Copy(p, r, 0, count);
            return r;
        }

        public string[] GetFieldAsStringList(int id) { return StrList(OGR_F_GetFieldAsStringList(h, id)); }

        /// <summary>A null string sets the field to NULL.</summary>
        public void SetField(int id, string value)
        {
            if (value == null) OGR_F_SetFieldNull(h, id);
            else OGR_F_SetFieldString(h, id, value);
        }

        public void SetField(string field_name, string value) { SetField(Index(field_name), value); }
        public void SetField(int id, int value) { OGR_F_SetFieldInteger(h, id, value); }
        public void SetField(string field_name, int value) { SetField(Index(field_name), value); }
        public void SetField(int id, long value) { OGR_F_SetFieldInteger64(h, id, value); }
        public void SetField(string field_name, long value) { SetField(Index(field_name), value); }
        public void SetField(int id, double value) { OGR_F_SetFieldDouble(h, id, value); }
        public void SetField(string field_name, double value) { SetField(Index(field_name), value); }

        public void SetField(int id, int year, int month, int day, int hour, int minute, float second, int tzflag)
        {
            OGR_F_SetFieldDateTimeEx(h, id, year, month, day, hour, minute, second, tzflag);
        }

        public void SetField(string field_name, int year, int month, int day, int hour, int minute, float second, int tzflag)
        {
            SetField(Index(field_name), year, month, day, hour, minute, second, tzflag);
        }

        public void SetFieldInteger64(int id, long value) { OGR_F_SetFieldInteger64(h, id, value); }
        public void SetFieldIntegerList(int id, int nList, int[] pList) { OGR_F_SetFieldIntegerList(h, id, nList, pList); }
        public void SetFieldDoubleList(int id, int nList, double[] pList) { OGR_F_SetFieldDoubleList(h, id, nList, pList); }

        public void SetFieldStringList(int id, string[] pList)
        {
            using (var l = new Csl(pList ?? new string[0])) OGR_F_SetFieldStringList(h, id, l.Ptr);
        }

        /// <summary>Copies fields (by name) and geometry from another feature.</summary>
        public int SetFrom(Feature other, int forgiving = 1)
        {
            R();
            return C(OGR_F_SetFrom(h, other.h, forgiving));
        }

        /// <summary>Copies fields by the map (for each field of other, the index here or -1) and the geometry.</summary>
        public int SetFromWithMap(Feature other, int forgiving, int nList, int[] pList)
        {
            R();
            // nList is ignored here and pList goes straight to OGR_F_SetFromWithMap; the real
            // binding first checks that nList equals the field count of other and otherwise
            // reports an error and returns failure without copying anything.
            return C(OGR_F_SetFromWithMap(h, other.h, forgiving, pList));
        }

        public string GetStyleString() { return Str(OGR_F_GetStyleString(h)); }
        public void SetStyleString(string the_string) { OGR_F_SetStyleString(h, the_string); }

        public void Dispose()
        {
            lock (this)
            {
                if (own && h != IntPtr.Zero) OGR_F_Destroy(h);
                own = false;
                h = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }
    }
}
