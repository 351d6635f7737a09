// Stand-in for GDAL's C# (SWIG) binding: the calls GDAL 3.6's C API lacks (Voronoi diagram; constrained Delaunay
// triangulation, OGR_G_ConstrainedDelaunayTriangulation from GDAL 3.12; buffer with
// end cap and single-side options, OGR_G_BufferEx from GDAL 3.10), made on Debian's GEOS (libgeos_c.so.1,
// the library GDAL itself uses), geometries passed as WKB.
using System;
using System.Runtime.InteropServices;

namespace OSGeo
{
    internal static class Geos
    {
        const string Lib = "libgeos_c.so.1";
        const CallingConvention CC = CallingConvention.Cdecl;
        static readonly object gate = new object();
        static IntPtr ctx;

        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOS_init_r();
        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSWKBReader_create_r(IntPtr c);
        [DllImport(Lib, CallingConvention = CC)] static extern void GEOSWKBReader_destroy_r(IntPtr c, IntPtr reader);
        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSWKBReader_read_r(IntPtr c, IntPtr reader, byte[] wkb, UIntPtr size);
        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSWKBWriter_create_r(IntPtr c);
        [DllImport(Lib, CallingConvention = CC)] static extern void GEOSWKBWriter_destroy_r(IntPtr c, IntPtr writer);
        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSWKBWriter_write_r(IntPtr c, IntPtr writer, IntPtr g, out UIntPtr size);
        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSVoronoiDiagram_r(IntPtr c, IntPtr g, IntPtr env, double tolerance, int onlyEdges);
        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSConstrainedDelaunayTriangulation_r(IntPtr c, IntPtr g);
        [DllImport(Lib, CallingConvention = CC)] static extern void GEOSGeom_destroy_r(IntPtr c, IntPtr g);
        [DllImport(Lib, CallingConvention = CC)] static extern void GEOSFree_r(IntPtr c, IntPtr p);

        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSBufferParams_create_r(IntPtr c);
        [DllImport(Lib, CallingConvention = CC)] static extern void GEOSBufferParams_destroy_r(IntPtr c, IntPtr p);
        [DllImport(Lib, CallingConvention = CC)] static extern int GEOSBufferParams_setEndCapStyle_r(IntPtr c, IntPtr p, int style);
        [DllImport(Lib, CallingConvention = CC)] static extern int GEOSBufferParams_setQuadrantSegments_r(IntPtr c, IntPtr p, int quadSegs);
        [DllImport(Lib, CallingConvention = CC)] static extern int GEOSBufferParams_setSingleSided_r(IntPtr c, IntPtr p, int singleSided);
        [DllImport(Lib, CallingConvention = CC)] static extern IntPtr GEOSBufferWithParams_r(IntPtr c, IntPtr g, IntPtr p, double width);

        /// <summary>GEOSVoronoiDiagram on WKB input; returns the diagram as WKB.</summary>
        internal static byte[] Voronoi(byte[] sites, byte[] envelope, double tolerance, int onlyEdges)
        {
            return Apply(sites, "GEOSVoronoiDiagram", (reader, g) =>
            {
                IntPtr env = envelope == null ? IntPtr.Zero : GEOSWKBReader_read_r(ctx, reader, envelope, (UIntPtr)envelope.Length);
                try { return GEOSVoronoiDiagram_r(ctx, g, env, tolerance, onlyEdges); }
                finally { if (env != IntPtr.Zero) GEOSGeom_destroy_r(ctx, env); }
            });
        }

        /// <summary>GEOSConstrainedDelaunayTriangulation on WKB polygons; returns the triangles as WKB.</summary>
        internal static byte[] ConstrainedDelaunay(byte[] wkb)
        {
            return Apply(wkb, "GEOSConstrainedDelaunayTriangulation", (reader, g) => GEOSConstrainedDelaunayTriangulation_r(ctx, g));
        }

        /// <summary>GEOSBufferWithParams on WKB input (endCap 1 round, 2 flat, 3 square; single-sided: a
        /// positive width on the left, a negative one on the right); returns the buffer as WKB.</summary>
        internal static byte[] Buffer(byte[] wkb, double width, int quadSegs, int endCap, bool singleSided)
        {
            return Apply(wkb, "GEOSBufferWithParams", (reader, g) =>
            {
                IntPtr p = GEOSBufferParams_create_r(ctx);
                try
                {
                    GEOSBufferParams_setEndCapStyle_r(ctx, p, endCap);
                    GEOSBufferParams_setQuadrantSegments_r(ctx, p, quadSegs);
                    GEOSBufferParams_setSingleSided_r(ctx, p, singleSided ? 1 : 0);
                    return GEOSBufferWithParams_r(ctx, g, p, width);
                }
                finally { GEOSBufferParams_destroy_r(ctx, p); }
            });
        }

        /// <summary>Reads the WKB, runs op (reader, geometry) -> result and writes the result as WKB.</summary>
        static byte[] Apply(byte[] wkb, string name, Func<IntPtr, IntPtr, IntPtr> op)
        {
            // Every call runs one at a time under this lock, on one GEOS context that is made on
            // first use and never destroyed. GDAL's own geometry operations take no such lock and
            // set up a GEOS context for each operation, so they can run in parallel.
            lock (gate)
            {
                if (ctx == IntPtr.Zero) ctx = GEOS_init_r();
                IntPtr reader = GEOSWKBReader_create_r(ctx), writer = GEOSWKBWriter_create_r(ctx);
                IntPtr g = IntPtr.Zero, result = IntPtr.Zero;
                try
                {
                    g = GEOSWKBReader_read_r(ctx, reader, wkb, (UIntPtr)wkb.Length);
                    // This check and the one below throw ApplicationException whatever
                    // Native.UseExceptions is set to. With exceptions turned off, GDAL's binding
                    // instead gives null from a failed geometry operation.
                    if (g == IntPtr.Zero) throw new ApplicationException("GEOS could not read the geometry");
                    result = op(reader, g);
                    if (result == IntPtr.Zero) throw new ApplicationException(name + " failed");
                    UIntPtr size;
                    IntPtr buf = GEOSWKBWriter_write_r(ctx, writer, result, out size);
                    var bytes = new byte[(int)size];
                    Marshal.Copy(buf, bytes, 0, bytes.Length);
                    GEOSFree_r(ctx, buf);
                    return bytes;
                }
                finally
                {
                    if (result != IntPtr.Zero) GEOSGeom_destroy_r(ctx, result);
                    if (g != IntPtr.Zero) GEOSGeom_destroy_r(ctx, g);
                    GEOSWKBReader_destroy_r(ctx, reader);
                    GEOSWKBWriter_destroy_r(ctx, writer);
                }
            }
        }
    }
}
