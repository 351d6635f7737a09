// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OGR.FeatureDefn and FieldDefn: P/Invoke over Debian's
// libgdal (libgdal.so.32). Definitions got from a layer or feature are borrowed (Dispose frees nothing);
// ones made with New are owned and freed on Dispose.
using System;
using static OSGeo.Native;

namespace OSGeo.OGR
{
    /// <summary>
    /// Each definition wrapper keeps a native handle, a flag for whether it owns that handle, and,
    /// when borrowed, a reference to the object it came from, which keeps that object from being
    /// collected while the handle is in use. Dispose, which the finalizer also runs, releases only
    /// owned handles and then clears the handle.
    /// </summary>
    public class FeatureDefn : IDisposable
    {
        IntPtr h;
        bool own;
        readonly object parent;

        FeatureDefn(IntPtr handle, bool owned, object owner)
        {
            h = handle;
            own = owned;
            parent = owner;
        }

        public FeatureDefn(string name_null_ok = null)
        {
            Init();
            h = OGR_FD_Create(name_null_ok);
            // Dispose drops this reference with OGR_FD_Release, so the native definition lives at
            // least until Dispose.
            OGR_FD_Reference(h);
            own = true;
        }

        ~FeatureDefn() { Dispose(); }

        internal static FeatureDefn Borrow(IntPtr handle, object owner)
        {
            return handle == IntPtr.Zero ? null : new FeatureDefn(handle, false, owner);
        }

        internal IntPtr Handle { get { return h; } }

        public string GetName() { return Str(OGR_FD_GetName(h)); }

        public int GetFieldCount() { return OGR_FD_GetFieldCount(h); }

        public FieldDefn GetFieldDefn(int i) { return FieldDefn.Borrow(OGR_FD_GetFieldDefn(h, i), this); }

        public int GetFieldIndex(string field_name) { return OGR_FD_GetFieldIndex(h, field_name); }

        /// <summary>Adds a copy of the field definition.</summary>
        public void AddFieldDefn(FieldDefn defn) { OGR_FD_AddFieldDefn(h, defn.Handle); }

        public wkbGeometryType GetGeomType() { return (wkbGeometryType)OGR_FD_GetGeomType(h); }

        public void SetGeomType(wkbGeometryType geom_type) { OGR_FD_SetGeomType(h, (int)geom_type); }

        public int GetGeomFieldCount() { return OGR_FD_GetGeomFieldCount(h); }

        public void Dispose()
        {
            lock (this)
            {
                if (own && h != IntPtr.Zero) OGR_FD_Release(h);
                own = false;
                h = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }
    }

    public class FieldDefn : IDisposable
    {
        IntPtr h;
        bool own;
        readonly object parent;

        FieldDefn(IntPtr handle, bool owned, object owner)
        {
            h = handle;
            own = owned;
            parent = owner;
        }

        public FieldDefn(string name, FieldType field_type)
        {
            Init();
            h = OGR_Fld_Create(name, (int)field_type);
            own = true;
        }

        ~FieldDefn() { Dispose(); }

        internal static FieldDefn Borrow(IntPtr handle, object owner)
        {
            return handle == IntPtr.Zero ? null : new FieldDefn(handle, false, owner);
        }

        internal IntPtr Handle { get { return h; } }

        public string GetName() { return Str(OGR_Fld_GetNameRef(h)); }
        public string GetNameRef() { return GetName(); }
        public void SetName(string name) { OGR_Fld_SetName(h, name); }
        public FieldType GetFieldType() { return (FieldType)OGR_Fld_GetType(h); }
        public void SetType(FieldType type) { OGR_Fld_SetType(h, (int)type); }
        public FieldSubType GetSubType() { return (FieldSubType)OGR_Fld_GetSubType(h); }
        public void SetSubType(FieldSubType type) { OGR_Fld_SetSubType(h, (int)type); }
        public int GetWidth() { return OGR_Fld_GetWidth(h); }
        public void SetWidth(int width) { OGR_Fld_SetWidth(h, width); }
        public int GetPrecision() { return OGR_Fld_GetPrecision(h); }
        public void SetPrecision(int precision) { OGR_Fld_SetPrecision(h, precision); }
        public int IsNullable() { return OGR_Fld_IsNullable(h); }
        public void SetNullable(int bNullable) { OGR_Fld_SetNullable(h, bNullable); }
        public string GetDefault() { return Str(OGR_Fld_GetDefault(h)); }
        public void SetDefault(string pszValue) { OGR_Fld_SetDefault(h, pszValue); }
        public string GetTypeName() { return GetFieldTypeName(GetFieldType()); }
        public string GetFieldTypeName(FieldType type) { return Str(OGR_GetFieldTypeName((int)type)); }

        public void Dispose()
        {
            lock (this)
            {
                if (own && h != IntPtr.Zero) OGR_Fld_Destroy(h);
                own = false;
                h = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }
    }
}
