/*
 * Sets up the job specifications form's help tool tips and the default values of its measurement
 * boxes, fills the note style and header/footer combos, and decides whether unsaved changes should
 * be saved. The tool tip and save code both walk the shared ppControls name-to-control map. The
 * default-value functions read other boxes, the breakingChanges flags and the selected job type,
 * and the boxes listed after each function are the ones it reads. SaveChanges finds edits by
 * comparing each control's current value with its Tag. It then asks the user, and only a Yes
 * answer gathers, adjusts and saves the specs.
 */
#define TRACE	// Keep this in the release version as well.

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Web;
using System.Windows.Forms;
using Paratext.Data;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;
using PtxUtils;
using Rectangle = System.Drawing.Rectangle;
using System.Data;
using System.Globalization;
using Microsoft.Win32;
using static System.Collections.Specialized.BitVector32;

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm : Form
	{
		#region ConfigureToolTips()
	    /// ------------------------------------------------------------------------------------
		/// <summary>
		/// Configures the tool tips for a specs form
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void ConfigureToolTips()
		{
			// Clearing first means repeated calls leave no stale tips, and when ShowHelpTexts is
			// off the form ends up with no help tips at all.
			toolTipHelp.RemoveAll();
			// ToolTips for help descriptions
			if (PAGlobal.AppSettings.ShowHelpTexts)
			{
				// With the largest possible delay the form sets no timeout of its own. The tip
				// waits one second before its first showing and reappears at once when moving
				// between controls.
				toolTipHelp.AutoPopDelay = int.MaxValue;
				toolTipHelp.InitialDelay = 1000;
				toolTipHelp.ReshowDelay = 0;

				// Keyed by control, so a later loop that assigns the same control replaces the
				// earlier text. The order of the three loops below therefore decides which text
				// wins.
				var ctrlAssignments = new Dictionary<Control, string>();

				// Based on the help keys, find the controls and make a list from key to help string
				var handledControls = new HashSet<string>();
				foreach (var helpPair in JobSpecificationsFormConfiguration.HelpDictionary)
				{
					// The help text is run through SplitStringIntoMultipleLines with 60 as its
					// argument before it is assigned.
					string helpText = helpPair.Value.SplitStringIntoMultipleLines(60);
					// Keys found in ppControls are recorded as handled. Other keys are looked up
					// by control name anywhere on the form. Those controls are not in ppControls,
					// so leaving them out of handledControls does not matter.
					if (ppControls.TryGetValue(helpPair.Key, out var matchingControl))
					{
						ctrlAssignments[matchingControl] = helpText;
						handledControls.Add(helpPair.Key);
					}
					else
					{
						var fieldControl = FormUtilities.FindSubControlByName(helpPair.Key, this);
						if (fieldControl != null)
						{
							ctrlAssignments[fieldControl] = helpText;
						}
					}
				}

				// Every ppControls entry that has no help key is written to the trace log and gets
				// a placeholder text.
				foreach (var ppControl in ppControls)
				{
					if (!handledControls.Contains(ppControl.Key))
					{
						Trace.TraceInformation("Control with no help on " + nameof(JobSpecificationsForm) + ": " + ppControl.Key);
						ctrlAssignments[ppControl.Value] = "No help available.";
					}
				}

				// A link label named "linkLabel" plus a help key gets that key's text too. For
				// example, key "ppFontSize" would match a control named "linkLabelppFontSize".
				foreach (var helpButton in JobSpecificationsFormConfiguration.HelpDictionary)
				{
					string helpText = helpButton.Value.SplitStringIntoMultipleLines(60);
					var linkLabel = FormUtilities.FindSubControlByName("linkLabel" + helpButton.Key, this);
					if (linkLabel != null)
					{
						ctrlAssignments[linkLabel] = helpText;
					}
				}

				foreach (var assignment in ctrlAssignments)
				{
					var helpText = assignment.Value;
					// Supporters also see the control name, e.g. "Body size. (ppFontSize)".
					if (PADeveloper.IsSupporter)
					{
						helpText += " (" + assignment.Key.Name + ")";
					}
					// CheckedGroupBox is given the ToolTip through its own SetToolTip rather than
					// being registered directly with toolTipHelp.
					if (assignment.Key is CheckedGroupBox gb)
					{
						gb.SetToolTip(toolTipHelp, helpText);
					}
					else
					{
						toolTipHelp.SetToolTip(assignment.Key, helpText);
					}
				}
			}
		}
		#endregion
		#region ConfigureMeasurementBoxes()
		/// <summary>
		/// Sets up the measurement controls with their default values and sets up the relative box hierarchy.
		/// </summary>
		private void ConfigureMeasurementBoxes()
		{
			// unit box hierarchy
			ppColumnGutter.RelativeReferenceBox = ppSpacingInterline;
			// Each box here is given a reference box. Several of these boxes get relative defaults
			// below, such as "3/4" or "0.7 em".
			ppNoteFrameGutterWidth.RelativeReferenceBox = ppSpacingInterline;
			ppFontSizeNotes.RelativeReferenceBox = ppFontSize;
			ppSpacingInterlineHeader.RelativeReferenceBox = ppFontRunningHeaderSize;
			ppSpacingInterlineNotes.RelativeReferenceBox = ppSpacingInterline;
			ppRunningHeaderSpaceBelow.RelativeReferenceBox = ppSpacingInterline;
			ppMinSpaceBetweenBodyAndNotes.RelativeReferenceBox = ppSpacingInterline;
			ppDescenderPadding.RelativeReferenceBox = ppFontSize;
			ppColumnGutterRuleTopOffset.RelativeReferenceBox = ppFontSize;
			ppColumnGutterRuleBottomOffset.RelativeReferenceBox = ppFontSize;

			// default value functions
			ppFontSize.SetDefaultValueFunction(() => "9 pt");

			// With the DefaultBodyLeadingValue flag on, the body size is scaled by 2.40 and
			// rounded to the nearest half point. For 9 pt, 9 × 2.40 = 21.6, which rounds to 22,
			// and 22 / 2 gives "11 pt". Without the flag the value is a fixed "10 pt".
			ppSpacingInterline.SetDefaultValueFunction(() => {
				if (breakingChanges[BreakingChangesEnum.DefaultBodyLeadingValue])
				{
					double bodyTypeSizeDouble = ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints);
					return (Math.Round(bodyTypeSizeDouble * 2.40) / 2).ToString(CultureInfo.InvariantCulture) + " pt";
				}
				else
				{
					return "10 pt";
				}
			}, ppFontSize);

			ppPageWidth.SetDefaultValueFunction(() => "139 mm");
			ppPageHeight.SetDefaultValueFunction(() => "215 mm");
			ppMarginTop.SetDefaultValueFunction(() => "10 mm");
			ppMarginBottom.SetDefaultValueFunction(() => "12 mm");
			ppMarginInside.SetDefaultValueFunction(() => "14 mm");
			ppMarginOutside.SetDefaultValueFunction(() => "10 mm");
			ppColumnGutter.SetDefaultValueFunction(() => "4 mm");
			// The GutterRuleOffsets flag switches both gutter rule offsets between em values and
			// zero.
			ppColumnGutterRuleTopOffset.SetDefaultValueFunction(() => breakingChanges[BreakingChangesEnum.GutterRuleOffsets] ? "0.7 em" : "0 mm");
			ppColumnGutterRuleBottomOffset.SetDefaultValueFunction(() => breakingChanges[BreakingChangesEnum.GutterRuleOffsets] ? "0.3 em" : "0 mm");

			ppSpacingInterlineHeader.SetDefaultValueFunction(() => "0.7 em");
			ppFontSizeNotes.SetDefaultValueFunction(() => "3/4");
			ppSpacingInterlineNotes.SetDefaultValueFunction(() => "3/4");
			ppRunningHeaderSpaceBelow.SetDefaultValueFunction(() => "1 line");
			ppMinSpaceBetweenBodyAndNotes.SetDefaultValueFunction(() => "3/4");
			ppDescenderPadding.SetDefaultValueFunction(() => "0.3 em");
			ppNoteFrameBottomOffset.SetDefaultValueFunction(() => "0 mm");
			// Copies the body size text as it stands, so a body size of "9 pt" gives a running
			// header default of "9 pt".
			ppFontRunningHeaderSize.SetDefaultValueFunction(() => ppFontSize.Text, ppFontSize);
			ppLineAki.SetDefaultValueFunction(() => "4 pt");
			ppLineAkiNotes.SetDefaultValueFunction(() => "3 pt");
			ppCharacterAki.SetDefaultValueFunction(() => "0 pt");
			ppCharacterAkiNotes.SetDefaultValueFunction(() => "0 pt");
			ppFontTitleHeadingChapterSize.SetDefaultValueFunction(() => ppFontSize.Text, ppFontSize);
			ppSpacingTitleHeadingChapterInterline.SetDefaultValueFunction(() => ppSpacingInterline.Text, ppSpacingInterline);
			// For CJKGrid jobs the top margin equals the chapter heading interline text. Otherwise
			// it is 0.8 of that interline in points, e.g. 11 pt gives 8.8. The format string's
			// trailing space separates the number from the point suffix.
			ppSpacingTitleHeadingChapterMarginTop.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleHeadingChapterInterline.Text
				: (ppSpacingTitleHeadingChapterInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * 0.8).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleHeadingChapterInterline
			);
			// Same pattern as the top margin but with factor 0.2, so an 11 pt interline gives 2.2
			// followed by the point suffix.
			ppSpacingTitleHeadingChapterMarginBottom.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleHeadingChapterInterline.Text
				: (ppSpacingTitleHeadingChapterInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * 0.2).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleHeadingChapterInterline
			);
			ppMarginalVersesOffset.SetDefaultValueFunction(() => "1.5 mm");
			// Math.Round rounds halves to even, so a 9 pt body gives 9 × 2.5 = 22.5 and the result
			// is 22, not 23. A 10 pt body gives 25.
			ppTitleMainSize.SetDefaultValueFunction(
				() => Math.Round(ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints) * 2.5).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints), ppFontSize
			);
			// Two candidates are built from the interline, the main title size and the body size.
			// The TitleMainLeading flag picks the larger of the two; otherwise only the first is
			// used.
			ppTitleMainLeading.SetDefaultValueFunction(
				() => {
					// The interline is multiplied by PrettyDarnCloseCeiling of the
					// title-to-interline ratio. With a 22 pt title and 11 pt interline the ratio
					// is 2, giving 22.
					double simpleLeading = ppSpacingInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * PublishingAssistant.Utilities.MathUtilities.PrettyDarnCloseCeiling(ppTitleMainSize.GetStandardizedValue(MeasuringUnits.MuPoints) / ppSpacingInterline.GetStandardizedValue(MeasuringUnits.MuPoints));
					// The interline is multiplied by the title-to-body ratio rounded to a whole
					// number. A 22 pt title on a 9 pt body gives 2.44, which rounds to 2, so 11 ×
					// 2 = 22.
					double grossLeading = ppSpacingInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * Math.Round(ppTitleMainSize.GetStandardizedValue(MeasuringUnits.MuPoints) / ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints));
					return (breakingChanges[BreakingChangesEnum.TitleMainLeading] ? Math.Max(simpleLeading, grossLeading) : simpleLeading).ToString("0.###### ", CultureInfo.InvariantCulture)
					+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints);
				}, ppFontSize, ppTitleMainSize, ppSpacingInterline
			);
			// Truncation drops the fraction, so a 9 pt body gives 9 × 1.25 = 11.25, which becomes
			// 11.
			ppFontTitleMajorSectionSize.SetDefaultValueFunction(
				() => Math.Truncate(ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints) * 1.25).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints), ppFontSize
			);
			ppSpacingTitleMajorSectionInterline.SetDefaultValueFunction(() => ppSpacingInterline.Text, ppSpacingInterline);
			// Same CJKGrid-or-scaled rule as the chapter heading margins, based on the major
			// section interline.
			ppSpacingTitleMajorSectionMarginTop.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleMajorSectionInterline.Text
				: (ppSpacingTitleMajorSectionInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * 0.8).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleMajorSectionInterline
			);
			ppSpacingTitleMajorSectionMarginBottom.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleMajorSectionInterline.Text
				: (ppSpacingTitleMajorSectionInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * 0.2).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleMajorSectionInterline
			);
			ppFontTitleMajorSectionReferenceSize.SetDefaultValueFunction(() => ppFontSize.Text, ppFontSize);
			ppFontTitleSectionSize.SetDefaultValueFunction(() => ppFontSize.Text, ppFontSize);
			ppSpacingTitleSectionInterline.SetDefaultValueFunction(() => ppSpacingInterline.Text, ppSpacingInterline);
			// Same rule again, here based on the section interline.
			ppSpacingTitleSectionMarginTop.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleSectionInterline.Text
				: (ppSpacingTitleSectionInterline.GetStandardizedValue(MeasuringUnits.MuPoints) *0.8).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleSectionInterline
			);
			ppSpacingTitleSectionMarginBottom.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleSectionInterline.Text
				: (ppSpacingTitleSectionInterline.GetStandardizedValue(MeasuringUnits.MuPoints) *0.2).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleSectionInterline
			);
			// A 9 pt body gives 9 / 1.1175 ≈ 8.05, which truncates to 8.
			ppFontTitleSectionReferenceSize.SetDefaultValueFunction(
				() => Math.Truncate(ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints) / 1.1175).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints), ppFontSize
			);
			ppFontTitleSubSectionSize.SetDefaultValueFunction(() => ppFontSize.Text, ppFontSize);
			ppSpacingTitleSubSectionInterline.SetDefaultValueFunction(() => ppSpacingInterline.Text, ppSpacingInterline);
			// Same rule again, here based on the subsection interline.
			ppSpacingTitleSubSectionMarginTop.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleSubSectionInterline.Text
				: (ppSpacingTitleSubSectionInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * 0.8).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleSubSectionInterline
			);
			ppSpacingTitleSubSectionMarginBottom.SetDefaultValueFunction(
				() => (GetSelectedJobType() == JobTypes.CJKGrid ? ppSpacingTitleSubSectionInterline.Text
				: (ppSpacingTitleSubSectionInterline.GetStandardizedValue(MeasuringUnits.MuPoints) * 0.2).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints)), ppSpacingTitleSubSectionInterline
			);
			ppFontTitleSubSectionReferenceSize.SetDefaultValueFunction(() => ppFontSize.Text, ppFontSize);
			ppNoteFrameGutterWidth.SetDefaultValueFunction(() => "5 mm");
			ppSpacingWordBasic.SetDefaultValueFunction(() => "100 %");
			ppSpacingWordStretch.SetDefaultValueFunction(() => "125 %");
			ppSpacingWordSquash.SetDefaultValueFunction(() => "90 %");
			ppSpacingLetterBasic.SetDefaultValueFunction(() => "0 %");
			ppSpacingLetterStretch.SetDefaultValueFunction(() => "5 %");
			ppSpacingLetterSquash.SetDefaultValueFunction(() => "-5 %");
			ppSpacingGlyphScaleBasic.SetDefaultValueFunction(() => "100 %");
			ppSpacingGlyphScaleStretch.SetDefaultValueFunction(() => "103 %");
			ppSpacingGlyphScaleSquash.SetDefaultValueFunction(() => "97 %");

			ppHyphenLimit.SetDefaultValueFunction(() => "1");
			// All three hyphenation defaults switch to the larger values when HyphenationBug is
			// true. They list ppHyphenation and ppNRComposer as the boxes they read because
			// HyphenationBug reads those two controls.
			ppHyphenateAfterFirst.SetDefaultValueFunction(() => HyphenationBug() ? "15" : "4", ppHyphenation, ppNRComposer);
			ppHyphenateBeforeLast.SetDefaultValueFunction(() => HyphenationBug() ? "15" : "3", ppHyphenation, ppNRComposer);
			ppHyphenateWordsWithAtLeast.SetDefaultValueFunction(() => HyphenationBug() ? "25" : "5", ppHyphenation, ppNRComposer);
			ppHyphenationZone.SetDefaultValueFunction(() => "0 mm");


			ppItalicFakeWeight.SetDefaultValueFunction(() => "0 ‰");
			ppBoldFakeWeight.SetDefaultValueFunction(() => "10 ‰");
			ppBoldItalicFakeWeight.SetDefaultValueFunction(() => "10 ‰");
			ppItalicFakeWeightNotes.SetDefaultValueFunction(() => "0 ‰");
			ppBoldFakeWeightNotes.SetDefaultValueFunction(() => "10 ‰");

			ppItalicFakeSkew.SetDefaultValueFunction(() => "10 °");
			ppBoldFakeSkew.SetDefaultValueFunction(() => "0 °");
			ppBoldItalicFakeSkew.SetDefaultValueFunction(() => "10 °");
			ppItalicFakeSkewNotes.SetDefaultValueFunction(() => "10 °");
			ppBoldFakeSkewNotes.SetDefaultValueFunction(() => "0 °");

			// Half the body interline, so 11 pt gives 5.5 followed by the point suffix. The space
			// before has the same default.
			ppTableSpaceAfter.SetDefaultValueFunction(() =>
				(ppSpacingInterline.GetStandardizedValue(MeasuringUnits.MuPoints) / 2).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints), ppSpacingInterline
			);
			ppTableSpaceBefore.SetDefaultValueFunction(() =>
				(ppSpacingInterline.GetStandardizedValue(MeasuringUnits.MuPoints) / 2).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints), ppSpacingInterline
			);
			// 0.7 of the body size, so 9 pt gives 6.3.
			ppImageToCaptionSpace.SetDefaultValueFunction(() =>
				(ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints) * 0.7).ToString("0.###### ", CultureInfo.InvariantCulture)
				+ PublishingAssistant.Utilities.UnitUtilities.GetMeasuringUnitSuffix(MeasuringUnits.MuPoints), ppFontSize
			);

			ppDiglotSecondaryProjectColWidth.SetDefaultValueFunction(() => "50 %");
			// The baseline is the page width minus both margins and the column gutter, in whatever
			// units are requested. With the defaults above this is 139 − 10 − 14 − 4 = 111 mm.
			ppDiglotSecondaryProjectColWidth.SetStandardizedBaselineFunction((units) =>
				ppPageWidth.GetStandardizedValue(units) - ppMarginOutside.GetStandardizedValue(units) - ppMarginInside.GetStandardizedValue(units) - ppColumnGutter.GetStandardizedValue(units)
			);

			ppSecondaryTextOffset.SetDefaultValueFunction(() => "0 em");
			ppSecondaryTextOffset.RelativeReferenceBox = ppFontSize;
		}
		#endregion
		#region Hyphenation Bug
		private bool HyphenationBug()
		{
			// True only when the first hyphenation entry is selected and the composer name starts
			// with either prefix, ignoring case.
			if (ppHyphenation.SelectedIndex == 0 && (ppNRComposer.SelectedItem.ToString().StartsWith("Adobe World-Ready", StringComparison.InvariantCultureIgnoreCase) || ppNRComposer.SelectedItem.ToString().StartsWith("Adobe Paragraph", StringComparison.InvariantCultureIgnoreCase)))
			{
				return true;
			}
			else
			{
				return false;
			}
		}
		#endregion
		#region PopulateNoteStyleCombo()
		/// <summary>
		/// Sets the contents of the note style combo as appropriate for the number of columns: all options if there are two
		/// columns (or none entered), otherwise only the page-wide options.
		/// </summary>
		private void PopulateNoteStyleCombo()
		{
			string[] items;
			// An empty column count counts as two columns. Two columns offer all six note layouts;
			// any other count offers only the two page-wide ones.
			if (ppNumberOfColumns.Text == "" || Convert.ToInt32(ppNumberOfColumns.Text) == 2)
			{
				items = ["1 Column - Page Wide", "2 Columns - Page Wide", "1 Column - Left", "1 Column - Right", "1 Column - Inside", "1 Column - Outside"];
			}
			else
			{
				items = ["1 Column - Page Wide", "2 Columns - Page Wide"];
			}

			// The two lists have different lengths (6 and 2), so an equal count means the right
			// list is already loaded. Rebuilding anyway would clear the selection.
			if (items.Length == ppNoteFrameStyle.Items.Count)
			{
				// Nothing more to do here.
				return;
			}

			var saveStr = ppNoteFrameStyle.SelectedItem?.ToString();

			// ignoreClick stays set while the items are cleared and the selection is reset, and is
			// cleared once that is done.
			ignoreClick = true;
			ppNoteFrameStyle.Items.Clear();
			ppNoteFrameStyle.Items.AddRange(items);
			// The previous choice is kept if it is still offered; otherwise the first item is
			// selected. For example, "1 Column - Left" falls back to "1 Column - Page Wide" when
			// switching to three columns.
			if (saveStr != null && ppNoteFrameStyle.Items.Contains(saveStr))
			{
				ppNoteFrameStyle.SelectedIndex = ppNoteFrameStyle.Items.IndexOf(saveStr);
			}
			else
			{
				ppNoteFrameStyle.SelectedIndex = 0;
			}

			ignoreClick = false;
		}

		private void PopulateHeaderFooterCombos()
		{
			// Set up the options for the Header and Footer combos
			PopulateHeaderCombo(ppHeaderOutsideLP);
			// The six header positions share one option list and the three footer positions share
			// another.
			PopulateHeaderCombo(ppHeaderInsideRP);
			PopulateHeaderCombo(ppHeaderCenterLP);
			PopulateHeaderCombo(ppHeaderCenterRP);
			PopulateHeaderCombo(ppHeaderInsideLP);
			PopulateHeaderCombo(ppHeaderOutsideRP);
			PopulateFooterCombo(ppFooterInside);
			PopulateFooterCombo(ppFooterCenter);
			PopulateFooterCombo(ppFooterOutside);
		}
		#endregion
		#region Save
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Used to save existing changes before deleting current job specifications
		/// </summary>
		/// <returns>False if user wants to cancel</returns>
		/// ------------------------------------------------------------------------------------
		private bool SaveChanges(ScrText actualProject = null, string actualJobName = null, bool forceSave = false)
		{
			// When this flag is set the method reports success without checking for changes or
			// saving.
			if (doNotAskToSaveChanges)
			{
				return true;
			}

			// Name of job in focus is a special case and should be used for testing changes (unless in "create mode")
			if (Job != null && readOnlyJob != Job.JobName)
			{
				// Each control's Tag holds the value it is compared against, and the first
				// difference found ends the scan. When Job is null, or its name equals
				// readOnlyJob, no check or save happens and the method returns true.
				bool itemsChanged = false;
				// If the first control is a category button, check whether any of the category buttons have changed
				if (!forceSave && this.flowLayoutPanelCategories.Controls.Count > 0 && this.flowLayoutPanelCategories.Controls[0] is CategoryControl)
				{
					// Category buttons are checked only when the panel's first control is a
					// CategoryControl. If any of them is changed, the per-control scan below is
					// skipped.
					itemsChanged = flowLayoutPanelCategories.Controls.Cast<CategoryControl>().Any(ctl => ctl.Changed);
				}
				if (!itemsChanged && !forceSave)
				{
					foreach (var ppControl in ppControls.Values)
					{
						if (ppControl == ppPtwProject)
						{
							// actualProject, when given, stands in for the combo's current
							// selection. It is compared with the Tag by reference, not by name.
							if ((actualProject ?? ppPtwProject.SelectedItem) != ppControl.Tag)
							{
								itemsChanged = true;
								break;
							}
						}
						else if (ppControl == this.ppJobName)
						{
							// A blank or whitespace actualJobName falls back to the text typed
							// into the job name box.
							var jobName = string.IsNullOrWhiteSpace(actualJobName) ? ppControl.Text : actualJobName;
							if (jobName != ppControl.Tag.ToString())
							{
								itemsChanged = true;
								break;
							}
						}
						else if (ppControl is CheckBox tempCheckbox)
						{
							// The Tag of checkboxes and checked group boxes holds a bool, which is
							// compared with the Checked state. All other controls compare their
							// Text with Tag.ToString().
							if (tempCheckbox.Checked != (bool)ppControl.Tag)
							{
								itemsChanged = true;
								break;
							}
						}
						else if (ppControl is CheckedGroupBox tempGroupBox)
						{
							if (tempGroupBox.Checked != (bool)ppControl.Tag)
							{
								itemsChanged = true;
								break;
							}
						}
						else if (ppControl.Text != ppControl.Tag.ToString())
						{
							itemsChanged = true;
							break;
						}
					}

					// ppUseSavedStylesheet is set if the user has requested that a stylesheet they have uploaded be used instead
					// of any that are looked for by Publishing Assistant. We don't record the selection of either ppUseSavedStylesheet or
					// ppUseAutomaticStylesheet, however, since they are simply the opposite of one another.
					if (ppUseSavedStylesheet != ppUseSavedStylesheetTag)
					{
						// The stylesheet choice is tracked through a separate field pair rather
						// than through a Tag.
						itemsChanged = true;
					}
				}

				DialogResult result;
				if (forceSave)
				{
					// forceSave skips both the change scan and the prompt and goes straight to
					// saving.
					result = DialogResult.Yes;
				}
				else if (itemsChanged && !creatingNewJob)
				{
					// The user is asked only when something changed and no new job is being
					// created. A new job with changes is treated as a No answer and is not saved
					// here.
					result = UI.TestableMessageBox("Do you want to save your Job Specification changes?",
						NetLoc.Localizer.Str("Do you want to save your Job Specification changes?"),
						NetLoc.Localizer.Str("Unsaved Changes!"),
						MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);
				}
				else
					result = DialogResult.No;

				if (result == DialogResult.Cancel)
				{
					// user wants to cancel
					return false;
				}

				// AdjustDefaultHeadingValues runs on the gathered choices before SaveSpecs, so the
				// saved specs contain the adjusted heading values.
				if (result == DialogResult.Yes)
				{
					// if the user wants to save the specs, save it
					var userChoices = GatherUserChoices(false);
					AdjustDefaultHeadingValues(userChoices);
					SaveSpecs(userChoices);
				}
			}

			// Both Yes and No answers return true; only Cancel stops the caller.
			return true;
		}
		#endregion
	}
}
