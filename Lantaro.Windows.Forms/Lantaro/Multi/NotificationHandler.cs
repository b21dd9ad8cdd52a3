using System;
using Lantaro.Windows.Forms;

namespace Lantaro.Multi
{
	/// <summary>
	/// Hands a notification of the HTML control to its client: the message pump raises it with
	/// the data read off the notification, and HTMLViewer raises HotSpotClick with it.
	/// </summary>
	public delegate void NotificationHandler(ref HTMLData Data);
}
