using System;
using System.Runtime.InteropServices;
using Microsoft.WindowsCE.Forms;

namespace Win32
{
    internal class MessageSubclass
    {
        internal const int GWL_WNDPROC = (-4);
        internal const int GWL_STYLE = (-16);
        internal const int GWL_EXSTYLE = (-20);
        internal const int GWL_USERDATA = (-21);
        internal const int GWL_ID = (-12);
        
        internal const int WM_APP = 0x8000;
        /// <summary>
        /// A private message number placed above WM_APP, so it cannot clash with system messages.
        /// </summary>
        internal const int WM_SUBCLASS = WM_APP+321;

        /// <summary>
        /// Layout shared with the native callback, which reads it through the window's user data.
        /// Field order must not change.
        /// </summary>
        internal struct DISPSUB
        {
            internal IntPtr hWndSource;
            internal IntPtr lpfnOldWndProc;
            internal IntPtr hWndTarget;
        }

        [DllImport("Message.dll")]
        unsafe static internal extern int SubClass(IntPtr hWndSource, IntPtr hWndTarget);
        [DllImport("Message.dll")]
        unsafe static internal extern int UnSubClass(IntPtr hWndSource);
                
        [DllImport("Message.dll")]
        unsafe static internal extern int LoadImageDec(IntPtr hWnd, 
            string pcszFileName, 
            HTMLView.INLINEIMAGEINFO imgInfo);

        [DllImport("Message.dll")]
        unsafe static internal extern IntPtr GetCallBack();


        /// <summary>
        /// Sets the WinProc of the control source to the specified.
        /// </summary>
        /// <param name="hWndSource">Handle to the window.</param>
        /// <param name="hWndTarget">Handle to the window to receive the messages.</param>
        /// <returns></returns>
        internal static IntPtr SetHook(IntPtr hWndSource, 
            IntPtr hWndTarget)
        {
            // variables
            DISPSUB disp = new DISPSUB();

            IntPtr IntPtrGlobal;
            // The callback is fetched before the window procedure is swapped, so the swap installs
            // a known address.
            IntPtr callBack = GetCallBack();

            disp.hWndSource = hWndSource;
            disp.hWndTarget = hWndTarget;

            // remember the current window procedure
            disp.lpfnOldWndProc = User32.GetWindowLong(hWndSource, MessageSubclass.GWL_WNDPROC);

            // allocate memory for this structure
            IntPtrGlobal = User32.AllocHGlobal((IntPtr)Marshal.SizeOf(disp));

            // copy our object into allocated memory
            Marshal.StructureToPtr(disp, IntPtrGlobal, false);

            // associate window with DISPSUB
            User32.SetWindowLong(hWndSource, GWL_USERDATA, IntPtrGlobal);

            // dynamically subclass window by changing window procedure
            User32.SetWindowLong(hWndSource, MessageSubclass.GWL_WNDPROC, callBack);

            return callBack;
        }

        /// <summary>
        /// Reinstalls the callback without touching user data, so it relies on SetHook having run
        /// first for this window.
        /// </summary>
        internal static bool Start(IntPtr hWndSource)
        {
            User32.SetWindowLong(hWndSource, GWL_WNDPROC, GetCallBack());
            return true;
        }
    }
}
