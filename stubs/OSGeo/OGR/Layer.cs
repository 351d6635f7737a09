// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OGR.Layer: P/Invoke over Debian's libgdal (libgdal.so.32).
// A layer belongs to its data source (kept alive through the reference held here); Dispose frees nothing,
// except for a result set of ExecuteSQL, which it releases.
using System;
using OSGeo.OSR;
using static OSGeo.Native;

namespace OSGeo.OGR
{
    public class Layer : IDisposable
    {
        IntPtr h;
        readonly DataSource parent;
        readonly bool resultSet;

        internal Layer(IntPtr handle, DataSource owner, bool isResultSet)
        {
            h = handle;
            parent = owner;
            resultSet = isResultSet;
        }

        internal static Layer Wrap(IntPtr handle, DataSource owner, bool isResultSet = false)
        {
            return handle == IntPtr.Zero ? null : new Layer(handle, owner, isResultSet);
        }

        internal IntPtr Handle { get { return h; } }

        internal static IntPtr H(Layer l) { return l == null ? IntPtr.Zero : l.h; }

        internal void Detach() { h = IntPtr.Zero; }

        public string GetName() { return Str(OGR_L_GetName(h)); }

        public wkbGeometryType GetGeomType() { return (wkbGeometryType)OGR_L_GetGeomType(h); }

        public string GetGeometryColumn() { return Str(OGR_L_GetGeometryColumn(h)); }

        public string GetFIDColumn() { return Str(OGR_L_GetFIDColumn(h)); }

        /// <summary>The layer's definition, owned by the layer.</summary>
        public FeatureDefn GetLayerDefn() { return FeatureDefn.Borrow(OGR_L_GetLayerDefn(h), this); }

        /// <summary>A reference of its own (released on Dispose), so it outlives the data source.</summary>
        public SpatialReference GetSpatialRef() { return SpatialReference.Ref(OGR_L_GetSpatialRef(h)); }

        public long GetFeatureCount(int force = 1)
        {
            R();
            return C(OGR_L_GetFeatureCount(h, force));
        }

        public int GetExtent(Envelope extent, int force = 1)
        {
            var e = new double[4];
            R();
            int err = C(OGR_L_GetExtent(h, e, force));
            if (err == 0) extent.Set(e);
            return err;
        }

        public bool TestCapability(string cap) { return OGR_L_TestCapability(h, cap) != 0; }

        public void SetSpatialFilter(Geometry filter) { OGR_L_SetSpatialFilter(h, Geometry.H(filter)); }

        public void SetSpatialFilterRect(double minx, double miny, double maxx, double maxy)
        {
            OGR_L_SetSpatialFilterRect(h, minx, miny, maxx, maxy);
        }

        public Geometry GetSpatialFilter() { return Geometry.Borrow(OGR_L_GetSpatialFilter(h), this); }

        public int SetAttributeFilter(string filter_string)
        {
            R();
            return C(OGR_L_SetAttributeFilter(h, filter_string));
        }

        public int SetIgnoredFields(string[] options)
        {
            using (var o = new Csl(options)) return OGR_L_SetIgnoredFields(h, o.Ptr);
        }

        public void ResetReading() { OGR_L_ResetReading(h); }

        /// <summary>The next feature, owned by the caller (Dispose it); null at the end.</summary>
        public Feature GetNextFeature()
        {
            R();
            return C(Feature.Own(OGR_L_GetNextFeature(h)));
        }

        public Feature GetFeature(long fid)
        {
            R();
            return C(Feature.Own(OGR_L_GetFeature(h, fid)));
        }

        public int SetNextByIndex(long new_index) { return OGR_L_SetNextByIndex(h, new_index); }

        public int SetFeature(Feature feature)
        {
            R();
            return C(OGR_L_SetFeature(h, feature.Handle));
        }

        public int CreateFeature(Feature feature)
        {
            R();
            return C(OGR_L_CreateFeature(h, feature.Handle));
        }

        public int UpsertFeature(Feature feature)
        {
            R();
            return C(OGR_L_UpsertFeature(h, feature.Handle));
        }

        public int DeleteFeature(long fid)
        {
            R();
            return C(OGR_L_DeleteFeature(h, fid));
        }

        public int FindFieldIndex(string pszFieldName, int bExactMatch) { return OGR_L_FindFieldIndex(h, pszFieldName, bExactMatch); }

        public int CreateField(FieldDefn field_def, int approx_ok = 1)
        {
            R();
            return C(OGR_L_CreateField(h, field_def.Handle, approx_ok));
        }

        public int DeleteField(int iField)
        {
            R();
            return C(OGR_L_DeleteField(h, iField));
        }

        public int AlterFieldDefn(int iField, FieldDefn field_def, int nFlags)
        {
            R();
            return C(OGR_L_AlterFieldDefn(h, iField, field_def.Handle, nFlags));
        }

        public int SyncToDisk()
        {
            R();
            return C(OGR_L_SyncToDisk(h));
        }

        public int StartTransaction()
        {
            R();
            return C(OGR_L_StartTransaction(h));
        }

        public int CommitTransaction()
        {
            R();
            return C(OGR_L_CommitTransaction(h));
        }

        public int RollbackTransaction()
        {
            R();
            return C(OGR_L_RollbackTransaction(h));
        }

        // Layer algebra: the result layer must exist (with or without fields); see OGR_L_Intersection for options.
        public int Intersection(Layer method_layer, Layer result_layer, string[] options = null, Ogr.GDALProgressFuncDelegate callback = null, string callback_data = null)
        {
            return Algebra(OGR_L_Intersection, method_layer, result_layer, options, callback);
        }

        public int Union(Layer method_layer, Layer result_layer, string[] options = null, Ogr.GDALProgressFuncDelegate callback = null, string callback_data = null)
        {
            return Algebra(OGR_L_Union, method_layer, result_layer, options, callback);
        }

        public int SymDifference(Layer method_layer, Layer result_layer, string[] options = null, Ogr.GDALProgressFuncDelegate callback = null, string callback_data = null)
        {
            return Algebra(OGR_L_SymDifference, method_layer, result_layer, options, callback);
        }

        public int Identity(Layer method_layer, Layer result_layer, string[] options = null, Ogr.GDALProgressFuncDelegate callback = null, string callback_data = null)
        {
            return Algebra(OGR_L_Identity, method_layer, result_layer, options, callback);
        }

        public int Update(Layer method_layer, Layer result_layer, string[] options = null, Ogr.GDALProgressFuncDelegate callback = null, string callback_data = null)
        {
            return Algebra(OGR_L_Update, method_layer, result_layer, options, callback);
        }

        public int Clip(Layer method_layer, Layer result_layer, string[] options = null, Ogr.GDALProgressFuncDelegate callback = null, string callback_data = null)
        {
            return Algebra(OGR_L_Clip, method_layer, result_layer, options, callback);
        }

        public int Erase(Layer method_layer, Layer result_layer, string[] options = null, Ogr.GDALProgressFuncDelegate callback = null, string callback_data = null)
        {
            return Algebra(OGR_L_Erase, method_layer, result_layer, options, callback);
        }

        /// <summary>
        /// Every algebra method drops callback_data, and the progress callback always gets
        /// IntPtr.Zero as its Data. GDAL's binding instead passes that string to the native call as
        /// the progress data.
        /// </summary>
        int Algebra(LayerAlgebra op, Layer method, Layer result, string[] options, Ogr.GDALProgressFuncDelegate callback)
        {
            using (var o = new Csl(options))
            {
                R();
                return C(op(h, H(method), H(result), o.Ptr, callback, IntPtr.Zero));
            }
        }

        /// <summary>Frees nothing for a layer of a data source; releases a result set of ExecuteSQL.</summary>
        public void Dispose()
        {
            if (resultSet && parent != null) parent.ReleaseResultSet(this);
            h = IntPtr.Zero;
        }
    }
}
