/*
 * Loads one frame definition into the controls in the constructor, and only Accept writes the
 * edited values back to that same object. Accept adds default units to bare measurements,
 * validates every measurement and grow-to line, and requires a glue frame unless the frame is
 * glued to the page top or bottom. Any refusal returns before a single field is written, although
 * the unit-completed texts stay in the boxes. Notes appear one group per line as comma-separated
 * "marker" or "marker/category" entries and are parsed back the same way. The frame's marker list
 * is then brought into line with the markers those notes name.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Edits one frame of a custom (study Bible) page layout: its bounds on the page (percent or a
	/// measurement), columns, gutter, rule, where it is glued and what it grows to, and which
	/// notes (markers, or marker/category, of the project) it holds; a line of markers is one group
	/// placed together. OK writes the values into the frame's definition (the VB program's
	/// FrmFrameDefinitions edits the same).
	/// </summary>
	public class FrameDefinitionsForm : SimpleDialogForm
	{
		/// <summary>
		/// The combo box index doubles as the position in this table. The constructor maps
		/// GluePosition to an index through the Keys order, and Accept maps the index back with
		/// ElementAt, so Keys and Values must enumerate in the same order.
		/// </summary>
		private static readonly Dictionary<GluePositionTypes, string> GluePositions = new Dictionary<GluePositionTypes, string>
		{
			{ GluePositionTypes.GpGlueToPageTop, "Page Top" }, { GluePositionTypes.GpGlueToPageBottom, "Page Bottom" },
			{ GluePositionTypes.GpGlueToFrameAbove, "Frame Above" }, { GluePositionTypes.GpGlueToFrameBelow, "Frame Below" },
			{ GluePositionTypes.GpGlueToExistingFrameTop, "Existing Frame Top" }, { GluePositionTypes.GpGlueToExistingFrameBottom, "Existing Frame Bottom" },
		};

		private readonly SBFrameProperties frameProperties;
		/// <summary>
		/// The boxes are in bounds order: index 0 is Top, 1 Inside, 2 Bottom and 3 Outside,
		/// matching SbfGeometricBounds.
		/// </summary>
		private readonly TextBox[] uiBoundsTextBoxes = Enumerable.Range(0, 4).Select(i => new TextBox()).ToArray();
		private readonly NumericUpDown uiColumnsUpDown = new NumericUpDown { Minimum = 1, Maximum = 2 };
		private readonly TextBox uiGutterTextBox = new TextBox();
		private readonly CheckBox uiBalanceCheckBox = new CheckBox { Text = "Balance columns", AutoSize = true };
		private readonly CheckBox uiRuleAboveCheckBox = new CheckBox { Text = "Rule above", AutoSize = true };
		private readonly TextBox uiRuleWeightTextBox = new TextBox();
		private readonly ComboBox uiGluePositionComboBox = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
		private readonly ComboBox uiGlueFrameComboBox = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
		private readonly TextBox uiGlueSpaceTextBox = new TextBox();
		private readonly TextBox uiGrowFramesTextBox = new TextBox { Multiline = true, Height = 50, ScrollBars = ScrollBars.Vertical };
		private readonly TextBox uiNotesTextBox = new TextBox { Multiline = true, Height = 80, ScrollBars = ScrollBars.Vertical };

		public FrameDefinitionsForm(SBFrameProperties frameProperties, Dictionary<string, SBFrameProperties> allFrameProperties,
			bool manualSideBars, ScrText project, Job job) : base("Frame Definitions", new Size(520, 560))
		{
			this.frameProperties = frameProperties;
			Text = frameProperties.SbfName + " - " + Text;
			var boundNames = new[] { "Top:", "Inside:", "Bottom:", "Outside:" };
			for (var i = 0; i < 4; i++)
			{
				// A missing bounds array, or one shorter than four, leaves the remaining boxes
				// empty instead of throwing.
				uiBoundsTextBoxes[i].Text = frameProperties.SbfGeometricBounds?.ElementAtOrDefault(i) ?? "";
				AddRow(boundNames[i], uiBoundsTextBoxes[i]);
			}
			// NumericUpDown throws when Value falls outside Minimum..Maximum, so the stored count
			// is clamped first: 3 shows as 2, and 0 shows as 1.
			uiColumnsUpDown.Value = Math.Max(1, Math.Min(2, frameProperties.SbfCols));
			AddRow("Columns:", uiColumnsUpDown);
			uiGutterTextBox.Text = frameProperties.Gutter;
			AddRow("Gutter:", uiGutterTextBox);
			uiBalanceCheckBox.Checked = frameProperties.SbfBalanceColumns;
			AddRow("", uiBalanceCheckBox);
			uiRuleAboveCheckBox.Checked = frameProperties.SbfRuleAbove;
			AddRow("", uiRuleAboveCheckBox);
			uiRuleWeightTextBox.Text = frameProperties.RuleWeight;
			AddRow("Rule weight:", uiRuleWeightTextBox);
			uiGluePositionComboBox.Items.AddRange(GluePositions.Values.Select(name => (object)Localizer.Str(name)).ToArray());
			// If the stored position is not in the table, IndexOf gives -1 and no item is
			// selected.
			uiGluePositionComboBox.SelectedIndex = GluePositions.Keys.ToList().IndexOf(frameProperties.GluePosition);
			AddRow("Glue position:", uiGluePositionComboBox);
			// The frame cannot glue to itself, and the leading empty item stands for no glue
			// frame.
			var otherFrames = allFrameProperties.Keys.Where(name => name != frameProperties.SbfName).ToArray();
			uiGlueFrameComboBox.Items.Add("");
			uiGlueFrameComboBox.Items.AddRange(otherFrames.Cast<object>().ToArray());
			// A stored frame name that is not among the other frames shows as the empty item.
			uiGlueFrameComboBox.SelectedItem = otherFrames.Contains(frameProperties.GlueToFrame) ? frameProperties.GlueToFrame : "";
			AddRow("Glue frame:", uiGlueFrameComboBox);
			uiGlueSpaceTextBox.Text = frameProperties.GlueToFrameSpace;
			AddRow("Glue space:", uiGlueSpaceTextBox);
			// Each entry shows as "name - space", for example "notes - 6pt"; Accept splits lines
			// on the same " - " separator.
			uiGrowFramesTextBox.Lines = frameProperties.GrowToFrames.Select(g => g.GrowToFrameName + " - " + g.GrowToSpace).ToArray();
			AddRow("Grow to (frame - space):", uiGrowFramesTextBox);
			// Each inner list becomes one line. For example, ("f","") and ("x","Cross") show as
			// "f, x/Cross".
			uiNotesTextBox.Lines = (frameProperties.NoteConfiguration ?? new List<List<Tuple<string, string>>>())
				.Select(group => string.Join(", ", group.Select(note => note.Item2 == "" ? note.Item1 : note.Item1 + "/" + note.Item2))).ToArray();
			// The body holds the text, not notes.
			uiNotesTextBox.Enabled = frameProperties.SbfName != "body";
			AddRow("Notes (markers[/category]):", uiNotesTextBox);
			var categories = string.Join(", ", ParatextUtilities.CurrentCategories(project, job).Select(c => c.Item1 + "/" + c.Item2));
			if (categories.Length > 0)
				AddRow("", new Label { Text = Localizer.Str("Categories of the project: ") + categories, AutoSize = true, MaximumSize = new Size(340, 0) });
		}

		/// <summary>True when the frame's definition has its four bounds (else there is nothing to edit).</summary>
		public bool IsValid => frameProperties.SbfGeometricBounds?.Length == 4;

		protected override bool Accept()
		{
			// Bounds without a unit are percent of the page's text area; other lengths are points.
			foreach (var box in uiBoundsTextBoxes)
				box.Text = ParseUtilities.AddDefaultUnitIfNecessary(box.Text, MeasuringUnits.MuPercent);
			// The texts are rewritten in the boxes before validation, so a refused OK still leaves
			// the added units visible.
			foreach (var box in new[] { uiGutterTextBox, uiRuleWeightTextBox, uiGlueSpaceTextBox })
				box.Text = ParseUtilities.AddDefaultUnitIfNecessary(box.Text, MeasuringUnits.MuPoints);
			// "notes - 6pt" gives ["notes","6pt"]. A line without the separator, or with it twice,
			// gives a part count other than 2 and is refused below.
			var growFrames = uiGrowFramesTextBox.Lines.Where(l => l.Trim() != "")
				.Select(l => l.Split(new[] { " - " }, StringSplitOptions.None)).ToList();
			// No selection (-1) falls back to the first key, Page Top.
			var gluePosition = GluePositions.Keys.ElementAt(Math.Max(0, uiGluePositionComboBox.SelectedIndex));
			// SelectedItem is null when nothing is chosen, which is treated like the empty item.
			var glueFrame = (string)uiGlueFrameComboBox.SelectedItem ?? "";
			if (uiBoundsTextBoxes.Any(box => !ParseUtilities.ValidateNonNegativeMeasurementOrPct(box.Text, true)) ||
				new[] { uiGutterTextBox, uiRuleWeightTextBox, uiGlueSpaceTextBox }.Any(box => !ParseUtilities.ValidateNonNegativeMeasurement(box.Text, true)) ||
				growFrames.Any(g => g.Length != 2 || !ParseUtilities.ValidateNonNegativeMeasurement(g[1], true)))
				return Refuse("A measurement is not valid.", Localizer.Str("A measurement is not valid."));
			// Only Page Top and Page Bottom can stand without a frame to glue to.
			if (glueFrame == "" && gluePosition != GluePositionTypes.GpGlueToPageTop && gluePosition != GluePositionTypes.GpGlueToPageBottom)
				return Refuse("Your glue position requires a glue frame, and you have not specified one.",
					Localizer.Str("Your glue position requires a glue frame, and you have not specified one."));

			frameProperties.SbfGeometricBounds = uiBoundsTextBoxes.Select(box => box.Text).ToArray();
			frameProperties.SbfCols = (int)uiColumnsUpDown.Value;
			frameProperties.Gutter = uiGutterTextBox.Text;
			frameProperties.SbfBalanceColumns = uiBalanceCheckBox.Checked;
			frameProperties.SbfRuleAbove = uiRuleAboveCheckBox.Checked;
			frameProperties.RuleWeight = uiRuleWeightTextBox.Text;
			frameProperties.GluePosition = gluePosition;
			frameProperties.GlueToFrame = glueFrame;
			frameProperties.GlueToFrameSpace = uiGlueSpaceTextBox.Text;
			// The grow-to list is replaced as a whole, so lines the user deleted are dropped.
			frameProperties.GrowToFrames.Clear();
			frameProperties.GrowToFrames.AddRange(growFrames.Select(g => new SBGrowToFrameItem(g[0].Trim(), g[1].Trim())));
			// For the body frame the notes box is disabled, so its note configuration and markers
			// are left as they were.
			if (uiNotesTextBox.Enabled)
			{
				// Entries are split at commas, trimmed, and empty ones dropped. Each entry splits
				// at its first '/': "x/Cross/A" becomes ("x","Cross/A") and "f" becomes ("f","").
				frameProperties.NoteConfiguration = uiNotesTextBox.Lines.Where(l => l.Trim() != "")
					.Select(l => l.Split(',').Select(n => n.Trim()).Where(n => n != "")
						.Select(n => n.Contains("/") ? Tuple.Create(n.Substring(0, n.IndexOf('/')), n.Substring(n.IndexOf('/') + 1)) : Tuple.Create(n, "")).ToList())
					.ToList();
				// The frame's markers are those its notes name.
				var markers = frameProperties.NoteConfiguration.SelectMany(group => group.Select(note => note.Item1)).Distinct().ToList();
				// Existing entries for markers still named are kept along with their settings, and
				// markers no longer named are removed.
				frameProperties.SbfSfms.RemoveAll(sfm => !markers.Contains(sfm.SFMName));
				// The check runs against the already pruned list, and Distinct above ensures a
				// marker named in several groups is added once.
				frameProperties.SbfSfms.AddRange(markers.Where(m => frameProperties.SbfSfms.All(sfm => sfm.SFMName != m)).Select(m => new SBSfm(m)));
			}
			return true;
		}
	}
}
