// A plain stand-in for the device's HTML control. On a Pocket PC this viewer hosts the Windows CE
// HTML control (htmlview.dll) and hears its notifications through MessagePump; that renderer
// can't be had here. In its place the document is shown as plain, readable text in a read-only
// RichTextBox: tags dropped, entities decoded, paragraphs, line breaks, table cells and list
// items as new lines, table rows as paragraphs, head, title, style and script not shown. The
// place of each <a href> link and <a name> anchor is kept, so a click on a link's text raises
// HotSpotClick with its href and JumpToAnchor scrolls to an anchor.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Lantaro.Multi;

namespace Lantaro.Windows.Forms
{
	/// <summary>
	/// The text sizes, smallest to largest: the integers 0 to 4 the program keeps in
	/// g_nHtmlTextSize. The other names are names of these sizes.
	/// </summary>
	public enum ZoomLevels
	{
		Smallest = 0,
		Smaller = 1,
		Medium = 2,
		Larger = 3,
		Largest = 4,
		Auto = Medium,
		Level3 = Larger,
		Level_100 = Medium,
		Normal = Medium,
		PctZoom100 = Medium,
		Percent150 = Largest,
		Zoom100 = Medium,
		ZoomMedium = Medium,
		x1 = Medium
	}

	/// <summary>
	/// What a hotspot notification carries. szTarget is the link's href exactly as written in the
	/// document.
	/// </summary>
	public struct HTMLData
	{
		public string szTarget;
	}

	/// <summary>
	/// Shows an HTML document (as plain text here) and raises HotSpotClick for a click on a link.
	/// </summary>
	public class HTMLViewer : Control
	{
		public event NotificationHandler HotSpotClick;

		private struct Mark
		{
			internal int Start, End;
			internal string Name;
		}

		// Text scale of each ZoomLevels size; Percent150 is the largest.
		private static readonly float[] Scales = { 0.75f, 0.875f, 1f, 1.25f, 1.5f };
		private static readonly Regex TagName = new Regex(@"^(/?)([A-Za-z][A-Za-z0-9]*)");
		private static readonly Regex Attribute = new Regex(@"([\w-]+)\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+))");

		private readonly RichTextBox box = new RichTextBox();
		private readonly List<Mark> links = new List<Mark>();
		private readonly List<Mark> anchors = new List<Mark>();
		private string plain = "";
		private Color linkColor = Color.Blue;
		private MessagePump pump;
		private ZoomLevels zoomLevel = ZoomLevels.Medium;
		private bool clearType = true, fitToWindow = true, hideScrollbar;

		// Parser state, used only inside SetText.
		private StringBuilder sb;
		private bool space;

		public HTMLViewer()
		{
			box.ReadOnly = true;
			box.DetectUrls = false;
			box.HideSelection = false;
			box.BackColor = SystemColors.Window;
			box.Dock = DockStyle.Fill;
			box.MouseUp += new MouseEventHandler(BoxMouseUp);
			box.MouseMove += new MouseEventHandler(BoxMouseMove);
			Controls.Add(box);
			ApplyScrollbars();
			ApplyFont();
		}

		#region Properties

		public ZoomLevels ZoomLevel
		{
			get { return zoomLevel; }
			set { zoomLevel = value; ApplyFont(); Render(); }
		}

		/// <summary>
		/// Kept as set: Windows Forms has no ClearType switch for a control.
		/// </summary>
		public bool ClearType
		{
			get { return clearType; }
			set { clearType = value; }
		}

		/// <summary>
		/// Wraps the text to the window's width, so there is no horizontal scrolling.
		/// </summary>
		public bool FitToWindow
		{
			get { return fitToWindow; }
			set { fitToWindow = value; box.WordWrap = value; ApplyScrollbars(); }
		}

		public bool HideScrollbar
		{
			get { return hideScrollbar; }
			set { hideScrollbar = value; ApplyScrollbars(); }
		}

		public BorderStyle ControlBorderStyle
		{
			get { return box.BorderStyle; }
			set { box.BorderStyle = value; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Shows the document in place of the last.
		/// </summary>
		public void SetText(string html)
		{
			Parse(html == null ? "" : html);
			Render();
		}

		public void Clear()
		{
			links.Clear();
			anchors.Clear();
			plain = "";
			box.Select(0, 0);
			box.Clear();
		}

		/// <summary>
		/// Scrolls the anchor of that name to the top of the view.
		/// </summary>
		public void JumpToAnchor(string name)
		{
			foreach (Mark m in anchors)
				if (m.Name == name)
				{
					ScrollToTop(m.Start);
					return;
				}
		}

		public void PageDown()
		{
			if (!box.IsHandleCreated) return;
			// The last line in view becomes the first.
			int i = box.GetCharIndexFromPosition(new Point(1, box.ClientSize.Height - 1));
			ScrollToTop(box.GetFirstCharIndexFromLine(box.GetLineFromCharIndex(i)));
		}

		public void PageUp()
		{
			if (!box.IsHandleCreated) return;
			// The first line in view becomes the last.
			int i = box.GetCharIndexFromPosition(new Point(1, 1));
			box.Select(0, 0);
			box.ScrollToCaret();
			box.Select(i, 0);
			box.ScrollToCaret();
		}

		public void SelectAll()
		{
			box.SelectAll();
		}

		/// <summary>
		/// Puts the selected text on the clipboard.
		/// </summary>
		public void CopySelection()
		{
			if (box.SelectionLength == 0) return;
			try
			{
				Clipboard.SetDataObject(box.SelectedText, true);
			}
			catch
			{
				// No clipboard to be had: nothing is copied.
			}
		}

		#endregion

		#region Events

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			// The hook that hears the HTML control's notifications on the device. A failure here
			// leaves the viewer working without it.
			if (pump != null) return;
			MessagePump created = null;
			try
			{
				created = new MessagePump(this);
				created.bPocketPC2000 = Helper.GetPPCPlatform() == PPCPlatform.PocketPC2000;
				created.NotifyClient += new NotificationHandler(Notify);
				pump = created;
			}
			catch
			{
				try { if (created != null) created.Dispose(); } catch { }
			}
		}

		protected override void OnHandleDestroyed(EventArgs e)
		{
			if (pump != null)
			{
				pump.NotifyClient -= new NotificationHandler(Notify);
				try { pump.Dispose(); } catch { }
				pump = null;
			}
			base.OnHandleDestroyed(e);
		}

		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged(e);
			ApplyFont();
			Render();
		}

		protected override void OnContextMenuChanged(EventArgs e)
		{
			base.OnContextMenuChanged(e);
			box.ContextMenu = ContextMenu;
		}

		private void Notify(ref HTMLData Data)
		{
			if (HotSpotClick != null) HotSpotClick(ref Data);
		}

		/// <summary>
		/// A click (a left button released with nothing selected) on a link's text raises
		/// HotSpotClick with the link's href.
		/// </summary>
		private void BoxMouseUp(object sender, MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Left || box.SelectionLength > 0) return;
			string target = LinkAt(e.Location);
			if (target == null) return;
			HTMLData data = new HTMLData();
			data.szTarget = target;
			Notify(ref data);
		}

		private void BoxMouseMove(object sender, MouseEventArgs e)
		{
			box.Cursor = LinkAt(e.Location) != null ? Cursors.Hand : Cursors.IBeam;
		}

		#endregion

		#region Implementation

		private string LinkAt(Point p)
		{
			if (links.Count == 0 || !box.IsHandleCreated) return null;
			int i = box.GetCharIndexFromPosition(p);
			// The character under the point is the one at the index given back or, as the box may
			// give the nearest caret place, the one before it. Past a line's end or below the text
			// there is none.
			for (int j = i; j >= i - 1 && j >= 0; j--)
			{
				if (j >= plain.Length || plain[j] == '\n') continue;
				Point c = box.GetPositionFromCharIndex(j);
				Size size = TextRenderer.MeasureText(plain.Substring(j, 1), box.Font, Size.Empty, TextFormatFlags.NoPadding);
				Point next = j + 1 < plain.Length ? box.GetPositionFromCharIndex(j + 1) : Point.Empty;
				int width = next.Y == c.Y && next.X > c.X ? next.X - c.X : size.Width;
				if (p.X < c.X || p.X >= c.X + width || p.Y < c.Y || p.Y >= c.Y + size.Height) continue;
				foreach (Mark m in links)
					if (j >= m.Start && j < m.End) return m.Name;
				return null;
			}
			return null;
		}

		private void ScrollToTop(int index)
		{
			// Scrolling to the end first, then back to the index, leaves the index on the top line.
			box.Select(box.TextLength, 0);
			box.ScrollToCaret();
			box.Select(Math.Min(index, box.TextLength), 0);
			box.ScrollToCaret();
		}

		private void ApplyScrollbars()
		{
			// Mono's box keeps the lines it wrapped before its scroll bar showed, their ends under
			// the bar, so a wrapped view has the bar from the start.
			box.ScrollBars = hideScrollbar ? RichTextBoxScrollBars.None
				: fitToWindow ? RichTextBoxScrollBars.ForcedVertical : RichTextBoxScrollBars.Both;
		}

		private void ApplyFont()
		{
			int n = Math.Max(0, Math.Min(Scales.Length - 1, (int)zoomLevel));
			box.Font = new Font(Font.FontFamily, Font.Size * Scales[n], Font.Style);
		}

		/// <summary>
		/// Puts the text in the box with the links coloured, in one piece of RTF: colouring link by
		/// link through the selection is slow on long chapters.
		/// </summary>
		private void Render()
		{
			StringBuilder rtf = new StringBuilder(plain.Length * 2 + 200);
			rtf.Append(@"{\rtf1\ansi\deff0{\fonttbl{\f0\fnil ").Append(box.Font.Name)
				.Append(@";}}{\colortbl ;\red").Append(linkColor.R).Append(@"\green").Append(linkColor.G)
				.Append(@"\blue").Append(linkColor.B).Append(@";}\f0\fs").Append((int)Math.Round(box.Font.SizeInPoints * 2)).Append(' ');
			int k = 0;
			bool inLink = false;
			for (int i = 0; i <= plain.Length; i++)
			{
				if (inLink && i == links[k].End) { rtf.Append(@"\cf0 "); inLink = false; k++; }
				if (!inLink && k < links.Count && i == links[k].Start) { rtf.Append(@"\cf1 "); inLink = true; }
				if (i == plain.Length) break;
				char c = plain[i];
				if (c == '\n') rtf.Append(@"\par ");
				else if (c == '\\' || c == '{' || c == '}') rtf.Append('\\').Append(c);
				else if (c > 127) rtf.Append(@"\u").Append((int)(short)c).Append('?');
				else rtf.Append(c);
			}
			rtf.Append('}');
			// A selection left over from the last document trips the box when its text goes.
			box.Select(0, 0);
			box.Rtf = rtf.ToString();
			if (box.Text != plain) box.Text = plain;
			box.Select(0, 0);
		}

		/// <summary>
		/// Turns the HTML into the plain text and the places of its links and anchors.
		/// </summary>
		private void Parse(string html)
		{
			links.Clear();
			anchors.Clear();
			linkColor = Color.Blue;
			sb = new StringBuilder();
			space = false;
			int pos = 0, linkStart = -1;
			string href = null;
			while (pos < html.Length)
			{
				int lt = html.IndexOf('<', pos);
				if (lt < 0) lt = html.Length;
				AppendText(WebUtility.HtmlDecode(html.Substring(pos, lt - pos)));
				if (lt == html.Length) break;
				if (string.CompareOrdinal(html, lt, "<!--", 0, 4) == 0)
				{
					int end = html.IndexOf("-->", lt + 4, StringComparison.Ordinal);
					pos = end < 0 ? html.Length : end + 3;
					continue;
				}
				int gt = TagEnd(html, lt);
				string tag = html.Substring(lt + 1, gt - lt - 1);
				Match m = TagName.Match(tag);
				if (!m.Success && !tag.StartsWith("!") && !tag.StartsWith("?"))
				{
					// Not a tag: a lone "<" is text.
					AppendText("<");
					pos = lt + 1;
					continue;
				}
				pos = Math.Min(gt + 1, html.Length);
				bool close = m.Groups[1].Length > 0;
				string name = m.Groups[2].Value.ToLowerInvariant();
				Dictionary<string, string> attributes = new Dictionary<string, string>();
				foreach (Match a in Attribute.Matches(tag))
					attributes[a.Groups[1].Value.ToLowerInvariant()] = a.Groups[2].Success ? a.Groups[2].Value
						: a.Groups[3].Success ? a.Groups[3].Value : a.Groups[4].Value;
				string value;
				switch (name)
				{
					case "head": case "title": case "style": case "script":
						// Not shown: skip to the closing tag.
						int skip = close ? -1 : html.IndexOf("</" + name, pos, StringComparison.OrdinalIgnoreCase);
						if (skip >= 0) pos = skip;
						break;
					case "body":
						if (!close && attributes.TryGetValue("link", out value))
							try { linkColor = ColorTranslator.FromHtml(value); } catch { }
						break;
					case "br":
						Break(0);
						break;
					case "p": case "table": case "tr": case "ul": case "ol": case "dl": case "blockquote": case "pre":
					case "h1": case "h2": case "h3": case "h4": case "h5": case "h6":
						Break(2);
						break;
					case "div": case "td": case "th": case "li": case "center": case "hr": case "dt": case "dd": case "caption":
						Break(1);
						if (name == "li" && !close) sb.Append("\u2022 ");
						break;
					case "sup":
						// Raised text, such as a Strong's number, stands apart from the word before it.
						if (!close) space = true;
						break;
					case "img":
						if (attributes.TryGetValue("alt", out value) && value.Length > 0)
							AppendText("[" + WebUtility.HtmlDecode(value) + "]");
						else if (linkStart >= 0)
							AppendText("[*]");
						break;
					case "a":
						if (linkStart >= 0 && sb.Length > linkStart)
							links.Add(new Mark { Start = linkStart, End = sb.Length, Name = href });
						linkStart = -1;
						if (close) break;
						FlushSpace();
						if (attributes.TryGetValue("name", out value))
							anchors.Add(new Mark { Start = sb.Length, End = sb.Length, Name = value });
						if (attributes.TryGetValue("href", out href))
							linkStart = sb.Length;
						break;
				}
			}
			if (linkStart >= 0 && sb.Length > linkStart)
				links.Add(new Mark { Start = linkStart, End = sb.Length, Name = href });
			plain = sb.ToString().TrimEnd();
			sb = null;
		}

		/// <summary>
		/// The index of the "&gt;" that ends the tag at lt, past quoted attribute values.
		/// </summary>
		private static int TagEnd(string html, int lt)
		{
			char quote = '\0';
			for (int i = lt + 1; i < html.Length; i++)
			{
				char c = html[i];
				if (quote != '\0') { if (c == quote) quote = '\0'; }
				else if (c == '"' || c == '\'') { if (html[i - 1] == '=' || char.IsWhiteSpace(html[i - 1])) quote = c; }
				else if (c == '>') return i;
			}
			return html.Length;
		}

		/// <summary>
		/// Appends decoded text, white space runs folded into one space as HTML does; a no-break
		/// space stays a space of its own, and other control characters are not shown.
		/// </summary>
		private void AppendText(string text)
		{
			foreach (char c in text)
			{
				if (c == ' ' || c == '\t' || c == '\r' || c == '\n' || c == '\f')
					space = true;
				else if (char.IsControl(c))
					continue;
				else
				{
					FlushSpace();
					sb.Append(c == '\u00A0' ? ' ' : c);
				}
			}
		}

		private void FlushSpace()
		{
			if (space && sb.Length > 0 && sb[sb.Length - 1] != '\n')
				sb.Append(' ');
			space = false;
		}

		/// <summary>
		/// Ends the line. Break(0) is a line break and always starts a new line; Break(1) and
		/// Break(2) end the line unless it is empty, and Break(2) leaves a blank line after it.
		/// </summary>
		private void Break(int lines)
		{
			space = false;
			if (lines == 0)
			{
				sb.Append('\n');
				return;
			}
			if (sb.Length == 0) return;
			int n = 0;
			while (n < sb.Length && sb[sb.Length - 1 - n] == '\n') n++;
			for (; n < lines; n++) sb.Append('\n');
		}

		#endregion
	}
}
