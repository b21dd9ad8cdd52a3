/*
 * Message window for the design-mode hook, with the same shape as the run-mode pump. It holds the
 * HTMLViewer, a notification event, display settings and a pointer-to-string reader.
 */
using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using Microsoft.WindowsCE.Forms;
using Lantaro.Multi;
using Win32;

namespace Lantaro.Windows.Forms
{
	/// <summary>
	/// This class encapsulates the hook when in design mode.
	/// </summary>
	internal class MessagePumpParent : MessageWindow
	{
        public event NotificationHandler NotifyClient;

        public IntPtr pWinProc;
        public IntPtr HtmlHwnd;
        public Boolean ShowImages;
        public Uri uri;
        public string baseUrl = "";
        /// <summary>
        /// Internal field rather than a setter, so code in the assembly can both read and set it.
        /// </summary>
        internal Boolean _bPocketPC2000;
        
        private HTMLViewer htmlControl;

        /// <summary>
        /// Specifies the constructor.
        /// </summary>
        /// <param name="rich">The HTMLViewer control to reference.</param>
		public MessagePumpParent(HTMLViewer rich)
        {
            htmlControl = rich;
            ShowImages = true;
            _bPocketPC2000 = false;
		}

		
        /// <summary>
        /// Tries a UTF-16 read first. If converting as narrow text yields a longer count, the text
        /// is rebuilt in a buffer of that size.
        /// </summary>
        private System.String ReadString(IntPtr pStr)
        {
            System.String sb = "";
            try
            {
              sb = Marshal.PtrToStringUni(pStr);
              System.Text.StringBuilder buffer;
              Int32 mb2wcLength = HTMLView.MultiByteToWideChar(0, 0, pStr, -1, null, 0);
              if (mb2wcLength > sb.Length)
              {
                buffer = new System.Text.StringBuilder(mb2wcLength);
                HTMLView.MultiByteToWideChar(0, 
                    0, pStr, -1, buffer, mb2wcLength);
                sb = buffer.ToString();
              }
            }
            catch 
            {
                // Any failure falls back to the text read so far, or an empty string.
                return sb;
            }
            return sb;
        }
    }
}
