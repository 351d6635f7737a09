// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OSR: P/Invoke over Debian's libgdal (libgdal.so.32, PROJ inside).
// Every SpatialReference uses the traditional GIS axis order (x = easting/longitude), also for EPSG:4326.
using System;
using static OSGeo.Native;

namespace OSGeo.OSR
{
    public enum AxisMappingStrategy { OAMS_TRADITIONAL_GIS_ORDER = 0, OAMS_AUTHORITY_COMPLIANT = 1, OAMS_CUSTOM = 2 }

    public class SpatialReference : IDisposable
    {
        IntPtr h;

        SpatialReference(IntPtr handle) { h = handle; }

        /// <summary>Empty for "", else from WKT.</summary>
        public SpatialReference(string wkt = "")
        {
            Init();
            R();
            h = OSRNewSpatialReference(string.IsNullOrEmpty(wkt) ? null : wkt);
            Check();
            Traditional();
        }

        ~SpatialReference() { Dispose(); }

        /// <summary>Takes a reference of its own on an SRS owned by GDAL (a layer's, a geometry's).</summary>
        internal static SpatialReference Ref(IntPtr handle)
        {
            if (handle == IntPtr.Zero) return null;
            OSRReference(handle);
            return new SpatialReference(handle);
        }

        internal static IntPtr H(SpatialReference s) { return s == null ? IntPtr.Zero : s.h; }

        void Traditional() { if (h != IntPtr.Zero) OSRSetAxisMappingStrategy(h, 0); }

        int Imported(int err)
        {
            Check();
            Traditional();
            return err;
        }

        public int ImportFromEPSG(int arg) { R(); return Imported(OSRImportFromEPSG(h, arg)); }
        public int ImportFromProj4(string ppszInput) { R(); return Imported(OSRImportFromProj4(h, ppszInput)); }
        public int SetFromUserInput(string name) { R(); return Imported(OSRSetFromUserInput(h, name)); }
        public int SetWellKnownGeogCS(string name) { R(); return Imported(OSRSetWellKnownGeogCS(h, name)); }

        public int ImportFromWkt(ref string ppszInput)
        {
            IntPtr buf = Utf8(ppszInput);
            try
            {
                IntPtr cursor = buf;
                R();
                return Imported(OSRImportFromWkt(h, ref cursor));
            }
            finally { System.Runtime.InteropServices.Marshal.FreeHGlobal(buf); }
        }

        public int ImportFromESRI(string[] ppszInput)
        {
            using (var l = new Csl(ppszInput))
            {
                R();
                return Imported(OSRImportFromESRI(h, l.Ptr));
            }
        }

        public int ExportToWkt(out string argout, string[] options = null)
        {
            using (var o = new Csl(options))
            {
                IntPtr p;
                R();
                int err = C(OSRExportToWktEx(h, out p, o.Ptr));
                argout = StrFree(p);
                return err;
            }
        }

        public int ExportToPrettyWkt(out string argout, int simplify = 0)
        {
            IntPtr p;
            R();
            int err = C(OSRExportToPrettyWkt(h, out p, simplify));
            argout = StrFree(p);
            return err;
        }

        public int ExportToProj4(out string argout)
        {
            IntPtr p;
            R();
            int err = C(OSRExportToProj4(h, out p));
            argout = StrFree(p);
            return err;
        }

        public string GetAuthorityCode(string target_key) { return Str(OSRGetAuthorityCode(h, target_key)); }
        public string GetAuthorityName(string target_key) { return Str(OSRGetAuthorityName(h, target_key)); }
        public string GetAttrValue(string name, int child = 0) { return Str(OSRGetAttrValue(h, name, child)); }
        public string GetName() { return Str(OSRGetName(h)); }
        public int AutoIdentifyEPSG() { return OSRAutoIdentifyEPSG(h); }

        public int IsSame(SpatialReference rhs, string[] options = null)
        {
            using (var o = new Csl(options)) return OSRIsSameEx(h, H(rhs), o.Ptr);
        }

        public int IsSameGeogCS(SpatialReference rhs) { return OSRIsSameGeogCS(h, H(rhs)); }
        public int IsGeographic() { return OSRIsGeographic(h); }
        public int IsProjected() { return OSRIsProjected(h); }
        public int EPSGTreatsAsLatLong() { return OSREPSGTreatsAsLatLong(h); }

        public double GetLinearUnits() { IntPtr n; return OSRGetLinearUnits(h, out n); }
        public string GetLinearUnitsName() { IntPtr n; OSRGetLinearUnits(h, out n); return Str(n); }
        public double GetAngularUnits() { IntPtr n; return OSRGetAngularUnits(h, out n); }
        public string GetAngularUnitsName() { IntPtr n; OSRGetAngularUnits(h, out n); return Str(n); }

        public int SetUTM(int zone, int north = 1) { R(); return C(OSRSetUTM(h, zone, north)); }
        public int GetUTMZone() { int north; int z = OSRGetUTMZone(h, out north); return north != 0 ? z : -z; }

        public void SetAxisMappingStrategy(AxisMappingStrategy strategy) { OSRSetAxisMappingStrategy(h, (int)strategy); }
        public AxisMappingStrategy GetAxisMappingStrategy() { return (AxisMappingStrategy)OSRGetAxisMappingStrategy(h); }

        public int MorphToESRI() { R(); return C(OSRMorphToESRI(h)); }
        public int MorphFromESRI() { R(); return C(OSRMorphFromESRI(h)); }
        public int Validate() { return OSRValidate(h); }

        public SpatialReference Clone()
        {
            // GDAL's clone keeps the source's axis mapping strategy. Here the clone is reset to
            // the traditional order even when SetAxisMappingStrategy chose another one for the
            // source.
            var s = new SpatialReference(OSRClone(h));
            s.Traditional();
            return s;
        }

        public SpatialReference CloneGeogCS()
        {
            R();
            IntPtr p = C(OSRCloneGeogCS(h));
            if (p == IntPtr.Zero) return null;
            var s = new SpatialReference(p);
            s.Traditional();
            return s;
        }

        public void Dispose()
        {
            lock (this)
            {
                if (h != IntPtr.Zero) OSRRelease(h);
                h = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }
    }

    public class CoordinateTransformation : IDisposable
    {
        IntPtr h;

        public CoordinateTransformation(SpatialReference src, SpatialReference dst)
        {
            Init();
            R();
            h = OCTNewCoordinateTransformation(SpatialReference.H(src), SpatialReference.H(dst));
            Check();
            if (h == IntPtr.Zero) Fail("Cannot create a coordinate transformation");
        }

        ~CoordinateTransformation() { Dispose(); }

        internal static IntPtr H(CoordinateTransformation t) { return t == null ? IntPtr.Zero : t.h; }

        /// <summary>inout holds x, y, z (z may be absent); transformed in place.</summary>
        public void TransformPoint(double[] inout)
        {
            var x = new[] { inout[0] };
            var y = new[] { inout[1] };
            var z = new[] { inout.Length > 2 ? inout[2] : 0.0 };
            R();
            if (OCTTransform(h, 1, x, y, z) == 0) { Check(); Fail("Transformation failed"); }
            inout[0] = x[0];
            inout[1] = y[0];
            if (inout.Length > 2) inout[2] = z[0];
        }

        public void TransformPoint(double[] argout, double x, double y, double z = 0.0)
        {
            argout[0] = x;
            argout[1] = y;
            if (argout.Length > 2) argout[2] = z;
            TransformPoint(argout);
        }

        /// <summary>Transforms count points in place (z may be null).</summary>
        public void TransformPoints(int count, double[] x, double[] y, double[] z)
        {
            R();
            if (OCTTransform(h, count, x, y, z ?? new double[count]) == 0) { Check(); Fail("Transformation failed"); }
        }

        public void Dispose()
        {
            lock (this)
            {
                if (h != IntPtr.Zero) OCTDestroyCoordinateTransformation(h);
                h = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }
    }

    public static class Osr
    {
        public static void UseExceptions() { Native.UseExceptions = true; }
        public static void DontUseExceptions() { Native.UseExceptions = false; }

        public static CoordinateTransformation CreateCoordinateTransformation(SpatialReference src, SpatialReference dst)
        {
            return new CoordinateTransformation(src, dst);
        }
    }
}
