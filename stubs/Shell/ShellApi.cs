// Stand-in for shell32's SHGetFileInfo as the file dialog calls it: only icons are asked for.
// It hands back a plain folder icon (attribute 16, FILE_ATTRIBUTE_DIRECTORY) or a plain file icon,
// small (16) or large (32), drawn here; there is no system icon cache to ask.
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace Shell
{
    public static class ShellApi
    {
        [StructLayout(LayoutKind.Sequential)]
        public struct SHFILEINFO
        {
            public IntPtr hIcon;
            public int iIcon;
            public uint dwAttributes;
        }

        [Flags]
        public enum SHGFI : uint
        {
            SHGFI_ICON = 0x100,
            SHGFI_SMALLICON = 0x1,
            SHGFI_USEFILEATTRIBUTES = 0x10
        }

        const uint FILE_ATTRIBUTE_DIRECTORY = 16;

        public static IntPtr SHGetFileInfo(string pszPath, uint dwFileAttributes, ref SHFILEINFO psfi, uint cbFileInfo, uint uFlags)
        {
            if ((uFlags & (uint)SHGFI.SHGFI_ICON) == 0) return IntPtr.Zero;
            int size = (uFlags & (uint)SHGFI.SHGFI_SMALLICON) != 0 ? 16 : 32;
            bool folder = (dwFileAttributes & FILE_ATTRIBUTE_DIRECTORY) != 0;
            using (Bitmap bitmap = new Bitmap(size, size))
            using (Graphics g = Graphics.FromImage(bitmap))
            {
                // A folder is a yellow tab and body, a file a white sheet, each with a dark outline.
                int m = size / 8;
                Rectangle body = folder ? new Rectangle(m, 3 * m, size - 2 * m - 1, size - 4 * m - 1)
                                        : new Rectangle(2 * m, m, size - 4 * m - 1, size - 2 * m - 1);
                Brush fill = folder ? Brushes.Goldenrod : Brushes.White;
                if (folder) g.FillRectangle(fill, m, 2 * m, size / 2 - m, m + 1);
                g.FillRectangle(fill, body);
                g.DrawRectangle(Pens.DimGray, body);
                psfi.hIcon = bitmap.GetHicon();
            }
            psfi.iIcon = folder ? 0 : 1;
            psfi.dwAttributes = dwFileAttributes;
            return (IntPtr)1;
        }
    }
}
