// Stand-in for GDAL's C# (SWIG) binding: the one call GDAL 3.6's C API lacks (Voronoi diagram), made on
// Debian's GEOS (libgeos_c.so.1, the library GDAL itself uses), geometries passed as WKB.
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
        [DllImport(Lib, CallingConvention = CC)] static extern void GEOSGeom_destroy_r(IntPtr c, IntPtr g);
        [DllImport(Lib, CallingConvention = CC)] static extern void GEOSFree_r(IntPtr c, IntPtr p);

        /// <summary>GEOSVoronoiDiagram on WKB input; returns the diagram as WKB.</summary>
        internal static byte[] Voronoi(byte[] sites, byte[] envelope, double tolerance, int onlyEdges)
        {
            lock (gate)
            {
                if (ctx == IntPtr.Zero) ctx = GEOS_init_r();
                IntPtr reader = GEOSWKBReader_create_r(ctx), writer = GEOSWKBWriter_create_r(ctx);
                IntPtr g = IntPtr.Zero, env = IntPtr.Zero, result = IntPtr.Zero;
                try
                {
                    g = GEOSWKBReader_read_r(ctx, reader, sites, (UIntPtr)sites.Length);
                    if (envelope != null) env = GEOSWKBReader_read_r(ctx, reader, envelope, (UIntPtr)envelope.Length);
                    if (g == IntPtr.Zero) throw new ApplicationException("GEOS could not read the geometry");
                    result = GEOSVoronoiDiagram_r(ctx, g, env, tolerance, onlyEdges);
                    if (result == IntPtr.Zero) throw new ApplicationException("GEOSVoronoiDiagram failed");
                    UIntPtr size;
                    IntPtr buf = GEOSWKBWriter_write_r(ctx, writer, result, out size);
                    var wkb = new byte[(int)size];
                    Marshal.Copy(buf, wkb, 0, wkb.Length);
                    GEOSFree_r(ctx, buf);
                    return wkb;
                }
                finally
                {
                    if (result != IntPtr.Zero) GEOSGeom_destroy_r(ctx, result);
                    if (env != IntPtr.Zero) GEOSGeom_destroy_r(ctx, env);
                    if (g != IntPtr.Zero) GEOSGeom_destroy_r(ctx, g);
                    GEOSWKBReader_destroy_r(ctx, reader);
                    GEOSWKBWriter_destroy_r(ctx, writer);
                }
            }
        }
    }
}
