// Stand-in for the uxtheme call the file dialog makes: visual themes are a Windows feature, so
// setting one does nothing here and reports success (S_OK) as the caller expects.
using System;

namespace Shell
{
    public static class Win32
    {
        public static int SetWindowTheme(IntPtr hWnd, string pszSubAppName, string pszSubIdList)
        {
            return 0;
        }
    }
}
