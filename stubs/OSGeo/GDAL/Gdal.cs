// Stand-in for GDAL's C# (SWIG) binding, OSGeo.GDAL: P/Invoke over Debian's libgdal (libgdal.so.32).
// Registration, configuration options and the error state. Messages are recorded, not printed (a quiet handler
// is installed on first use); GetLastErrorMsg gives the last one.
using System;
using static OSGeo.Native;

namespace OSGeo.GDAL
{
    public enum CPLErr { CE_None = 0, CE_Debug = 1, CE_Warning = 2, CE_Failure = 3, CE_Fatal = 4 }

    public static class Gdal
    {
        public static void AllRegister() { GDALAllRegister(); }

        public static void UseExceptions() { Native.UseExceptions = true; }
        public static void DontUseExceptions() { Native.UseExceptions = false; }
        public static int GetUseExceptions() { return Native.UseExceptions ? 1 : 0; }

        public static void SetConfigOption(string pszKey, string pszValue) { CPLSetConfigOption(pszKey, pszValue); }
        public static string GetConfigOption(string pszKey, string pszDefault)
        {
            // GDAL hands the default pointer back when the option is unset; the marshalled copy is freed by then.
            IntPtr value = CPLGetConfigOption(pszKey, null);
            return value == IntPtr.Zero ? pszDefault : Str(value);
        }

        public static string VersionInfo(string request) { return Str(GDALVersionInfo(request)); }

        public static string GetLastErrorMsg() { return Str(CPLGetLastErrorMsg()) ?? ""; }
        public static int GetLastErrorNo() { return CPLGetLastErrorNo(); }
        public static int GetLastErrorType() { return CPLGetLastErrorType(); }
        public static void ErrorReset() { CPLErrorReset(); }

        /// <summary>"CPLQuietErrorHandler" keeps messages quiet (the default here); any other name prints
        /// them to stderr like GDAL's default handler.</summary>
        public static void PushErrorHandler(string pszCallbackName)
        {
            CPLPushErrorHandler(pszCallbackName == "CPLQuietErrorHandler" ? QuietHandler : PrintHandler);
        }

        public static void PopErrorHandler() { CPLPopErrorHandler(); }

        public static void SetErrorHandler(string pszCallbackName)
        {
            CPLSetErrorHandler(pszCallbackName == "CPLQuietErrorHandler" ? QuietHandler : PrintHandler);
        }
    }
}
