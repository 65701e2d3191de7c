// Stand-in for the host program's text comparison view: two editor panes side by side, differences not marked.
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Paratext.Base.ScriptureEditor;
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;

namespace Paratext.Base.UsfmDiff
{
	/// <summary>
	/// Shows an older and a newer text of a passage side by side (or the newer alone), each in a pane of the
	/// Scripture editor stand-in. The host's comparison engine is not rebuilt: the differences are not marked;
	/// going to the first difference selects where the two texts first differ.
	/// </summary>
	public class ScrDiffControl : UserControl
	{
		private readonly SplitContainer split = new SplitContainer { Dock = DockStyle.Fill };
		private readonly ScrDiffUsfmSinglePaneControl leftPane = new ScrDiffUsfmSinglePaneControl { Dock = DockStyle.Fill };
		private readonly ScrDiffUsfmSinglePaneControl rightPane = new ScrDiffUsfmSinglePaneControl { Dock = DockStyle.Fill };
		private double splitterProportion = 0.5;
		private double zoom = 1;
		private string leftUsfm = "";
		private string rightUsfm = "";

		public ScrDiffControl()
		{
			split.Panel1.Controls.Add(leftPane);
			split.Panel2.Controls.Add(rightPane);
			Controls.Add(split);
			split.SizeChanged += (s, e) => ApplySplitterProportion();
		}

		/// <summary>Whether changes typed into the newer text are saved without asking.</summary>
		[DefaultValue(false)]
		public bool AutoSaveChanges { get; set; }

		/// <summary>The share of the width the older text gets.</summary>
		public double SplitterProportion
		{
			get => splitterProportion;
			set
			{
				splitterProportion = value;
				ApplySplitterProportion();
			}
		}

		public double Zoom
		{
			get => zoom;
			set
			{
				zoom = value;
				leftPane.HtmlEditor.Zoom = rightPane.HtmlEditor.Zoom = value;
			}
		}

		/// <summary>Shows the passage of the reference from the two sources.</summary>
		/// <param name="getAdditions">study-Bible additions of the verses (not laid over the texts by this stand-in)</param>
		/// <param name="mySettingsOverride">the view the texts are shown in</param>
		public void Setup(ScrText scrText, IGetText olderText, IGetText newerText, IGetAdditions getAdditions, VerseRef verseRef,
			bool showHistory, bool isTwoPane, bool hidePopup, ScriptureView mySettingsOverride, bool suppressChangesInCommentCounts,
			bool showFootnotesAndLinks, bool useRelativeSplitterDistance)
		{
			var view = mySettingsOverride ?? new DiffViewSource().GetViewByName(isTwoPane, DiffChangeStyle.BlueGray);
			var showNotes = showFootnotesAndLinks ? ShowNotes.All : ShowNotes.None;
			leftUsfm = olderText.GetText(verseRef, true, false) ?? "";
			rightUsfm = newerText.GetText(verseRef, true, false) ?? "";
			var baseReference = new VerseRef(verseRef.BookNum, verseRef.ChapterNum, 0, scrText.Settings.Versification);
			foreach (var pane in new[] { leftPane, rightPane })
			{
				pane.Setup(scrText, view, null, showNotes);
				pane.BaseReference = baseReference;
			}
			leftPane.Usfm = leftUsfm;
			rightPane.Usfm = rightUsfm;
			split.Panel1Collapsed = !isTwoPane;
			ApplySplitterProportion();
		}

		/// <summary>Selects, in the newer text, where it first differs from the older.</summary>
		public void GotoFirstDiff()
		{
			int index = 0;
			while (index < leftUsfm.Length && index < rightUsfm.Length && leftUsfm[index] == rightUsfm[index])
				index++;
			if (index == leftUsfm.Length && index == rightUsfm.Length)
				return;
			rightPane.Perform(() => rightPane.SelectUsfmRange(index, 0));
		}

		private void ApplySplitterProportion()
		{
			if (split.Panel1Collapsed || split.Width <= split.Panel1MinSize + split.Panel2MinSize)
				return;
			split.SplitterDistance = Math.Max(split.Panel1MinSize,
				Math.Min(split.Width - split.Panel2MinSize - split.SplitterWidth, (int)(split.Width * splitterProportion)));
		}
	}

	/// <summary>A split button that stays pressed (checked) after a click on its button part, until the next click.</summary>
	public class ToolStripSplitButtonCheckable : ToolStripSplitButton
	{
		private bool isChecked;

		public ToolStripSplitButtonCheckable()
		{
			ButtonClick += (s, e) => Checked = !Checked;
		}

		[DefaultValue(false)]
		public bool Checked
		{
			get => isChecked;
			set
			{
				if (isChecked == value)
					return;
				isChecked = value;
				ToolTipText = isChecked ? ToolTipTextChecked : ToolTipTextUnchecked;
				Invalidate();
				CheckedChanged?.Invoke(this, EventArgs.Empty);
			}
		}

		public string ToolTipTextChecked { get; set; }

		public string ToolTipTextUnchecked
		{
			get => toolTipTextUnchecked;
			set
			{
				toolTipTextUnchecked = value;
				if (!isChecked)
					ToolTipText = value;
			}
		}
		private string toolTipTextUnchecked;

		public event EventHandler CheckedChanged;

		protected override void OnPaint(PaintEventArgs e)
		{
			if (isChecked)
				e.Graphics.FillRectangle(System.Drawing.SystemBrushes.ControlLight, ButtonBounds);
			base.OnPaint(e);
		}
	}

	/// <summary>Offers the ways changes can be shown (one item a style) in the drop-downs given, and keeps the chosen one.</summary>
	public class DiffStyleChoiceHelper : IDisposable
	{
		private readonly ToolStripDropDownItem[] dropDowns;
		private DiffChangeStyle diffStyle;

		public DiffStyleChoiceHelper(ToolStripDropDownItem menu, ToolStripDropDownItem dropDown, ToolStripDropDownItem otherDropDown, DiffChangeStyle diffStyle)
		{
			this.diffStyle = diffStyle;
			dropDowns = new[] { menu, dropDown, otherDropDown };
			foreach (var item in dropDowns)
			{
				if (item == null)
					continue;
				foreach (DiffChangeStyle style in Enum.GetValues(typeof(DiffChangeStyle)))
				{
					var styleItem = new ToolStripMenuItem(NameForStyle(style)) { Tag = style, Checked = style == diffStyle };
					styleItem.Click += (s, e) => DiffStyle = (DiffChangeStyle)((ToolStripItem)s).Tag;
					item.DropDownItems.Add(styleItem);
				}
			}
		}

		public DiffChangeStyle DiffStyle
		{
			get => diffStyle;
			set
			{
				if (diffStyle == value)
					return;
				diffStyle = value;
				foreach (var item in dropDowns)
				{
					foreach (var styleItem in item?.DropDownItems.OfType<ToolStripMenuItem>() ?? Enumerable.Empty<ToolStripMenuItem>())
						styleItem.Checked = Equals(styleItem.Tag, value);
				}
				DiffStyleChanged?.Invoke(value);
			}
		}

		public event Action<DiffChangeStyle> DiffStyleChanged;

		/// <summary>The style's name as the user reads it.</summary>
		public static string NameForStyle(DiffChangeStyle style)
		{
			switch (style)
			{
				case DiffChangeStyle.RedGreen: return NetLoc.Localizer.Str("Red/Green");
				case DiffChangeStyle.UnderlineStrikeThrough: return NetLoc.Localizer.Str("Underline/Strikethrough");
				case DiffChangeStyle.Underlinesuperscript: return NetLoc.Localizer.Str("Underline/Superscript");
				default: return NetLoc.Localizer.Str("Blue/Gray");
			}
		}

		public void Dispose()
		{
			foreach (var item in dropDowns)
			{
				foreach (var styleItem in item?.DropDownItems.OfType<ToolStripMenuItem>().Where(i => i.Tag is DiffChangeStyle).ToList() ?? new System.Collections.Generic.List<ToolStripMenuItem>())
				{
					item.DropDownItems.Remove(styleItem);
					styleItem.Dispose();
				}
			}
		}
	}
}
