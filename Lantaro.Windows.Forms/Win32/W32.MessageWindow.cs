/*
 * Declares entry points in MessageWin.dll that route a source window's messages to a target
 * window, start and stop that routing, and load or fetch decoded images for a window by file name.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;

namespace Win32
{
    internal class MessageWin
    {
        [DllImport("MessageWin.dll")]
        unsafe static internal extern int SubClass(IntPtr hWndSource, IntPtr hWndTarget);
        [DllImport("MessageWin.dll")]
        unsafe static internal extern int Stop();
        [DllImport("MessageWin.dll")]
        unsafe static internal extern int Start();

        [DllImport("MessageWin.dll")]
        unsafe static internal extern int AddWindow(IntPtr hWndSource, IntPtr hWndTarget);

        /// <summary>
        /// The image-info structure is passed by value as declared here.
        /// </summary>
        [DllImport("MessageWin.dll")]
        unsafe static internal extern int LoadImageDec(IntPtr hWnd, String pcszFileName, HTMLView.INLINEIMAGEINFO imgInfo);
        [DllImport("MessageWin.dll")]
        unsafe static internal extern int GetImageDec(IntPtr hWnd, String pcszFileName);
    }
}
