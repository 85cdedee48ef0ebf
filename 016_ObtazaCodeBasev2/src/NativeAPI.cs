using System;
using System.Runtime.InteropServices;

namespace Obtaza.CodeBase.v2
{
    public class NativeAPI
    {
        /// <summary>
        /// Retrieves information about an object in the file system, such as a file, folder, directory, or drive root.
        /// </summary>
        /// <param name="pszPath">A pointer to a null-terminated string of maximum length MAX_PATH that contains the path and file name. Both absolute and relative paths are valid.</param>
        /// <param name="dwFileAttributes">A combination of file attribute flags. If uFlags does not include the SHGFI_USEFILEATTRIBUTES flag, this parameter is ignored.</param>
        /// <param name="psfi">A pointer to a SHFILEINFO structure to receive the file information.</param>
        /// <param name="cbSizeFileInfo">The size, in bytes, of the SHFILEINFO structure pointed to by the psfi parameter.</param>
        /// <param name="uFlags">The flags that specify the file information to retrieve.</param>
        [DllImport("shell32.dll", EntryPoint = "SHGetFileInfo")]
        public static extern IntPtr SHGetFileInfo(
            string pszPath,
            uint dwFileAttributes,
            ref SHFILEINFO psfi,
            uint cbSizeFileInfo,
            uint uFlags);

        /// <summary>
        /// With SHGFI_USEFILEATTRIBUTES the shell reads no file and answers from the path's
        /// extension and the passed attributes, so the path need not exist.
        /// </summary>
        public static SHFILEINFO GetFileShellInfo(string filePath)
        {
            SHFILEINFO shinfo = new SHFILEINFO();
            // Only consulted because of SHGFI_USEFILEATTRIBUTES; it makes the path count as a
            // plain file, not a folder.
            uint dwFileAttributes = FILE_ATTRIBUTE.FILE_ATTRIBUTE_NORMAL;
            uint uFlags = SHGFI.SHGFI_USEFILEATTRIBUTES | SHGFI.SHGFI_TYPENAME;

            // Marshal.SizeOf gives the unmanaged size of the struct, which the shell uses to check
            // the buffer.
            SHGetFileInfo(filePath, dwFileAttributes, ref shinfo, (uint)Marshal.SizeOf(shinfo), uFlags);

            return shinfo;
        }

        /// <summary>
        /// "Unknown" comes back only when the native call throws; otherwise the shell's text is
        /// returned.
        /// </summary>
        public static string GetFileTypeDescription(string filePath)
        {
            try
            {
                SHFILEINFO shinfo = GetFileShellInfo(filePath);
                return shinfo.szTypeName;
            }
            catch (Exception) { }

            return "Unknown";
        }

        public static class FILE_ATTRIBUTE
        {
            public const uint FILE_ATTRIBUTE_NORMAL = 0x80;
        }

        public struct SHFILEINFO
        {
            public IntPtr hIcon;
            public int iIcon;
            public uint dwAttributes;
            /// <summary>
            /// 260 and 80 match the fixed native buffers; other sizes would shift the struct
            /// layout.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)] public string szDisplayName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)] public string szTypeName;
        };

        public static class SHGFI
        {
            public const uint SHGFI_TYPENAME = 0x000000400;
            public const uint SHGFI_USEFILEATTRIBUTES = 0x000000010;     // use passed dwFileAttribute, Instead Of Getting Attributes From The File Or Folder
        }
    }
}
