using System.ComponentModel;
using System.Runtime.InteropServices;
namespace Zenvitor.WinAPI
{
    /// <summary>
    /// The last Win32 error of the calling thread and its message text.
    /// </summary>
    public static class Win32
    {
        public static int GetLastErrorCode()
        {
            return Marshal.GetLastWin32Error();
        }

        public static string GetMessage(int code)
        {
            return new Win32Exception(code).Message;
        }
    }
}
