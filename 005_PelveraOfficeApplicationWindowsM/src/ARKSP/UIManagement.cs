using System;
using System.Runtime.InteropServices;

namespace Pelvera.ARKSP
{
    public static class UIManagement
    {
        [DllImport("user32.dll", EntryPoint = "LockWindowUpdate")]
        private static extern bool NativeLockWindowUpdate(IntPtr hWndLock);

        /// <summary>
        /// Holds off redrawing of the window until it is called again with IntPtr.Zero. Only
        /// Windows has user32; elsewhere the window simply keeps redrawing.
        /// </summary>
        public static bool LockWindowUpdate(IntPtr hWndLock)
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
                return true;
            return NativeLockWindowUpdate(hWndLock);
        }
    }
}
