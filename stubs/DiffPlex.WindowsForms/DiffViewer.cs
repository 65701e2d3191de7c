// Stand-in for DiffPlex's WinForms diff viewer (DiffPlex.WindowsForms.Controls.DiffViewer), which
// no registry serves: a plain WinForms control showing the old and new text side by side (or
// inline), with the line diff computed by the served DiffPlex core.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DiffPlex.DiffBuilder;
using DiffPlex.DiffBuilder.Model;

namespace DiffPlex.WindowsForms.Controls
{
	public class DiffViewer : UserControl
	{
		private readonly SplitContainer split = new SplitContainer { Dock = DockStyle.Fill };
		private readonly RichTextBox oldBox = NewBox();
		private readonly RichTextBox newBox = NewBox();
		private readonly Label oldHeader = new Label { Dock = DockStyle.Top, Height = 18 };
		private readonly Label newHeader = new Label { Dock = DockStyle.Top, Height = 18 };
		private string oldText = "";
		private string newText = "";
		private bool isSideBySide = true;

		public DiffViewer()
		{
			split.Panel1.Controls.Add(oldBox);
			split.Panel1.Controls.Add(oldHeader);
			split.Panel2.Controls.Add(newBox);
			split.Panel2.Controls.Add(newHeader);
			Controls.Add(split);
		}

		public string OldText { get => oldText; set { oldText = value ?? ""; Render(); } }
		public string NewText { get => newText; set { newText = value ?? ""; Render(); } }
		public string OldTextHeader { get => oldHeader.Text; set => oldHeader.Text = value; }
		public string NewTextHeader { get => newHeader.Text; set => newHeader.Text = value; }
		public bool IsSideBySide { get => isSideBySide; set { isSideBySide = value; Render(); } }
		public bool IgnoreWhiteSpace { get; set; }
		public bool IgnoreCase { get; set; }
		public bool IgnoreUnchanged { get; set; }
		public int LinesContext { get; set; }

		public Color InsertedBackColor { get; set; } = Color.LightGreen;
		public Color InsertedForeColor { get; set; } = Color.Black;
		public Color DeletedBackColor { get; set; } = Color.LightPink;
		public Color DeletedForeColor { get; set; } = Color.Black;
		public Color UnchangedBackColor { get; set; } = Color.White;
		public Color UnchangedForeColor { get; set; } = Color.Black;
		public Color ImaginaryBackColor { get; set; } = Color.LightGray;
		public Color ChangeTypeForeColor { get; set; }
		public Color LineNumberForeColor { get; set; }
		public Color BorderColor { get; set; }
		public Color HeaderBackColor { get => oldHeader.BackColor; set => oldHeader.BackColor = newHeader.BackColor = value; }
		public Color HeaderForeColor { get => oldHeader.ForeColor; set => oldHeader.ForeColor = newHeader.ForeColor = value; }
		public double HeaderHeight { get; set; }
		public Color SplitterBackColor { get => split.BackColor; set => split.BackColor = value; }
		public Color SplitterBorderColor { get; set; }
		public Padding SplitterBorderWidth { get; set; }
		public double SplitterWidth { get => split.SplitterWidth; set => split.SplitterWidth = (int)value; }

		public string FontFamilyNames { get; set; } = "Microsoft Sans Serif";
		public double FontSize { get; set; } = 9;
		public int FontWeight { get; set; } = 400;
		public bool IsFontItalic { get; set; }
		public System.Windows.FontStretch FontStretch { get; set; }

		public string CollapseUnchangedSectionsToggleTitle { get; set; }
		public string ContextLinesMenuItemsTitle { get; set; }
		public string InlineModeToggleTitle { get; set; }
		public string SideBySideModeToggleTitle { get; set; }

		private static RichTextBox NewBox() =>
			new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, WordWrap = false, BorderStyle = BorderStyle.None };

		/// <summary>Fills the panes from the diff of the two texts, line by line.</summary>
		private void Render()
		{
			var font = new Font(FontFamilyNames, (float)FontSize, (IsFontItalic ? FontStyle.Italic : 0) | (FontWeight >= 700 ? FontStyle.Bold : 0));
			oldBox.Font = newBox.Font = font;
			split.Panel2Collapsed = !isSideBySide;
			if (isSideBySide)
			{
				var model = SideBySideDiffBuilder.Diff(oldText, newText, IgnoreWhiteSpace, IgnoreCase);
				Fill(oldBox, model.OldText.Lines, true);
				Fill(newBox, model.NewText.Lines, false);
			}
			else
			{
				Fill(oldBox, InlineDiffBuilder.Diff(oldText, newText, IgnoreWhiteSpace, IgnoreCase).Lines, false);
			}
		}

		/// <summary>A modified line shows as deleted in the old pane and as inserted in the new one.</summary>
		private void Fill(RichTextBox box, List<DiffPiece> lines, bool oldPane)
		{
			box.Clear();
			foreach (var line in lines)
			{
				// In this stub IgnoreUnchanged drops every unchanged line and LinesContext is
				// never read, whereas DiffPlex's own viewer collapses unchanged runs but keeps
				// LinesContext lines of context around each change.
				if (IgnoreUnchanged && line.Type == ChangeType.Unchanged)
					continue;
				box.SelectionStart = box.TextLength;
				var type = line.Type == ChangeType.Modified ? (oldPane ? ChangeType.Deleted : ChangeType.Inserted) : line.Type;
				box.SelectionBackColor = BackColorOf(type);
				box.SelectionColor = ForeColorOf(type);
				box.AppendText((line.Text ?? "") + "\n");
			}
		}

		private Color BackColorOf(ChangeType type) =>
			type == ChangeType.Inserted ? InsertedBackColor :
			type == ChangeType.Deleted ? DeletedBackColor :
			type == ChangeType.Imaginary ? ImaginaryBackColor : UnchangedBackColor;

		private Color ForeColorOf(ChangeType type) =>
			type == ChangeType.Inserted ? InsertedForeColor :
			type == ChangeType.Deleted ? DeletedForeColor : UnchangedForeColor;
	}
}
