// Stand-in for GDAL's C# (SWIG) binding, OSGeo.OGR.Driver: P/Invoke over Debian's libgdal (libgdal.so.32).
// Drivers belong to GDAL's driver manager: Dispose frees nothing.
using System;
using static OSGeo.Native;

namespace OSGeo.OGR
{
    /// <summary>
    /// Holds a driver handle and forwards each call to libgdal. Open goes through DataSource.OpenEx
    /// with this driver's name as the only allowed driver, and Dispose only clears the handle.
    /// </summary>
    public class Driver : IDisposable
    {
        IntPtr h;

        internal Driver(IntPtr handle) { h = handle; }

        internal static Driver Wrap(IntPtr handle) { return handle == IntPtr.Zero ? null : new Driver(handle); }

        public string name { get { return GetName(); } }

        public string GetName() { return Str(OGR_Dr_GetName(h)); }

        public bool TestCapability(string cap) { return OGR_Dr_TestCapability(h, cap) != 0; }

        /// <summary>Opens with this driver only; null on failure, the reason in Gdal.GetLastErrorMsg().</summary>
        public DataSource Open(string utf8_path, int update)
        {
            return DataSource.OpenEx(utf8_path, update, new[] { GetName() });
        }

        public DataSource CreateDataSource(string utf8_path, string[] options)
        {
            using (var o = new Csl(options))
            {
                R();
                IntPtr ds = OGR_Dr_CreateDataSource(h, utf8_path, o.Ptr);
                Check();
                return DataSource.Wrap(ds);
            }
        }

        public DataSource CopyDataSource(DataSource copy_ds, string utf8_path, string[] options)
        {
            using (var o = new Csl(options))
            {
                R();
                IntPtr ds = OGR_Dr_CopyDataSource(h, copy_ds.Handle, utf8_path, o.Ptr);
                Check();
                return DataSource.Wrap(ds);
            }
        }

        public int DeleteDataSource(string utf8_path)
        {
            R();
            return C(OGR_Dr_DeleteDataSource(h, utf8_path));
        }

        public void Dispose() { h = IntPtr.Zero; }
    }
}
