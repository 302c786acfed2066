/*
 * Binds three kernel32 private-profile functions through P/Invoke: reading an integer value,
 * reading a string value, and writing a string value under a section and key of an INI file.
 */
using System.Runtime.InteropServices;
using System.Text;
namespace Zenvitor.WinAPI
{
    /// <summary>
    /// Windows' private-profile (INI file) functions from kernel32.
    /// </summary>
    public static class Kernel32
    {
        /// <summary>
        /// SetLastError lets callers fetch the failure code afterwards with
        /// Marshal.GetLastWin32Error.
        /// </summary>
        [DllImport("kernel32", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern uint GetPrivateProfileInt(string section, string key, int defaultValue, string file);

        /// <summary>
        /// The value is copied into returnedString, limited by size, and the return value is the
        /// number of characters copied.
        /// </summary>
        [DllImport("kernel32", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern uint GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder returnedString, int size, string file);

        /// <summary>
        /// Marshals the 4-byte Win32 BOOL result to a .NET bool.
        /// </summary>
        [DllImport("kernel32", CharSet = CharSet.Auto, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        public static extern bool WritePrivateProfileString(string section, string key, string value, string file);
    }
}
