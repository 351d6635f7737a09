// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OGR.DataSource: P/Invoke over Debian's libgdal (libgdal.so.32).
// A GDALDatasetH opened as a vector dataset. Dispose closes it (GDALClose), which flushes what was written;
// result sets of ExecuteSQL still open are released first.
using System;
using System.Collections.Generic;
using OSGeo.OSR;
using static OSGeo.Native;

namespace OSGeo.OGR
{
    public class DataSource : IDisposable
    {
        IntPtr h;
        readonly List<Layer> resultSets = new List<Layer>();

        internal DataSource(IntPtr handle) { h = handle; }

        ~DataSource() { Dispose(); }

        internal IntPtr Handle { get { return h; } }

        internal static DataSource Wrap(IntPtr handle) { return handle == IntPtr.Zero ? null : new DataSource(handle); }

        internal static DataSource OpenEx(string path, int update, string[] drivers, uint extraFlags = 0)
        {
            Drivers();
            uint flags = GDAL_OF_VECTOR | GDAL_OF_VERBOSE_ERROR | extraFlags | (update != 0 ? GDAL_OF_UPDATE : 0);
            using (var d = new Csl(drivers))
            {
                CPLErrorReset();
                IntPtr ds = GDALOpenEx(path, flags, d.Ptr, IntPtr.Zero, IntPtr.Zero);
                if (ds != IntPtr.Zero && CPLGetLastErrorType() >= CE_Failure)
                {
                    GDALClose(ds);
                    ds = IntPtr.Zero;
                }
                return Wrap(ds);
            }
        }

        public string name { get { return GetName(); } }

        public string GetName() { return Str(OGR_DS_GetName(h)); }

        public int GetLayerCount() { return OGR_DS_GetLayerCount(h); }

        public Layer GetLayerByIndex(int index) { return Layer.Wrap(OGR_DS_GetLayer(h, index), this); }

        public Layer GetLayerByName(string layer_name) { return Layer.Wrap(OGR_DS_GetLayerByName(h, layer_name), this); }

        public Driver GetDriver() { return Driver.Wrap(OGR_DS_GetDriver(h)); }

        public bool TestCapability(string cap) { return OGR_DS_TestCapability(h, cap) != 0; }

        public Layer CreateLayer(string name, SpatialReference srs = null, wkbGeometryType geom_type = wkbGeometryType.wkbUnknown, string[] options = null)
        {
            using (var o = new Csl(options))
            {
                R();
                IntPtr l = OGR_DS_CreateLayer(h, name, SpatialReference.H(srs), (int)geom_type, o.Ptr);
                Check();
                return Layer.Wrap(l, this);
            }
        }

        public Layer CopyLayer(Layer src_layer, string new_name, string[] options = null)
        {
            using (var o = new Csl(options))
            {
                R();
                IntPtr l = OGR_DS_CopyLayer(h, src_layer.Handle, new_name, o.Ptr);
                Check();
                return Layer.Wrap(l, this);
            }
        }

        public int DeleteLayer(int index)
        {
            R();
            return C(OGR_DS_DeleteLayer(h, index));
        }

        /// <summary>The result layer (null for statements that return none) is released by ReleaseResultSet,
        /// by its Dispose, or at the latest when this data source is disposed.</summary>
        public Layer ExecuteSQL(string statement, Geometry spatialFilter, string dialect)
        {
            R();
            IntPtr l = OGR_DS_ExecuteSQL(h, statement, Geometry.H(spatialFilter), dialect);
            Check();
            Layer layer = Layer.Wrap(l, this, true);
            if (layer != null) lock (resultSets) resultSets.Add(layer);
            return layer;
        }

        public void ReleaseResultSet(Layer layer)
        {
            if (layer == null) return;
            lock (resultSets)
            {
                // In this stub, a layer that this data source did not return from ExecuteSQL, or
                // one that was already released, is silently ignored. GDAL's own binding passes
                // any layer on to OGR_DS_ReleaseResultSet.
                if (!resultSets.Remove(layer)) return;
                if (h != IntPtr.Zero) OGR_DS_ReleaseResultSet(h, layer.Handle);
                layer.Detach();
            }
        }

        public int SyncToDisk()
        {
            R();
            return C(OGR_DS_SyncToDisk(h));
        }

        public void FlushCache() { GDALFlushCache(h); }

        public int StartTransaction(int force = 0)
        {
            R();
            return C(GDALDatasetStartTransaction(h, force));
        }

        public int CommitTransaction()
        {
            R();
            return C(GDALDatasetCommitTransaction(h));
        }

        public int RollbackTransaction()
        {
            R();
            return C(GDALDatasetRollbackTransaction(h));
        }

        public void Dispose()
        {
            lock (resultSets)
            {
                if (h == IntPtr.Zero) return;
                foreach (Layer l in resultSets.ToArray()) ReleaseResultSet(l);
                GDALClose(h);
                h = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }
    }
}
