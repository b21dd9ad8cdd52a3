// A plain stand-in for the Pocket PC's rich-ink note editor (the device's RichInk control): here a
// Windows Forms RichTextBox edits the note as rich text. Ink, pen, page and voice-bar settings
// are kept as set; there is no ink layer to apply them to. Mono's RichTextBox draws no
// ZoomFactor, so the zoom is shown by scaling the font sizes in the box; the file and
// SelectionFont keep the sizes at 100%.
using System;
using System.Drawing;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Lantaro.Windows.Forms
{
	/// <summary>
	/// How a note is streamed. The program names its notes *.rtf, so each of these reads and
	/// writes RTF.
	/// </summary>
	public enum RichInkStreamType
	{
		rsRTF,
		Rtf,
		PocketWordText
	}

	/// <summary>
	/// The zoom of the view, each the percentage it shows at.
	/// </summary>
	public enum RichInkZoomLevel
	{
		Small = 75,
		Normal = 100,
		Medium = 125,
		Large = 150,
		Level_100 = Normal
	}

	public enum RichInkLayer
	{
		DrawingLayer
	}

	public enum RichInkPageStyle
	{
		Emphasized
	}

	public enum RichInkPenMode
	{
		Draw
	}

	public enum RichInkViewMode
	{
		PageLayout
	}

	public enum VoiceBarPositions
	{
		Top
	}

	public enum RichInkWrapMode
	{
		WordWrap
	}

	/// <summary>
	/// The note editor.
	/// </summary>
	public class RichInk : Control
	{
		private readonly RichTextBox box = new RichTextBox();
		private RichInkZoomLevel zoomLevel = RichInkZoomLevel.Normal;
		private RichInkWrapMode wrapMode = RichInkWrapMode.WordWrap;

		public RichInk()
		{
			box.Dock = DockStyle.Fill;
			box.AcceptsTab = true;
			Controls.Add(box);
		}

		#region Properties

		public RichInkZoomLevel ZoomLevel
		{
			get { return zoomLevel; }
			set
			{
				if (value == zoomLevel) return;
				int from = (int)zoomLevel;
				zoomLevel = value;
				PutRtf(box.Rtf, from);
			}
		}

		public RichInkWrapMode WrapMode
		{
			get { return wrapMode; }
			set { wrapMode = value; box.WordWrap = value == RichInkWrapMode.WordWrap; }
		}

		public RichInkLayer InkLayer { get; set; }

		public RichInkPageStyle PageStyle { get; set; }

		public RichInkPenMode PenMode { get; set; }

		public RichInkViewMode ViewMode { get; set; }

		public VoiceBarPositions VoiceBarPosition { get; set; }

		public bool VoiceBarVisible { get; set; }

		public string SelectedText
		{
			get { return box.SelectedText; }
		}

		public Color SelectionColor
		{
			get { return box.SelectionColor; }
			set { box.SelectionColor = value; }
		}

		public Font SelectionFont
		{
			get
			{
				Font font = box.SelectionFont;
				return font == null ? null : new Font(font.FontFamily, font.Size * 100f / (int)zoomLevel, font.Style);
			}
			set { box.SelectionFont = new Font(value.FontFamily, value.Size * (int)zoomLevel / 100f, value.Style); }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Loads the note as RTF; a file that is not RTF comes in as plain text.
		/// </summary>
		public void LoadFile(string path, RichInkStreamType type)
		{
			string text = File.ReadAllText(path);
			if (text.StartsWith(@"{\rtf"))
				PutRtf(text, 100);
			else
			{
				box.Select(0, 0);
				box.Text = text;
			}
		}

		/// <summary>
		/// Saves the note as RTF.
		/// </summary>
		public void SaveFile(string path, RichInkStreamType type)
		{
			File.WriteAllText(path, Rescale(box.Rtf, (int)zoomLevel, 100));
		}

		public void Clear()
		{
			box.Select(0, 0);
			box.Clear();
		}

		public void Undo()
		{
			box.Undo();
		}

		public void Redo()
		{
			box.Redo();
		}

		public void Cut()
		{
			box.Cut();
		}

		public void Copy()
		{
			box.Copy();
		}

		public void Paste()
		{
			box.Paste();
		}

		public void SelectAll()
		{
			box.SelectAll();
		}

		#endregion

		protected override void OnContextMenuChanged(EventArgs e)
		{
			base.OnContextMenuChanged(e);
			box.ContextMenu = ContextMenu;
		}

		/// <summary>
		/// Puts the RTF, its sizes at zoom from, in the box at the zoom, with the font new text
		/// takes. The font goes first: setting it sets the font of all the text. The last \par is
		/// the end of the last paragraph, not a line of its own.
		/// </summary>
		private void PutRtf(string rtf, int from)
		{
			int start = box.SelectionStart;
			box.Select(0, 0);
			box.Font = new Font(Font.FontFamily, Font.Size * (int)zoomLevel / 100f, Font.Style);
			box.Rtf = Regex.Replace(Rescale(rtf, from, (int)zoomLevel), @"\\par[\s\0]*\}[\s\0]*$", "}");
			box.Select(Math.Min(start, box.TextLength), 0);
		}

		/// <summary>
		/// Takes the font sizes (\fs, in half points) of the RTF from one zoom to another.
		/// </summary>
		private static string Rescale(string rtf, int from, int to)
		{
			if (from == to) return rtf;
			return Regex.Replace(rtf, @"\\fs(\d+)", delegate(Match m)
			{
				int size = int.Parse(m.Groups[1].Value);
				int near = (int)Math.Round(size * 100.0 / from), x = near;
				// Sizes next to each other may come to the same size at a zoom below 100%: the
				// whole point size (an even count of half points) is taken back.
				for (int c = near - 1; c <= near + 1; c++)
					if (c % 2 == 0 && Scale(c, from) == size) x = c;
				return @"\fs" + Scale(x, to);
			});
		}

		private static int Scale(int size, int percent)
		{
			return Math.Max(1, (int)Math.Round(size * percent / 100.0, MidpointRounding.AwayFromZero));
		}
	}
}
