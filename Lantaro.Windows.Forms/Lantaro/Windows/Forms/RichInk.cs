// A plain stand-in for the Pocket PC's rich-ink note editor (the device's RichInk control): here a
// Windows Forms RichTextBox edits the note as rich text. Ink, pen, page and voice-bar settings
// are kept as set; there is no ink layer to apply them to. Mono's RichTextBox draws no
// ZoomFactor and keeps font sizes in whole points, so the zoom is shown by giving each size the
// user set a size of its own in the box; the file and SelectionFont keep the sizes the user set.
// Mono's own undo is faulty, so the editor keeps its own history of the note.
using System;
using System.Collections.Generic;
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
		// Each size the box shows at this zoom (in half points, as RTF's \fs) and the size it stands for.
		private readonly Dictionary<int, int> shown = new Dictionary<int, int>();
		// The notes before each edit that Undo takes back, and after each that Redo puts back.
		private readonly Stack<string> undo = new Stack<string>(), redo = new Stack<string>();
		// The note as the last edit left it, as RTF and as text; where the run of typing that is
		// one edit goes on, or -1; set while the control itself puts text in the box.
		private string state = "", text = "";
		private int typedTo = -1;
		private bool quiet;

		public RichInk()
		{
			box.Dock = DockStyle.Fill;
			box.AcceptsTab = true;
			box.TextChanged += new EventHandler(BoxTextChanged);
			Controls.Add(box);
		}

		#region Properties

		public RichInkZoomLevel ZoomLevel
		{
			get { return zoomLevel; }
			set
			{
				if (value == zoomLevel) return;
				string rtf = NoteRtf();
				zoomLevel = value;
				PutRtf(rtf);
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
			set { Edit(delegate { box.SelectionColor = value; }); }
		}

		public Font SelectionFont
		{
			get
			{
				Font font = box.SelectionFont;
				return font == null ? null : new Font(font.FontFamily, Unshow(HalfPoints(font)) / 2f, font.Style);
			}
			set { Edit(delegate { box.SelectionFont = new Font(value.FontFamily, Show(HalfPoints(value)) / 2f, value.Style); }); }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Loads the note as RTF, with a history of its own; a file that is not RTF comes in as plain text.
		/// </summary>
		public void LoadFile(string path, RichInkStreamType type)
		{
			string note = File.ReadAllText(path);
			if (note.StartsWith(@"{\rtf"))
				PutRtf(note);
			else
			{
				quiet = true;
				box.Select(0, 0);
				box.Text = note;
				quiet = false;
			}
			undo.Clear();
			redo.Clear();
			Keep();
		}

		/// <summary>
		/// Saves the note as RTF.
		/// </summary>
		public void SaveFile(string path, RichInkStreamType type)
		{
			File.WriteAllText(path, NoteRtf());
		}

		public void Clear()
		{
			Edit(delegate { box.Select(0, 0); box.Clear(); });
		}

		/// <summary>
		/// Takes back the last edit of the note.
		/// </summary>
		public void Undo()
		{
			Step(undo, redo);
		}

		/// <summary>
		/// Puts back the last edit Undo took back.
		/// </summary>
		public void Redo()
		{
			Step(redo, undo);
		}

		public void Cut()
		{
			Edit(delegate { box.Cut(); });
		}

		public void Copy()
		{
			box.Copy();
		}

		public void Paste()
		{
			Edit(delegate { box.Paste(); });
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
		/// A change the user made in the box is an edit of its own, unless it is one more
		/// character typed where the last went: a run of typing is one edit, and a new line
		/// starts the next.
		/// </summary>
		private void BoxTextChanged(object sender, EventArgs e)
		{
			if (quiet) return;
			string now = box.Text;
			int at = box.SelectionStart;
			bool typed = at > 0 && at <= now.Length && now.Length == text.Length + 1 && string.CompareOrdinal(now.Remove(at - 1, 1), text) == 0;
			if (!typed || at - 1 != typedTo || now[at - 1] == '\n')
			{
				undo.Push(state);
				redo.Clear();
			}
			Keep();
			typedTo = typed ? at : -1;
		}

		/// <summary>
		/// Makes a change to the note as one edit; a change that changes nothing is none.
		/// </summary>
		private void Edit(MethodInvoker change)
		{
			string before = state;
			quiet = true;
			try { change(); }
			finally { quiet = false; }
			Keep();
			if (state == before) return;
			undo.Push(before);
			redo.Clear();
		}

		private void Step(Stack<string> from, Stack<string> to)
		{
			if (from.Count == 0) return;
			to.Push(state);
			PutRtf(from.Pop());
			Keep();
		}

		/// <summary>
		/// Takes the note as it now stands as the state the next edit starts from.
		/// </summary>
		private void Keep()
		{
			state = NoteRtf();
			text = box.Text;
			typedTo = -1;
		}

		/// <summary>
		/// Puts the note's RTF in the box, each size shown at the zoom, with the font new text
		/// takes. The font goes first: setting it sets the font of all the text. The last \par is
		/// the end of the last paragraph, not a line of its own.
		/// </summary>
		private void PutRtf(string rtf)
		{
			int start = box.SelectionStart;
			shown.Clear();
			quiet = true;
			box.Select(0, 0);
			box.Font = new Font(Font.FontFamily, Show(HalfPoints(Font)) / 2f, Font.Style);
			box.Rtf = Regex.Replace(Sizes(rtf, Show), @"\\par[\s\0]*\}[\s\0]*$", "}");
			box.Select(Math.Min(start, box.TextLength), 0);
			quiet = false;
		}

		/// <summary>
		/// The note in the box as RTF, with the sizes the user set.
		/// </summary>
		private string NoteRtf()
		{
			return Sizes(box.Rtf, Unshow);
		}

		/// <summary>
		/// The RTF with each font size (\fs, in half points) given by size.
		/// </summary>
		private static string Sizes(string rtf, Func<int, int> size)
		{
			return Regex.Replace(rtf, @"\\fs(\d+)", delegate(Match m) { return @"\fs" + size(int.Parse(m.Groups[1].Value)); });
		}

		private static int HalfPoints(Font font)
		{
			return (int)Math.Round(font.Size * 2);
		}

		/// <summary>
		/// The size the box shows for a size of the note at this zoom: the nearest whole point,
		/// or the next one no other size of the note is shown at.
		/// </summary>
		private int Show(int size)
		{
			if (zoomLevel == RichInkZoomLevel.Normal) return size;
			int at = 2 * Math.Max(1, (int)Math.Round(size * (int)zoomLevel / 200.0, MidpointRounding.AwayFromZero)), known;
			while (shown.TryGetValue(at, out known) && known != size) at += 2;
			shown[at] = size;
			return at;
		}

		/// <summary>
		/// The size of the note a size the box shows stands for.
		/// </summary>
		private int Unshow(int at)
		{
			int size;
			return shown.TryGetValue(at, out size) ? size : (int)Math.Round(at * 100.0 / (int)zoomLevel);
		}
	}
}
