/*
 * Declares the entry points of the native key library and the two types that key generation
 * marshals: a callback delegate, and a pair of window handles that is passed by reference and
 * handed back to that callback. All imports use default DllImport settings. Strings therefore go
 * out as ANSI text. The library loads on the first call, and a missing file raises
 * DllNotFoundException there, which diagnosis.DiagnoseKey catches.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Sydemex
{
    /// <summary>
    /// The progress parameters that kmtGenerateKeys hands back to its callback.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct ProgressParams
    {
        /// <summary>
        /// Sequential layout passes the fields in declared order, so swapping these two changes
        /// which handle the native side reads as the main window and which as the button.
        /// </summary>
        public IntPtr HandleMain;
        public IntPtr HandleButton;
    }

    /// <summary>
    /// Called by kmtGenerateKeys with the progress in percent; non-zero aborts the run.
    /// </summary>
    public delegate int PROGRESS(int nCount, ref ProgressParams lpParams);

    /// <summary>
    /// The key library, the DLL that the start page names PRODUCT_SYDEMEX_DLL.
    /// </summary>
    public static class kmt
    {
        private const string DLL = "Sydemex.dll";

        [DllImport(DLL)]
        public static extern int kmtGetFileVersion(string fileName, ref uint major, ref uint minor, ref uint build, ref uint revision);
        [DllImport(DLL)]
        public static extern int kmtGetVersionOfKey();
        [DllImport(DLL)]
        public static extern int kmtGetFormatOfTime();
        [DllImport(DLL)]
        public static extern int kmtGetCountNumber(int next);
        [DllImport(DLL)]
        public static extern int kmtGenerateKeys(int count, byte[] id, PROGRESS progress, ref ProgressParams lpParams);
        /// <summary>
        /// The native side writes into the builder's buffer, so its capacity must be large enough
        /// before the call.
        /// </summary>
        [DllImport(DLL)]
        public static extern int kmtGetKey(StringBuilder key);
        [DllImport(DLL)]
        public static extern int kmtPeekMessage(IntPtr hWnd);
        [DllImport(DLL)]
        public static extern int kmtCaptureButton(IntPtr hWndMain, IntPtr hWndButton);
        [DllImport(DLL)]
        public static extern int kmtMakeDirectory(string path);
        [DllImport(DLL)]
        public static extern int kmtPutIdentity(string path, string manufacture, string productName, int hardware, uint figures, ref uint magicCode);
        [DllImport(DLL)]
        public static extern int kmtMoveIdentity(string source, string destination, uint magicCode, string manufacture, string productName, string productKey);
        [DllImport(DLL)]
        public static extern int kmtDeleteFileAndDirectory(string path);
    }
}
