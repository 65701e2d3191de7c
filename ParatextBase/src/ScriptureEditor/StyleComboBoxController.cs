/*
 * Links a toolbar combo box to a scripture editor so that the box shows the style at the current
 * selection and applies whichever style the user picks. Setup builds the controller, and its
 * constructor hooks every handler. On drop-down, the list is rebuilt from the stylesheet for the
 * current selection. An editor selection change moves the displayed item, and a user pick applies
 * the style through StyleApplicator. The ignoreStyleChanges flag is raised whenever the code
 * itself changes the box, so those changes are not applied back to the text. Items are owner-drawn
 * as a marker column beside a name drawn in the style's font and colour.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;

namespace Paratext.Base.ScriptureEditor
{
	public class StyleComboBoxController
	{
		private readonly ToolStripComboBox styleComboBox;
		private readonly ScriptureEditorControl scriptureEditorControl;
		/// <summary>
		/// While true, SelectedIndexChanged returns at once. It is raised around every change the
		/// code makes to the items or the selection, so refilling or syncing the box never applies
		/// a style to the text.
		/// </summary>
		private bool ignoreStyleChanges;

		public static void Setup(ToolStripComboBox styleComboBox, ScriptureEditorControl scriptureEditorControl)
		{
			// The instance is not stored; the event subscriptions made in the constructor are what
			// keep it referenced.
			new StyleComboBoxController(styleComboBox, scriptureEditorControl);
		}

		private StyleComboBoxController(ToolStripComboBox styleComboBox, ScriptureEditorControl scriptureEditorControl)
		{
			this.styleComboBox = styleComboBox;
			this.scriptureEditorControl = scriptureEditorControl;

			// Variable owner draw lets MeasureItem give each row its own height from the style's
			// font.
			styleComboBox.ComboBox.DrawMode = DrawMode.OwnerDrawVariable;
			styleComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			styleComboBox.DropDown += styleComboBox_DropDown;
			styleComboBox.SelectedIndexChanged += styleComboBox_SelectedIndexChanged;
			styleComboBox.ComboBox.MeasureItem += ComboBox_MeasureItem;
			styleComboBox.ComboBox.DrawItem += styleComboBox_DrawItem;
			styleComboBox.ComboBox.DropDownWidth = 460;

			scriptureEditorControl.SelectionChanged += scriptureEditorControl_SelectionChanged;
			scriptureEditorControl.ReferenceChanged += HandleScriptureEditorControlReferenceChanged;
		}

		private void HandleScriptureEditorControlReferenceChanged(object sender, EventArgs e)
		{
			// Each reference change re-checks CanEdit, so moving to a book or chapter without edit
			// rights disables the box.
			if (CanEdit && !styleComboBox.Enabled)
			{
				styleComboBox.Enabled = true;
			}
			else if (!CanEdit && styleComboBox.Enabled)
			{
				styleComboBox.Enabled = false;
			}
		}

		private void styleComboBox_DropDown(object sender, EventArgs e)
		{
			if (!CanEdit)
				return;

			try
			{
				// Clearing and reselecting items changes the selected index, so the flag must be
				// set before them.
				ignoreStyleChanges = true;
				ScrTag currentStyle = styleComboBox.SelectedItem as ScrTag;
				styleComboBox.BeginUpdate();
				styleComboBox.Items.Clear();

				if (scriptureEditorControl.Selection != null)
				{
					// With text selected, the list comes from DifferenceFromUsfm mode and includes
					// the empty tag, which DrawItem shows as "Clear formatting". With a bare
					// insertion point, InsertPositionAllowed mode is used and the empty tag is
					// left out.
					MarkerItemSource itemSource = new MarkerItemSource(scriptureEditorControl.ScrStylesheet,
						scriptureEditorControl.Selection.SelectedText != "" ?
					MarkerItemSource.Modes.DifferenceFromUsfm : MarkerItemSource.Modes.InsertPositionAllowed)
					{
						IncludeSpecialStyles = false,
						IncludeNotes = false,
						IncludeCloseTag = false,
						IncludeEmptyTag = scriptureEditorControl.Selection.SelectedText != ""
					};
					styleComboBox.Items.AddRange(itemSource.GetTags(scriptureEditorControl.SelectionStyleTags).ToArray());
				}

				// Re-adding the previous style keeps the closed box showing it even when the new
				// list does not offer it.
				if (currentStyle != null && !styleComboBox.Items.Contains(currentStyle))
				{
					styleComboBox.Items.Add(currentStyle);
				}
				styleComboBox.SelectedItem = currentStyle;
				styleComboBox.EndUpdate();
			}
			finally
			{
				ignoreStyleChanges = false;
			}
		}

		/// <summary>
		/// A single pen, shared by every instance, draws the row and column separator lines.
		/// </summary>
		private static Pen grayPen = new Pen(Color.DarkGray);

		private void styleComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (ignoreStyleChanges || !CanEdit)
				return;
			UsfmSelection selection = scriptureEditorControl.UsfmSelection;
			if (selection == null)
				return;

			StyleApplicator applicator = new StyleApplicator(scriptureEditorControl.ScrStylesheet);
			ScrTag style = styleComboBox.SelectedItem as ScrTag;
			if (style == null)
				return;
			// ApplyStyle returns the selection after the change, and it is written back so the
			// editor selects the restyled text.
			UsfmSelection newSelection = applicator.ApplyStyle(selection, style);
			scriptureEditorControl.UsfmSelection = newSelection;

			// Picking the "rb" ruby marker in a project that supports ruby glossing makes sure the
			// glossing file exists before it is used.
			if (style.Marker == "rb" && scriptureEditorControl.ScriptureText.SupportsRubyGlossing)
				Paratext.Data.Ruby.RubyGlossing.EnsureFileExists(scriptureEditorControl.ScriptureText);

			scriptureEditorControl.SetFocus();
		}

		private bool CanEdit
		{
			get
			{
				// Editing requires a non-default reference, an editable project and edit
				// permission for the book. The chapter is passed only when the editor shows one
				// chapter at a time; otherwise 0 is passed.
				return !scriptureEditorControl.Reference.IsDefault
							&& scriptureEditorControl.ScriptureText.Settings.Editable
							&& scriptureEditorControl.ScriptureText.Permissions.CanEdit(scriptureEditorControl.Reference.BookNum,
								scriptureEditorControl.ByChapter ? scriptureEditorControl.Reference.ChapterNum : 0, null, Paratext.Data.Users.PermissionSet.View);
			}
		}

		private void scriptureEditorControl_SelectionChanged(object sender, System.EventArgs e)
		{
			if (styleComboBox.Control == null)
				return;
			// A character style wins over a note style, which wins over a paragraph style. The id,
			// c and v markers and any note style are then shown as no selection.
			ScrTag style = scriptureEditorControl.SelectionStyleTags.CharacterStyles.FirstOrDefault() ??
				scriptureEditorControl.SelectionStyleTags.NoteStyle ??
				scriptureEditorControl.SelectionStyleTags.ParagraphStyle;
			if (style != null)
				if (style.Marker == "id" || style.Marker == "c" || style.Marker == "v" || style.StyleType == ScrStyleType.Note)
					style = null;
			try
			{
				ignoreStyleChanges = true;
				if (style == null)
				{
					styleComboBox.SelectedIndex = -1;
					return;
				}
				int index = styleComboBox.Items.IndexOf(style);
				// When the style is not in the current list, the list is replaced by that single
				// item. The next drop-down rebuilds the full list anyway.
				if (index == -1)
				{
					styleComboBox.Items.Clear();
					styleComboBox.Items.Add(style);
					index = 0;
				}
				styleComboBox.SelectedIndex = index;
			}
			finally
			{
				ignoreStyleChanges = false;
			}
		}

		private void ComboBox_MeasureItem(object sender, MeasureItemEventArgs e)
		{
			// Rows are at least the height of "M" in the box font plus one pixel. For example, a
			// style font 20 pixels tall gives a 21-pixel row.
			SizeF size = e.Graphics.MeasureString("M", styleComboBox.Font);
			int defaultHeight = (int)size.Height + 1;
			var tag = e.Index >= 0 ? (ScrTag)styleComboBox.Items[e.Index] : null;
			if (tag != null && e.Index >= 0 && !string.IsNullOrEmpty(tag.Marker))
			{
				var styleSize = e.Graphics.MeasureString(tag.LocalizedName, GetFontForStyle(tag));
				e.ItemHeight = Math.Max(defaultHeight, (int)styleSize.Height + 1);
			}
			else
				e.ItemHeight = defaultHeight;
		}

		private void styleComboBox_DrawItem(object sender, DrawItemEventArgs e)
		{
			var righttoleft = Localizer.RightToLeft;
			var tag = e.Index >= 0 ? (ScrTag)styleComboBox.Items[e.Index] : null;

			TextFormatFlags flags = TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter;
			flags |= (righttoleft ? TextFormatFlags.RightToLeft | TextFormatFlags.Right : 0);

			string text;
			Rectangle r;
			// Non-basic styles are drawn on a light grey background in the open list, except on
			// the highlighted row and in the edit portion.
			if (tag != null && ((e.State & DrawItemState.ComboBoxEdit) == 0) && ((e.State & DrawItemState.Selected) == 0) && !tag.IsBasic)
			{
				// draw as inactive, but only if it's not selected
				using (Brush brush = new SolidBrush(Color.FromArgb(235, 235, 235)))
					e.Graphics.FillRectangle(brush, e.Bounds);
			}
			else
				e.DrawBackground();

			if (tag == null)
				text = (Localizer.Str("No Style"));
			else
				if (tag.Marker == "")
					text = (Localizer.Str("Clear formatting"));
				else
					text = ((e.State & DrawItemState.ComboBoxEdit) == 0) ? tag.Marker : tag.LocalizedName;
			r = e.Bounds;
			TextRenderer.DrawText(e.Graphics, text, e.Font, r, e.ForeColor, flags);

			if ((e.State & DrawItemState.ComboBoxEdit) == 0)
			{
				e.Graphics.DrawLine(grayPen, r.X, r.Bottom - 1, r.Right, r.Bottom - 1);
				if (tag != null && tag.Marker != "")
				{
					var rr = r;
					// List rows split into a 60-pixel marker column and a name area taking the
					// remaining width. The divider is drawn at 55 pixels from the leading edge.
					rr.X += 60;
					rr.Width -= 60;
					Rectangle para = r;
					para.Width = 60;
					if (righttoleft)
					{
						if (tag.StyleType == ScrStyleType.Paragraph)
						{
							// In right-to-left layout, the pilcrow marking paragraph styles sits
							// at the right end of the row, clear of the right-aligned marker. The
							// name area starts at x = 0.
							para.X = r.Width - para.Width - TextRenderer.MeasureText("¶", e.Font).Width - 28;
							TextRenderer.DrawText(e.Graphics, "¶", e.Font, para, e.ForeColor, flags);
						}
						e.Graphics.DrawLine(grayPen, r.Width - 55, r.Y, r.Width - 55, r.Bottom);
						rr.X = 0;
						TextRenderer.DrawText(e.Graphics, tag.LocalizedName, GetFontForStyle(tag), rr, tag.Color.ToColor(), flags);
					}
					else
					{
						TextRenderer.DrawText(e.Graphics, tag.LocalizedName, GetFontForStyle(tag), rr, tag.Color.ToColor(), flags);
						e.Graphics.DrawLine(grayPen, r.X + 55, r.Y, r.X + 55, r.Bottom);
						if (tag.StyleType == ScrStyleType.Paragraph)
						{
							// In left-to-right layout, the pilcrow is right-aligned inside the
							// 60-pixel marker column, 3 pixels from its edge.
							para.X = para.Right - TextRenderer.MeasureText("¶", e.Font).Width - 3;
							TextRenderer.DrawText(e.Graphics, "¶", e.Font, para, e.ForeColor, flags);
						}
					}
				}
			}

			e.DrawFocusRectangle();
		}

		private Font GetFontForStyle(ScrTag style)
		{
			// A font size of 0 means the style sets no font, so the box font is used. An
			// ArgumentException from building the font also falls back to the box font.
			if (style.FontSize == 0)
				return styleComboBox.Font;
			try
			{
				return new Font(style.Fontname, style.FontSize,
					(style.Bold ? FontStyle.Bold : 0) |
					(style.Italic ? FontStyle.Italic : 0) |
					(style.Underline ? FontStyle.Underline : 0));
			}
			catch (ArgumentException)
			{
				return styleComboBox.Font;
			}
		}
	}
}
