// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OGR.Geometry: P/Invoke over Debian's libgdal (libgdal.so.32);
// VoronoiDiagram, ConstrainedDelaunayTriangulation and Buffer with options (OGR_G_BufferEx, GDAL 3.10) go to GEOS (libgeos_c.so.1), which
// GDAL 3.6's C API does not expose for them.
// Lifetimes as in SWIG: a geometry made here (New, CreateFrom*, results of operations, Clone) is owned and
// destroyed on Dispose; one got with GetGeometryRef belongs to its feature/geometry; the *Directly calls hand
// the argument over to the receiver.
using System;
using OSGeo.OSR;
using static OSGeo.Native;

namespace OSGeo.OGR
{
    public class Geometry : IDisposable
    {
        IntPtr h;
        bool own;
        object parent;

        Geometry(IntPtr handle, bool owned, object owner)
        {
            h = handle;
            own = owned;
            parent = owner;
        }

        /// <summary>An empty geometry of the type.</summary>
        public Geometry(wkbGeometryType type)
        {
            Init();
            h = OGR_G_CreateGeometry((int)type);
            own = true;
        }

        ~Geometry() { Dispose(); }

        internal static Geometry Own(IntPtr handle) { return handle == IntPtr.Zero ? null : new Geometry(handle, true, null); }

        internal static Geometry Borrow(IntPtr handle, object owner) { return handle == IntPtr.Zero ? null : new Geometry(handle, false, owner); }

        internal IntPtr Handle { get { return h; } }

        internal static IntPtr H(Geometry g) { return g == null ? IntPtr.Zero : g.h; }

        /// <summary>Ownership went to another object (SetGeometryDirectly, AddGeometryDirectly).</summary>
        internal void Disown(object owner)
        {
            own = false;
            parent = owner;
        }

        // ---- creation
        internal static Geometry FromWkt(string wkt, SpatialReference srs)
        {
            Init();
            IntPtr buf = Utf8(wkt);
            try
            {
                IntPtr cursor = buf, g;
                R();
                int err = OGR_G_CreateFromWkt(ref cursor, SpatialReference.H(srs), out g);
                Check();
                if (err != 0) Fail("OGR Error: corrupt WKT (" + err + ")");
                return Own(g);
            }
            finally { System.Runtime.InteropServices.Marshal.FreeHGlobal(buf); }
        }

        internal static Geometry FromWkb(byte[] wkb, SpatialReference srs)
        {
            Init();
            IntPtr g;
            R();
            int err = OGR_G_CreateFromWkb(wkb, SpatialReference.H(srs), out g, wkb.Length);
            Check();
            if (err != 0) Fail("OGR Error: corrupt WKB (" + err + ")");
            return Own(g);
        }

        public static Geometry CreateFromWkt(string wkt) { return FromWkt(wkt, null); }
        public static Geometry CreateFromWkb(byte[] wkb) { return FromWkb(wkb, null); }

        public static Geometry CreateFromGML(string gml)
        {
            Init();
            R();
            return C(Own(OGR_G_CreateFromGML(gml)));
        }

        public static Geometry CreateFromJson(string json)
        {
            Init();
            R();
            return C(Own(OGR_G_CreateGeometryFromJson(json)));
        }

        // ---- export
        public int ExportToWkt(out string argout)
        {
            IntPtr p;
            R();
            int err = C(OGR_G_ExportToWkt(h, out p));
            argout = StrFree(p);
            return err;
        }

        public int ExportToIsoWkt(out string argout)
        {
            IntPtr p;
            R();
            int err = C(OGR_G_ExportToIsoWkt(h, out p));
            argout = StrFree(p);
            return err;
        }

        public int WkbSize() { return OGR_G_WkbSize(h); }

        /// <summary>Writes WKB into buffer, which must hold WkbSize() bytes.</summary>
        public int ExportToWkb(byte[] buffer, wkbByteOrder byte_order = wkbByteOrder.wkbNDR)
        {
            R();
            return C(OGR_G_ExportToWkb(h, (int)byte_order, buffer));
        }

        public int ExportToIsoWkb(byte[] buffer, wkbByteOrder byte_order = wkbByteOrder.wkbNDR)
        {
            R();
            return C(OGR_G_ExportToIsoWkb(h, (int)byte_order, buffer));
        }

        public string ExportToJson(string[] options = null)
        {
            using (var o = new Csl(options))
            {
                R();
                return C(StrFree(OGR_G_ExportToJsonEx(h, o.Ptr)));
            }
        }

        public string ExportToKML(string altitude_mode = null)
        {
            R();
            return C(StrFree(OGR_G_ExportToKML(h, altitude_mode)));
        }

        public string ExportToGML(string[] options = null)
        {
            using (var o = new Csl(options))
            {
                R();
                return C(StrFree(OGR_G_ExportToGMLEx(h, o.Ptr)));
            }
        }

        // ---- properties
        public wkbGeometryType GetGeometryType() { return (wkbGeometryType)OGR_G_GetGeometryType(h); }
        public string GetGeometryName() { return Str(OGR_G_GetGeometryName(h)); }
        public int GetDimension() { return OGR_G_GetDimension(h); }
        public int GetCoordinateDimension() { return OGR_G_GetCoordinateDimension(h); }
        public int CoordinateDimension() { return OGR_G_CoordinateDimension(h); }
        public void SetCoordinateDimension(int dimension) { OGR_G_SetCoordinateDimension(h, dimension); }
        public int Is3D() { return OGR_G_Is3D(h); }
        public int IsMeasured() { return OGR_G_IsMeasured(h); }
        public void Set3D(int b3D) { OGR_G_Set3D(h, b3D); }
        public void SetMeasured(int bMeasured) { OGR_G_SetMeasured(h, bMeasured); }
        public void FlattenTo2D() { OGR_G_FlattenTo2D(h); }
        public void CloseRings() { OGR_G_CloseRings(h); }
        public void SwapXY() { OGR_G_SwapXY(h); }
        public bool IsEmpty() { return OGR_G_IsEmpty(h) != 0; }
        public void Empty() { OGR_G_Empty(h); }
        public bool IsValid() { return OGR_G_IsValid(h) != 0; }
        public bool IsSimple() { return OGR_G_IsSimple(h) != 0; }
        public bool IsRing() { return OGR_G_IsRing(h) != 0; }

        public void GetEnvelope(Envelope env)
        {
            var e = new double[4];
            OGR_G_GetEnvelope(h, e);
            env.Set(e);
        }

        public double Length() { return OGR_G_Length(h); }
        public double Area() { return OGR_G_Area(h); }
        public double GetArea() { return Area(); }

        // ---- points and parts
        public int GetPointCount() { return OGR_G_GetPointCount(h); }
        public double GetX(int point = 0) { return OGR_G_GetX(h, point); }
        public double GetY(int point = 0) { return OGR_G_GetY(h, point); }
        public double GetZ(int point = 0) { return OGR_G_GetZ(h, point); }
        public double GetM(int point = 0) { return OGR_G_GetM(h, point); }

        /// <summary>argout gets x, y, z.</summary>
        public void GetPoint(int iPoint, double[] argout)
        {
            OGR_G_GetPoint(h, iPoint, out argout[0], out argout[1], out argout[2]);
        }

        /// <summary>argout gets x, y.</summary>
        public void GetPoint_2D(int iPoint, double[] argout)
        {
            double z;
            OGR_G_GetPoint(h, iPoint, out argout[0], out argout[1], out z);
        }

        /// <summary>argout gets x, y, z, m.</summary>
        public void GetPointZM(int iPoint, double[] argout)
        {
            OGR_G_GetPointZM(h, iPoint, out argout[0], out argout[1], out argout[2], out argout[3]);
        }

        /// <summary>With two coordinates the geometry stays 2D (AddPoint_2D); with z it becomes 3D.</summary>
        public void AddPoint(double x, double y) { OGR_G_AddPoint_2D(h, x, y); }
        public void AddPoint(double x, double y, double z) { OGR_G_AddPoint(h, x, y, z); }
        public void AddPoint_2D(double x, double y) { OGR_G_AddPoint_2D(h, x, y); }
        public void AddPointM(double x, double y, double m) { OGR_G_AddPointM(h, x, y, m); }
        public void AddPointZM(double x, double y, double z, double m) { OGR_G_AddPointZM(h, x, y, z, m); }
        /// <summary>
        /// This SetPoint(point, x, y), like the two-coordinate AddPoint above it, keeps the
        /// geometry 2D. The real binding fills a missing z with 0 and calls OGR_G_SetPoint or
        /// OGR_G_AddPoint, which turns the geometry 3D.
        /// </summary>
        public void SetPoint(int point, double x, double y) { OGR_G_SetPoint_2D(h, point, x, y); }
        public void SetPoint(int point, double x, double y, double z) { OGR_G_SetPoint(h, point, x, y, z); }
        public void SetPoint_2D(int point, double x, double y) { OGR_G_SetPoint_2D(h, point, x, y); }
        public void SetPointM(int point, double x, double y, double m) { OGR_G_SetPointM(h, point, x, y, m); }
        public void SetPointZM(int point, double x, double y, double z, double m) { OGR_G_SetPointZM(h, point, x, y, z, m); }

        public int GetGeometryCount() { return OGR_G_GetGeometryCount(h); }

        /// <summary>The part, owned by this geometry.</summary>
        public Geometry GetGeometryRef(int geom) { return Borrow(OGR_G_GetGeometryRef(h, geom), this); }

        /// <summary>Adds a copy of the part.</summary>
        public int AddGeometry(Geometry other)
        {
            R();
            return C(OGR_G_AddGeometry(h, H(other)));
        }

        /// <summary>Hands the part over to this geometry.</summary>
        public int AddGeometryDirectly(Geometry other_disown)
        {
            R();
            int err = C(OGR_G_AddGeometryDirectly(h, H(other_disown)));
            if (err == 0 && other_disown != null) other_disown.Disown(this);
            return err;
        }

        public int RemoveGeometry(int iSubGeom)
        {
            R();
            return C(OGR_G_RemoveGeometry(h, iSubGeom, 1));
        }

        public Geometry Clone() { return Own(OGR_G_Clone(h)); }

        // ---- spatial reference
        public SpatialReference GetSpatialReference() { return SpatialReference.Ref(OGR_G_GetSpatialReference(h)); }
        public void AssignSpatialReference(SpatialReference reference) { OGR_G_AssignSpatialReference(h, SpatialReference.H(reference)); }

        public int Transform(CoordinateTransformation trans)
        {
            R();
            return C(OGR_G_Transform(h, CoordinateTransformation.H(trans)));
        }

        public int TransformTo(SpatialReference reference)
        {
            R();
            return C(OGR_G_TransformTo(h, SpatialReference.H(reference)));
        }

        public void Segmentize(double dfMaxLength) { OGR_G_Segmentize(h, dfMaxLength); }

        // ---- predicates
        public bool Intersects(Geometry other) { return Pred(OGR_G_Intersects, other); }
        public bool Intersect(Geometry other) { return Pred(OGR_G_Intersects, other); }
        public bool Equals(Geometry other) { return Pred(OGR_G_Equals, other); }
        public bool Equal(Geometry other) { return Pred(OGR_G_Equals, other); }
        public bool Disjoint(Geometry other) { return Pred(OGR_G_Disjoint, other); }
        public bool Touches(Geometry other) { return Pred(OGR_G_Touches, other); }
        public bool Crosses(Geometry other) { return Pred(OGR_G_Crosses, other); }
        public bool Within(Geometry other) { return Pred(OGR_G_Within, other); }
        public bool Contains(Geometry other) { return Pred(OGR_G_Contains, other); }
        public bool Overlaps(Geometry other) { return Pred(OGR_G_Overlaps, other); }

        bool Pred(Func<IntPtr, IntPtr, int> op, Geometry other)
        {
            R();
            return C(op(h, H(other))) != 0;
        }

        public double Distance(Geometry other)
        {
            R();
            return C(OGR_G_Distance(h, H(other)));
        }

        public double Distance3D(Geometry other)
        {
            R();
            return C(OGR_G_Distance3D(h, H(other)));
        }

        // ---- operations (each returns a new geometry owned by the caller)
        Geometry Op(IntPtr result)
        {
            Check();
            return Own(result);
        }

        public Geometry Buffer(double distance, int quadsecs = 30) { R(); return Op(OGR_G_Buffer(h, distance, quadsecs)); }
        public Geometry Intersection(Geometry other) { R(); return Op(OGR_G_Intersection(h, H(other))); }
        public Geometry Union(Geometry other) { R(); return Op(OGR_G_Union(h, H(other))); }
        public Geometry UnionCascaded() { R(); return Op(OGR_G_UnionCascaded(h)); }
        public Geometry Difference(Geometry other) { R(); return Op(OGR_G_Difference(h, H(other))); }
        public Geometry SymDifference(Geometry other) { R(); return Op(OGR_G_SymDifference(h, H(other))); }
        public Geometry SymmetricDifference(Geometry other) { return SymDifference(other); }
        public Geometry Boundary() { R(); return Op(OGR_G_Boundary(h)); }
        public Geometry GetBoundary() { return Boundary(); }
        public Geometry ConvexHull() { R(); return Op(OGR_G_ConvexHull(h)); }
        public Geometry ConcaveHull(double ratio, bool allowHoles) { R(); return Op(OGR_G_ConcaveHull(h, ratio, allowHoles ? 1 : 0)); }
        public Geometry Simplify(double tolerance) { R(); return Op(OGR_G_Simplify(h, tolerance)); }
        public Geometry SimplifyPreserveTopology(double tolerance) { R(); return Op(OGR_G_SimplifyPreserveTopology(h, tolerance)); }
        public Geometry DelaunayTriangulation(double dfTolerance = 0.0, int bOnlyEdges = 0) { R(); return Op(OGR_G_DelaunayTriangulation(h, dfTolerance, bOnlyEdges)); }
        public Geometry Polygonize() { R(); return Op(OGR_G_Polygonize(h)); }
        public Geometry PointOnSurface() { R(); return Op(OGR_G_PointOnSurface(h)); }
        public Geometry Value(double dfDistance) { R(); return Op(OGR_G_Value(h, dfDistance)); }
        public Geometry Normalize() { R(); return Op(OGR_G_Normalize(h)); }

        public Geometry MakeValid(string[] options = null)
        {
            using (var o = new Csl(options))
            {
                R();
                return Op(OGR_G_MakeValidEx(h, o.Ptr));
            }
        }

        public Geometry GetLinearGeometry(double dfMaxAngleStepSizeDegrees = 0.0, string[] options = null)
        {
            using (var o = new Csl(options))
            {
                R();
                return Op(OGR_G_GetLinearGeometry(h, dfMaxAngleStepSizeDegrees, o.Ptr));
            }
        }

        /// <summary>The centroid as a new point (empty for an empty geometry).</summary>
        public Geometry Centroid()
        {
            var pt = new Geometry(wkbGeometryType.wkbPoint);
            R();
            OGR_G_Centroid(h, pt.h);
            Check();
            return pt;
        }

        /// <summary>Voronoi cells (polygons) or edges around the vertices of this geometry, through GEOS;
        /// envelope (optional) widens the clip extent; the result keeps this geometry's spatial reference.</summary>
        public Geometry VoronoiDiagram(double tolerance = 0.0, int onlyEdges = 0, Geometry envelope = null)
        {
            Geometry g = CreateFromWkb(Geos.Voronoi(ToWkb(), envelope == null ? null : envelope.ToWkb(), tolerance, onlyEdges));
            IntPtr srs = OGR_G_GetSpatialReference(h);
            if (g != null && srs != IntPtr.Zero) OGR_G_AssignSpatialReference(g.h, srs);
            return g;
        }

        /// <summary>The triangles (a collection of polygons) covering this polygon or multipolygon, holes left
        /// out, their edges following its rings, through GEOS (GDAL 3.12's OGR_G_ConstrainedDelaunayTriangulation).
        /// Keeps this geometry's spatial reference.</summary>
        public Geometry ConstrainedDelaunayTriangulation()
        {
            Geometry g = CreateFromWkb(Geos.ConstrainedDelaunay(ToWkb()));
            IntPtr srs = OGR_G_GetSpatialReference(h);
            if (g != null && srs != IntPtr.Zero) OGR_G_AssignSpatialReference(g.h, srs);
            return g;
        }

        /// <summary>Buffer with options as GDAL 3.10's OGR_G_BufferEx takes them, through GEOS:
        /// ENDCAP_STYLE=ROUND|FLAT|SQUARE, QUADRANT_SEGMENTS=n, SINGLE_SIDED=YES|NO (a positive distance
        /// buffers the left side, a negative one the right). Keeps this geometry's spatial reference.</summary>
        public Geometry Buffer(double distance, string[] options)
        {
            // Only ENDCAP_STYLE, QUADRANT_SEGMENTS and SINGLE_SIDED are read. Any other key that
            // GDAL's OGR_G_BufferEx takes, such as JOIN_STYLE or MITRE_LIMIT, is dropped here
            // without an error.
            var o = new System.Collections.Generic.Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string kv in options ?? new string[0])
            {
                int i = kv.IndexOf('=');
                if (i > 0) o[kv.Substring(0, i).Trim()] = kv.Substring(i + 1).Trim();
            }
            string v;
            int cap = !o.TryGetValue("ENDCAP_STYLE", out v) ? 1 : v.Equals("FLAT", StringComparison.OrdinalIgnoreCase) ? 2 : v.Equals("SQUARE", StringComparison.OrdinalIgnoreCase) ? 3 : 1;
            int quad = o.TryGetValue("QUADRANT_SEGMENTS", out v) ? int.Parse(v) : 8;
            bool single = o.TryGetValue("SINGLE_SIDED", out v) && (v.Equals("YES", StringComparison.OrdinalIgnoreCase) || v.Equals("TRUE", StringComparison.OrdinalIgnoreCase) || v == "1");
            Geometry g = CreateFromWkb(Geos.Buffer(ToWkb(), distance, quad, cap, single));
            IntPtr srs = OGR_G_GetSpatialReference(h);
            if (g != null && srs != IntPtr.Zero) OGR_G_AssignSpatialReference(g.h, srs);
            return g;
        }

        internal byte[] ToWkb()
        {
            var b = new byte[WkbSize()];
            ExportToWkb(b, wkbByteOrder.wkbNDR);
            return b;
        }

        public void Dispose()
        {
            lock (this)
            {
                if (own && h != IntPtr.Zero) OGR_G_DestroyGeometry(h);
                own = false;
                h = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }
    }
}
