/*
 * Manages the job specification form's "pp"-prefixed controls: it enables or disables groups and
 * tabs, fills the combo boxes with their choices, and turns the form's state into a string
 * dictionary of job settings. GatherUserChoices calls GetControlValues, which walks ppControls and
 * writes one entry per control, plus derived "ss" and "mm" entries for some of them. When asked to
 * read font names through InDesign, GetControlValues first calls EnsureIDIsRunning, which can
 * start or restart InDesign to match the chosen release and region. ValidateTopFields checks the
 * version and region choices against the project before documents are created. The Populate
 * methods rebuild combo lists and try to keep the user's prior choice where it is still offered.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SIL;
using SIL.Scripture;

using Paratext.Data;

using InDesign;
using NetLoc;
using PtxUtils;

using PublishingAssistant.NumberScripts;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.Utilities;
using PublishingAssistant.Headers;

namespace PublishingAssistant.PAForms
{
    public partial class JobSpecificationsForm : Form
    {
        #region Methods that affect/retrieve control groups

        /// <summary>
        /// Enables or disables all the controls in a group box.
        /// </summary>
        /// <param name="group">The group box.</param>
        /// <param name="enable">if set to <c>true</c> [enable].</param>
        private void EnableGroup(GroupBox group, bool enable)
        {
            // Only direct children of the group box are visited here; deeper nesting is left to
            // EnableDisableControlAndSubControls.
            foreach (Control control in group.Controls)
            {
                // Controls whose name starts with "CheckBox for " are skipped, so this call never
                // changes their enabled state while the rest of the group is switched.
                if (!control.Name.StartsWith("CheckBox for ", StringComparison.Ordinal))
                {
                    EnableDisableControlAndSubControls(control, enable);
                }
            }
        }

        /// <summary>
        /// Enables or disables all the controls on a tab.
        /// </summary>
        /// <param name="tab">The tab page.</param>
        /// <param name="enable">if set to <c>true</c> [enable].</param>
        private void EnableTab(TabPage tab, bool enable)
        {
            // Unlike EnableGroup, this exempts no control on the tab, whatever its name.
            foreach (Control control in tab.Controls)
            {
                EnableDisableControlAndSubControls(control, enable);
            }
        }

        /// <summary>
        /// All book selections should call this after the selection has been updated
        /// </summary>
        private void EnableDisableCreateAppendButtons()
        {
            // The book chooser is usable only while a project (scrText) is loaded.
            buttonBooks.Enabled = (scrText != null);
            // An empty readOnlyJob never blocks creation; a non-empty one blocks it only while the
            // project combo's text equals it exactly.
            if (readOnlyJob != "" && ppPtwProject.Text == readOnlyJob)
            {
                buttonCreateIDDocs.Enabled = false;
            }
            else
            {
                // Creation needs a loaded project, a loaded Job whose name still equals the job
                // name box, and at least one selected book; editing the name box away from
                // Job.JobName disables the button.
                buttonCreateIDDocs.Enabled = (scrText != null && Job != null && Job.JobName == ppJobName.Text && selectedBooks.Count > 0);
            }
            // Appending is a narrower case of creating: it reads buttonCreateIDDocs.Enabled, so
            // the create button must be set first, and it also needs exactly one canonical book,
            // no diglot and no study Bible.
            buttonAppendToOpenDocument.Enabled = buttonCreateIDDocs.Enabled && selectedBooks.Count == 1 && !ppDiglot.Checked
                                                 && Canon.IsCanonical(selectedBooks.FirstSelectedBookNum) && !IsStudyBible();
        }

        /// <summary>
        /// Indicates whether showing header or footer.
        /// </summary>
        /// <returns>
        ///   <c>true</c> if showing header or footer; otherwise, <c>false</c>.
        /// </returns>
        private Boolean ShowingHeaderOrFooter()
        {
            // True when any of the six header slots or any of the three footer slots holds
            // non-empty content.
            return (ShowingHeader() || ShowingFooter());
        }

        /// <summary>
        /// Indicates whether showing header.
        /// </summary>
        /// <returns>
        ///   <c>true</c> if showing header; otherwise, <c>false</c>.
        /// </returns>
        private Boolean ShowingHeader()
        {
            // Checks the inside, center and outside slots of both the LP and RP header sets; one
            // non-empty slot is enough.
            return (NotEmpty(ppHeaderInsideLP) || NotEmpty(ppHeaderCenterLP) || NotEmpty(ppHeaderOutsideLP) ||
                    NotEmpty(ppHeaderOutsideRP) || NotEmpty(ppHeaderCenterRP) || NotEmpty(ppHeaderInsideRP));
        }

        /// <summary>
        /// Indicates whether showing footer.
        /// </summary>
        /// <returns>
        ///   <c>true</c> if showing footer; otherwise, <c>false</c>.
        /// </returns>
        private Boolean ShowingFooter()
        {
            // Footers have only one set of three slots, unlike the headers' two sets.
            return (NotEmpty(ppFooterInside) || NotEmpty(ppFooterCenter) || NotEmpty(ppFooterOutside));
        }

        /// <summary>
        /// Emptiness is decided by HeaderContentsOptions built from the combo, not by testing the
        /// combo's text directly.
        /// </summary>
        private static bool NotEmpty(ComboBox combo)
        {
            HeaderContentsOptions option = new HeaderContentsOptions(combo);
            return option.NotEmpty();
        }
        #endregion

        /// <summary>
        /// Populates the stylesheets control with the available templates.
        /// </summary>
        private void PopulateStylesheets()
        {
            // Without keepSelection the list is rebuilt and only the saved stylesheet choice is
            // checked against it.
            PopulateStylesheets(false);
        }

        /// <summary>
        /// Refills uiTemplatesListBox from the Job's templates; with keepSelection the previously
        /// shown template is reselected, and if it is gone while also being the saved choice, the
        /// saved choice drops to "None".
        /// </summary>
        private void PopulateStylesheets(bool keepSelection)
        {
            string priorSelectedTemplate = "", ppSavedSelectedTemplate = "";
            // Both the shown template and the saved choice are captured before repopulating,
            // because refilling the list box replaces its items and selection.
            priorSelectedTemplate = uiTemplatesListBox.Text;
            ppSavedSelectedTemplate = ppUseSavedStylesheet;

            FormUtilities.PopulateStylesheetsControl(uiTemplatesListBox, Job);

            if (keepSelection)
            {
                // ignoreClick is set true just around the programmatic reselection and reset right
                // after, so code that checks it can tell this selection change apart from a user's
                // click.
                ignoreClick = true;
                bool found = FormUtilities.SetListBoxIndex(priorSelectedTemplate, uiTemplatesListBox);
                ignoreClick = false;
                // Example: prior "A", saved "A", and "A" no longer listed gives saved "None"; if
                // the saved choice was "B", it is left as it is.
                if (!found && ppSavedSelectedTemplate == priorSelectedTemplate)
                    ppUseSavedStylesheet = "None";
            }
            else
            {
                // Without keepSelection, a saved choice other than "None" or "Current" that is
                // no longer in the list is reset to "None".
                if (ppSavedSelectedTemplate != "None" && ppSavedSelectedTemplate != "Current" &&
                    !uiTemplatesListBox.Items.Contains(ppSavedSelectedTemplate))
                    ppUseSavedStylesheet = "None";
            }
        }

        /// <summary>
        /// Gathers all job specification controls.
        /// </summary>
        /// <returns>Dictionary of control names and corresponding controls</returns>
        private Dictionary<string, Control> GatherAllPPControls()
        {
            // Every control on the form whose name starts with "pp", as found by
            // GetSubControlsByCondition, becomes an entry keyed by its name; ToDictionary throws
            // if two such controls share a name.
            return FormUtilities.GetSubControlsByCondition(c => c.Name.StartsWith("pp", StringComparison.Ordinal), this).ToDictionary(x => x.Name, x => x);
        }

        /// <summary>
        /// Gathers all of the user choices into a dictionary.
        /// </summary>
        /// <param name="useID">should we really get the font family name from ID, if installed
        /// Can be false when creating a stylesheet on some other machine.</param>
        /// <returns></returns>
        private Dictionary<string, string> GatherUserChoices(Boolean useID)
        {
            // Reset on each gathering pass so an unrecognized font triggers at most one prompt per
            // pass, even when several controls name it.
            unrecognizedFonts = new HashSet<string>();
            // Control values go in first so that the fixed keys written below override any
            // same-named control values.
            Dictionary<string, string> vals = GetControlValues(useID);
            // breakingChanges adds its own entries to the same dictionary before the book, project
            // and version keys are written.
            breakingChanges.AddValues(vals);
            // The selected books are stored under the plain "Books" key, not a pp-prefixed one.
            vals["Books"] = selectedBooks.Books;
            if (scrText != null)
            {
                // Project-derived entries are written only while a project is loaded; otherwise
                // these keys keep whatever GetControlValues produced, if anything.
                vals["ppProjectName"] = scrText.Name;
                vals["ppProjectGuid"] = scrText.Guid.Id;
                vals["ppRTL"] = scrText.Language.RightToLeft ? "Yes" : "No";
                vals["ppJobFolder"] = PathUtilities.GetJobDirectory(scrText, ppJobName.Text);
                vals["ppJobName"] = ppJobName.Text;
            }
            else
            {
                // With no project loaded, right-to-left is reported as "No".
                vals["ppRTL"] = "No";
            }

            // The secondary project is stored by GUID here, next to its name from
            // GetControlValues; with no selection the GUID is "".
            vals["ppDiglotSecondaryProjectGuid"] = ppDiglotSecondaryProject.SelectedItem != null ? ((ScrText)ppDiglotSecondaryProject.SelectedItem).Guid.Id : "";

            vals["CustomPODWidth"] = customPODWidth;
            vals["CustomPODHeight"] = customPODHeight;

            // ppIDME is "Yes" only when the region combo has a selected item reading exactly
            // "Middle East"; typed text with no selected item gives "No".
            if (ppIDVersionRegion.SelectedItem != null && ppIDVersionRegion.SelectedItem.ToString() == "Middle East")
            {
                vals["ppIDME"] = "Yes";
            }
            else
            {
                vals["ppIDME"] = "No";
            }

            // Outside CJK Grid jobs the CJK layout is forced to Horizontal, so the check below
            // then always takes its else branch.
            if (GetSelectedJobType() != JobTypes.CJKGrid)
            {
                vals["ppChineseJapaneseLayout"] = "Horizontal"; // forcibly set to default
            }

            // Vertical layout forces right-to-left binding; any other layout forces header
            // location "Top". Example: a Standard job gets "Horizontal" above and therefore "Top"
            // here, whatever the form shows.
            if (vals["ppChineseJapaneseLayout"] == "Vertical")
            {
                vals["ppPageBinding"] = "Right to Left"; // forcibly set to default
            }
            else
            {
                vals["ppHeaderLocation"] = "Top"; // forcibly set to default
            }

            // Version stamps are written last so no control value can override them.
            vals["ppPADataVersion"] = PAGlobal.AppDataVersion;
            vals["ppPAProgramVersion"] = PAGlobal.AppVersion;

            return vals;
        }

        /// <summary>
        /// Gets the control values of all the ppControls as a collection of key/value pairs.
        /// </summary>
        /// <param name="useID">should we really get the font family name from ID, if installed
        /// Can be false when creating a stylesheet on some other machine.
        /// When false we might be in a batch process, where font issues should be handled separately</param>
        /// <returns>Dictionary of key/value pairs for all the ppControls</returns>
        private Dictionary<string, string> GetControlValues(Boolean useID)
        {
            Dictionary<string, string> vals = new Dictionary<string, string>();
            // adjustedUseID starts as useID and is only ever lowered: when the chosen InDesign
            // cannot be made to run, font names fall back to the local catalog lookup instead of
            // querying InDesign.
            Boolean adjustedUseID = useID;
            if (useID)
            {
                if (!EnsureIDIsRunning())
                    adjustedUseID = false;
            }
            // Each control adds its own key; some cases below also add derived "ss" or "mm" keys
            // under the same base name.
            foreach (Control control in ppControls.Values)
            {
                if (control.Name == "ppPtwProject" || control.Name == "ppDiglotSecondaryProject")
                {
                    // Project combos hold ScrText objects; the project name is saved, or "" when
                    // nothing is selected.
                    vals[control.Name] = ((ScrText)((ComboBox)control).SelectedItem)?.Name ?? "";
                }
                else
                {
                    switch (control.Name)
                    {
                        case "ppDiglotAlignmentOptions":
                        case "ppDiglotRunningHeaderSource":
                        case "ppDiglotPgNumSource":
                        case "ppDiglotColumnLayout":
                        case "ppHeaderReferenceHandling":
                        case "ppFNoteNumbering":
                        case "ppEFNoteNumbering":
                        case "ppXRefNumbering":
                        case "ppJobType":
                        case "ppFirstPageHeaders":
                            // These combos hold ListItem entries; the stored value is the item's
                            // Key (for example "Primary Text" rather than the localized "Primary"
                            // label), and null when nothing is selected.
                            vals[control.Name] = ((ListItem)((ComboBox)control).SelectedItem)?.Key.ToString();
                            break;

                        case "ppHeaderInsideLP":
                        case "ppHeaderCenterLP":
                        case "ppHeaderOutsideLP":
                        case "ppHeaderInsideRP":
                        case "ppHeaderCenterRP":
                        case "ppHeaderOutsideRP":
                        case "ppFooterInside":
                        case "ppFooterCenter":
                        case "ppFooterOutside":
                            // Header and footer combos also accept typed text: with no ListItem
                            // selected, the typed text is stored in place of a key.
                            ListItem selectedItem = (ListItem)((ComboBox)control).SelectedItem;
                            vals[control.Name] = selectedItem == null ? control.Text : selectedItem.Key.ToString();
                            break;

                        case "ppRunningHeaderConsecutiveSeparator":
                        case "ppRunningHeaderNonConsecutiveSeparator":
                        case "ppRunningHeaderNonConsecutiveSeparatorVerseOnly":
                        case "ppRunningHeaderChapterVerseSeparator":
                        case "ppRunningHeaderBookNameChapterSeparator":
                        case "ppConcContinuationChar":
                            // this is a critical point for white space in the user entered running header
                            // separator: we do NOT want to trim this...
                            // otherwise the Job can load blank one or more of these
                            vals[control.Name] = control.Text;
                            break;

                        case "ppFNoteCallerSequence":
                        case "ppXRefCallerSequence":
                        case "ppEFNoteCallerSequence":
                            // For caller sequences the "ss" entry always gets an actual sequence,
                            // while the pp entry keeps "" to stand for the project default.
                            string ppFieldName = control.Name;
                            string defaultValue = TaggedTextUtilities.GetDefaultCallerSequence(ppFieldName, scrText);
                            // Substring(2) drops the "pp" prefix, so ppXRefCallerSequence pairs
                            // with ssXRefCallerSequence.
                            string stvFieldName = "ss" + ppFieldName.Substring(2);
                            // Example: text equal to the default, or empty, gives
                            // ppFNoteCallerSequence = "" and ssFNoteCallerSequence = the default;
                            // a custom sequence is written to both keys.
                            if (control.Text == defaultValue || control.Text == "")
                            {
                                vals[ppFieldName] = "";
                                vals[stvFieldName] = defaultValue;
                            }
                            else
                            {
                                vals[ppFieldName] = control.Text;
                                vals[stvFieldName] = control.Text;
                            }

                            break;

                        default:
                            // Any control whose name ends in "FontName" is treated as a font
                            // family field, whatever its control type.
                            if (control.Name.EndsWith("FontName", StringComparison.Ordinal))
                            {
                                if (adjustedUseID)
                                {
                                    // InDesign is asked about the typed name; when it knows the
                                    // font, its family name is stored instead of the user's text.
                                    InDesign.Font font = FontUtilities.AdobeFont(PAGlobal.IDApp, control.Text);
                                    if (font != null)
                                    {
                                        vals[control.Name] = font.FontFamily;
                                    }
                                    else
                                    {
                                        // The typed name is still stored, so the user's choice is
                                        // kept even though InDesign does not report it.
                                        vals[control.Name] = control.Text;
                                        // The prompt is shown once per unrecognized name in this
                                        // pass, since unrecognizedFonts is reset in
                                        // GatherUserChoices.
                                        if (!unrecognizedFonts.Contains(control.Text))
                                        {
                                            unrecognizedFonts.Add(control.Text);
                                            // The English text is passed along with the localized
                                            // one to TestableMessageBox.
                                            string message = string.Format("The \"{0}\" font does not seem to be available in InDesign. Maybe you need to install it on your computer. " +
                                                                           "Maybe you need to restart your computer. Do you wish to continue?", control.Text);
                                            string localizedMessage = String.Format((NetLoc.Localizer.Str("The \"{0}\" font does not seem to be available in InDesign. " +
                                                                                                          "Maybe you need to install it on your computer. Maybe you need to restart your computer. Do you wish to continue?")), control.Text);
                                            if (DialogResult.No == UI.TestableMessageBox(message, localizedMessage, NetLoc.Localizer.Str("Unrecognized Font"),
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Error))
                                            {
                                                // Answering No aborts the whole gather by throwing
                                                // QuietPACancel, so the caller gets no dictionary at
                                                // all.
                                                throw new QuietPACancel("The user opted to go back to fix the font.");
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // Without InDesign, the name is mapped through the local font
                                    // catalog instead.
                                    vals[control.Name] = FontFamilyName(control.Text);
                                }
                            }
                            else if (control is RadioButton rb)
                            {
                                // Radio buttons, check boxes and checked group boxes are all
                                // stored as "Yes" or "No".
                                vals[control.Name] = rb.Checked ? "Yes" : "No";
                            }
                            else if (control is CheckBox cb)
                            {
                                vals[control.Name] = cb.Checked ? "Yes" : "No";
                            }
                            else if (control is CheckedGroupBox cgb)
                            {
                                vals[control.Name] = cgb.Checked ? "Yes" : "No";
                            }
                            else if (control is MeasurementTextBox mb)
                            {
                                // The pp key keeps the box's own internal value, trimmed of
                                // surrounding white space.
                                vals[control.Name] = mb.GetInternalValue().Trim();
                                var defUnit = JobSpecificationsFormConfiguration.GetDefaultUnit(mb.Name);
                                // A line-based default unit is swapped for points, so the "ss"
                                // value is never expressed in lines.
                                if (defUnit == MeasuringUnits.MuLines)
                                {
                                    defUnit = MeasuringUnits.MuPoints;
                                }
                                // The "ss" value is the standardized number in invariant culture
                                // plus a space and the unit suffix; Trim drops the trailing space
                                // when the suffix is empty, so the value is then just the number.
                                vals["ss" + control.Name.Substring(2)] = (mb.GetStandardizedValue(defUnit).ToString(CultureInfo.InvariantCulture) + " " + UnitUtilities.GetMeasuringUnitSuffix(defUnit)).Trim();
                                // Only length-like units get an "mm" entry; unitless, percent,
                                // per-mille and degree values have no millimetre form.
                                if (defUnit != MeasuringUnits.MuNone && defUnit != MeasuringUnits.MuPercent && defUnit != MeasuringUnits.MuPerMille && defUnit != MeasuringUnits.MuDegrees)
                                {
                                    // F6 with the invariant culture always gives six decimals and
                                    // a period, so 25.4 is written as "25.400000".
                                    vals["mm" + control.Name.Substring(2)] = mb.GetStandardizedValue(MeasuringUnits.MuMillimeters).ToString("F6", CultureInfo.InvariantCulture);
                                }
                            }
                            else
                            {
                                // Any other pp control contributes its raw text.
                                vals[control.Name] = control.Text;
                            }

                            break;
                    }
                }
            }

            // The saved stylesheet choice is a field, not a control, so it is added after the
            // loop.
            vals[nameof(ppUseSavedStylesheet)] = ppUseSavedStylesheet;
            return vals;
        }

        /// <summary>
        /// The font name typed (or obtained from the dialog) may be the display name, but we need the
        /// fontFamilyName in the StVars file, so we search for matches and return the fontFamilyName;
        /// </summary>
        /// <param name="fontName">The font name typed in or selected by the user</param>
        /// <returns>The fontFamilyName of the typed/selected font</returns>
        private string FontFamilyName(string fontName)
        {
            // A name matches either a family name, returned unchanged, or a style's native full
            // name, which maps to its family; the first match in catalog order wins.
            foreach (FontFamilyItem fontFamilyItem in currentFontCatalog.Values)
            {
                if (fontFamilyItem.FontFamilyName == fontName)
                {
                    return fontName;
                }

                foreach (FontStyleItem fontStyleItem in fontFamilyItem.FontStyleList.Values)
                {
                    if (fontStyleItem.FullNameNative == fontName)
                    {
                        return fontFamilyItem.FontFamilyName;
                    }
                }
            }

            // Names not found in the catalog pass through unchanged.
            return fontName;
        }

        /// <summary>
        /// Returns true when InDesign is running and matches the selected release, and also the
        /// region unless the AllowAllRegions setting is "True"; otherwise it tries once to restart
        /// it as the selected version. Error markers on both boxes are cleared first and then set
        /// for each problem found.
        /// </summary>
        private Boolean EnsureIDIsRunning()
        {
            bool retVal = true;
            this.errorProviderForm.SetError(ppIDVersion, null);
            this.errorProviderForm.SetError(ppIDVersionRegion, null);
            IDApplicationVersion userSelected = UserSelectedIDVersion();
            // A missing release or region is a hard failure that returns before any attempt to
            // start or restart InDesign.
            if (userSelected.IDRelease == IDReleases.None)
            {
                this.errorProviderForm.SetError(ppIDVersion,
                    NetLoc.Localizer.Str("An InDesign version must be specified."));
                return false;
            }
            if (userSelected.IDRegion == IDRegions.None)
            {
                this.errorProviderForm.SetError(ppIDVersionRegion,
                    NetLoc.Localizer.Str("An InDesign region must be specified."));
                return false;
            }
            // If some InDesign instance is already running, nothing is started here; whether it is
            // the right one is checked next.
            if (!IDUtilities.IsIDAppRunning() &&
                !IDUtilities.FindOrCreateIdAppObject(UserSelectedIDVersion()))
            {
                retVal = false;
            }
            if (retVal)
            {
                // PAGlobal.IDVersion describes the running instance; comparing its names with the
                // combo texts detects a mismatch, which is both shown on the form and logged.
                if (PAGlobal.IDVersion.ReleaseName != ppIDVersion.Text)
                {
                    retVal = false;
                    errorProviderForm.SetError(ppIDVersion, NetLoc.Localizer.Str("Wrong version of InDesign is running: ")
                                                            + PAGlobal.IDVersion.ReleaseName);
                    ErrorUtils.LogParameters("PAGlobal.IDVersion.ReleaseName", PAGlobal.IDVersion.ReleaseName,
                        "ppIDVersion.Text", ppIDVersion.Text);
                }
                // A region mismatch is tolerated when the General/AllowAllRegions setting is
                // exactly "True".
                if (PAGlobal.IDVersion.RegionName != ppIDVersionRegion.Text &&
                    PAGlobal.AppSettings.GetSetting("General", "AllowAllRegions", "False") != "True")
                {
                    retVal = false;
                    errorProviderForm.SetError(ppIDVersionRegion, NetLoc.Localizer.Str("Wrong version of InDesign is running: ")
                                                                  + PAGlobal.IDVersion.RegionName);
                    ErrorUtils.LogParameters("PAGlobal.IDVersion.RegionName", PAGlobal.IDVersion.RegionName,
                        "ppIDVersionRegion.Text", ppIDVersionRegion.Text);
                }
            }
            // On any failure, unless the user refused elevation, the running instance is shut down
            // with the ask-to-save option and the selected version is started once; success clears
            // the errors set above.
            if (!retVal && !PAUtilities.UserRefusedElevation)
            {
                if (PAGlobal.IDApp != null)
                {
                    IDUtilities.ShutdownInDesign(idSaveOptions.idAsk);
                }
                if (IDUtilities.FindOrCreateIdAppObject(UserSelectedIDVersion()))
                {
                    retVal = true;
                    this.errorProviderForm.SetError(ppIDVersion, null);
                    this.errorProviderForm.SetError(ppIDVersionRegion, null);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Check the important fields of the top area before trying to create the documents.
        /// </summary>
        /// <returns>true if OK</returns>
        private Boolean ValidateTopFields()
        {
            // Every check runs and marks its own error rather than stopping at the first; scrText
            // is read directly, so a project must be loaded before calling.
            bool retVal = true;

            // Validate that Middle East InDesign is selected for a Right-to-Left project
            if (scrText.Language.RightToLeft && ppIDVersionRegion.Text != "Middle East")
            {
                // A right-to-left project with any region other than "Middle East" fails
                // validation.
                errorProviderForm.SetError(ppIDVersionRegion, NetLoc.Localizer.Str("Right-to-Left languages require InDesign Middle East."));
                retVal = false;
            }

            IDApplicationVersion selectedVersion = UserSelectedIDVersion();
            // Arabic-script projects on a Middle East release older than ID2024 get a warning:
            // Cancel aborts through QuietPACancel, No fails validation, Yes continues.
            if (selectedVersion.IDRegion == IDRegions.ME && selectedVersion.IDRelease < IDReleases.ID2024 &&
                LocaleUtilities.LooksLikeArabicScript(scrText))
            {
                DialogResult dlgRslt = WarningForm.ShowWarning("It looks like this is an Arabic script typesetting job. " +
                                                               "InDesign 2024 works best but you have selected an older version of InDesign. Is this OK?",
                    NetLoc.Localizer.Str("It looks like this is an Arabic script typesetting job. " +
                                         "InDesign 2024 works best but you have selected an older version of InDesign. Is this OK?"),
                    NetLoc.Localizer.Str("Arabic Script"), MessageBoxButtons.YesNoCancel, this.Job, WarningForm.WarningKey.ArabicScript2024);
                if (dlgRslt == DialogResult.Cancel)
                {
                    throw new QuietPACancel("Arabic typesetting should be done with ID 2024 or later.");
                }
                else if (dlgRslt == DialogResult.No)
                {
                    retVal = false;
                    errorProviderForm.SetError(ppIDVersion, NetLoc.Localizer.Str("Arabic script requires ID 2024."));
                }
            }

            // INDD-501 Validate that Middle East InDesign is selected for a Right-to-Left project where the secondary job uses Middle East ID.
            if (ppDiglot.Checked && ppDiglot.Enabled && ppDiglotSecondaryProject.Text != "" &&
                ppDiglotSecondaryProjectJob.Text != "")
            {
                // The secondary project combo's SelectedItem is checked for null even though its
                // text is non-empty, since typed text need not be a selected ScrText.
                var selectedSecondaryProject = (ScrText) ppDiglotSecondaryProject.SelectedItem;
                if (selectedSecondaryProject != null)
                {
                    string secondaryJob = ppDiglotSecondaryProjectJob.Text;
                    if (!string.IsNullOrWhiteSpace(secondaryJob))
                    {
                        // A Job is built for the secondary job name to read its saved region; a
                        // Middle East secondary requires this job to use the Middle East region as
                        // well.
                        var sJob = new Job(secondaryJob, selectedSecondaryProject);
                        if (sJob.JobSpecs.GetValue("ppIDVersionRegion")
                            == "Middle East" && selectedVersion.IDRegion != IDRegions.ME)
                        {
                            errorProviderForm.SetError(ppIDVersionRegion, NetLoc.Localizer.Str("The secondary job uses the Middle East version of InDesign. This job needs to do the same."));
                            retVal = false;
                        }
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Creates a new IDApplicationVersion based on the current setting in the dialog
        /// box. Doesn't specify the Realease, region, or Script Type unless the user has
        /// selected one.
        /// </summary>
        /// <returns></returns>
        private IDApplicationVersion UserSelectedIDVersion()
        {
            // Built from the combo texts alone, so the result changes as soon as either combo's
            // text changes.
            return new IDApplicationVersion(ppIDVersion.Text, ppIDVersionRegion.Text);
        }

        private IDReleases UserSelectedIDRelease()
        {
            // Only the release text is parsed; the region plays no part in the result.
            return new IDApplicationVersion(ppIDVersion.Text).IDRelease;
        }

        #region Misc Control Code

        /// <summary>
        /// Populates the specification combo boxes (ID Version, Layout, Threads, Side Repeat, Title Page Icon).
        /// </summary>
        private void PopulateSpecificationComboBoxes()
        {
            // Release names for enum values of at least 6, reversed so the highest enum value
            // comes first.
            List<object> idVers = Enum.GetValues(typeof(IDReleases)).Cast<IDReleases>()
                .Where(i => (int)i >= 6).Select(i => new IDApplicationVersion(i).ReleaseName).Reverse().ToList<object>();
            // we need to do this little trick to get the newest version first AND the default (first) version set correctly.
            if (!idVers[0].ToString().Contains("ID 2026"))
            {
                idVers.Add(idVers[0]);
                idVers = idVers.Skip(1).ToList();
            }
            ppIDVersion.Items.AddRange(idVers.ToArray());
            // These region strings must match the literals compared elsewhere in this file, such
            // as "Middle East" and "CJK".
            ppIDVersionRegion.Items.AddRange(new object[] { "Roman", "Middle East", "CJK" });

            // The job type list depends on the region combo's current text, so CJK Grid is offered
            // only if that text already reads "CJK".
            PopulateJobTypeCombo();

            PopulateFontCombos();

            ppNumberOfColumns.Items.AddRange(new object[] { "1", "2" });
            ppGridStartingPoint.Items.AddRange(new object[] { "Top/Outside", "Top/Inside", "Bottom/Outside", "Bottom/Inside",
                "Center Vertically", "Center Horizontally", "Center Completely" });

            ppChineseJapaneseLayout.Items.AddRange(new object[] { "Horizontal", "Vertical" });

            NumberScripts.NumberScripts.PopulateNumberScriptCombo(ppChapterNumberScriptName);
            NumberScripts.NumberScripts.PopulateNumberScriptCombo(ppVerseNumberScriptName);

            ppChapterNumber.Items.AddRange(new object[] { "Drop Cap", "Heading", "Inline" });
            ppPsalmsChapterNumber.Items.AddRange(new object[] { "Heading", "Drop Cap", "Inline" });

            PopulateNoteStyleCombo();
            PopulateNoteSequenceCombos();

            ppMarginalVersesPoetryMarkers.Items.AddRange(new object[] {
                "Show markers for all verses in poetry", "Show markers only in middle of poetic paragraph/line" });

            ppMarginalVersesToShow.Items.AddRange(new object[] {"All Verses",
                "Only those in the Middle of Paragraph"});

            ppMarginalVersesLocation.Items.AddRange(new object[] {"Show To Left", "Show To Right", "Show Outside", "Show Inside"});
            ppCJKNoteStyle.Items.AddRange(new object[] { "Inline", "Bottom" });
            ppKern.Items.AddRange(new object[] { "Optical", "Metrics", "None" });

            // The composer list depends on the job type and the release, so it is filled after the
            // job type combo.
            PopulateComposers();

            AddItemsToHyphenationCombo();
            PopulateLanguages();
            ppHindiDigits.Items.AddRange(new object[] { "Default", "Arabic", "Hindi", "Farsi" });
            ppCharacterDirection.Items.AddRange(new object[] { "Default", "Left To Right", "Right To Left" });
            ppDiacriticPositioning.Items.AddRange(new object[] { "OpenType", "None", "Loose", "Normal", "Tight" });

            ppParagraphJustification.Items.AddRange(new object[] { "Naskh", "Arabic", "Standard" });

            ppPageBinding.Items.AddRange(new object[] { "Right to Left", "Left to Right" });
            NumberScripts.NumberScripts.PopulateNumberScriptCombo(ppPageNumberScriptName);

            ppHeaderLocation.Items.AddRange(new object[] { "Top", "Outside" });
            PopulateHeaderFooterCombos();
            // The ListItem keys are enum values; GetControlValues stores Key.ToString(), so the
            // saved value is the enum name, not the localized label.
            ppHeaderReferenceHandling.Items.AddRange(new object[] { new ListItem(NetLoc.Localizer.Str("Header contains the reference for the partial verse"), HeaderContentsEnum.PartialVerseYes),
                new ListItem(NetLoc.Localizer.Str("Header contains the first reference on the page"), HeaderContentsEnum.PartialVerseNo)});
            ppFirstPageHeaders.Items.AddRange(new object[] { new ListItem(NetLoc.Localizer.Str("Page Number in Footer"), FirstPageHeadersOptions.FooterPageNumber),
                new ListItem(NetLoc.Localizer.Str("No Headers or Footers"), FirstPageHeadersOptions.NoHeaders),
                new ListItem(NetLoc.Localizer.Str("Normal Headers and Footers"), FirstPageHeadersOptions.NormalHeaders)});
            ppConcContinuationCharLoc.Items.AddRange(new object[] { "Before", "After" });
            ppConcNumberOfColumns.Items.AddRange(new object[] {"1", "2", "3", "4", "5"});

            // BeginUpdate and EndUpdate suspend redrawing while the items are added one at a time.
            ppDiglotAlignmentOptions.BeginUpdate();
            ppDiglotAlignmentOptions.Items.Add(new ListItem(NetLoc.Localizer.Str("Chapters + Sections"), "Align Chapters and Section Breaks"));
            ppDiglotAlignmentOptions.Items.Add(new ListItem(NetLoc.Localizer.Str("Chapters + Paragraphs"), "Align Chapters and Verse Paragraphs"));
            ppDiglotAlignmentOptions.Items.Add(new ListItem(NetLoc.Localizer.Str("Chapters"), "Align Chapters"));
            ppDiglotAlignmentOptions.Items.Add(new ListItem(NetLoc.Localizer.Str("Columns"), "Align Top of Columns"));
            // The "None" alignment entry has the same text for its label and its key.
            ppDiglotAlignmentOptions.Items.Add(new ListItem(NetLoc.Localizer.Str("None"), (object)"None"));
            ppDiglotAlignmentOptions.EndUpdate();

            ppDiglotRunningHeaderSource.BeginUpdate();
            // 11.4 IM2 if changing these names again, remember DiglotHeaderPageFields2_1.HeadRefJSX()
            ppDiglotRunningHeaderSource.Items.Add(new ListItem(NetLoc.Localizer.Str("Primary"), "Primary Text"));
            ppDiglotRunningHeaderSource.Items.Add(new ListItem(NetLoc.Localizer.Str("Secondary"), "Secondary Text"));
            ppDiglotRunningHeaderSource.Items.Add(new ListItem(NetLoc.Localizer.Str("Outside"), "Text In Page Outside Column"));
            ppDiglotRunningHeaderSource.EndUpdate();

            ppDiglotPgNumSource.BeginUpdate();
            ppDiglotPgNumSource.Items.Add(new ListItem(NetLoc.Localizer.Str("Primary"), "Primary Text"));
            ppDiglotPgNumSource.Items.Add(new ListItem(NetLoc.Localizer.Str("Secondary"), "Secondary Text"));
            ppDiglotPgNumSource.EndUpdate();

            ppDiglotColumnLayout.BeginUpdate();
            ppDiglotColumnLayout.Items.Add(new ListItem(NetLoc.Localizer.Str("Primary Left"), "Primary Text in left column"));
            ppDiglotColumnLayout.Items.Add(new ListItem(NetLoc.Localizer.Str("Primary Outside"), "Primary Text in outside column"));
            ppDiglotColumnLayout.EndUpdate();
        }

        /// <summary>
        /// jobTypes combo will be populated differently in different cases, depending on the ID version in use and the
        /// project language.  This function updates the combo to match current needs.
        /// </summary>
        private void PopulateJobTypeCombo()
        {
            ppJobType.BeginUpdate();
            // The text is read before Items.Clear so the choice can be put back once the list is
            // rebuilt.
            string currChoice = ppJobType.Text; // in case we need to change the language and not loose choice.
            ppJobType.Items.Clear();
            ppJobType.Items.Add(new ListItem(NetLoc.Localizer.Str("Standard"), JobTypes.Standard));
            // CJK Grid is offered only while the region reads "CJK"; a CJK Grid choice under any
            // other region reverts to "Standard".
            if (ppIDVersionRegion.Text == "CJK")
            {
                ppJobType.Items.Add(new ListItem(NetLoc.Localizer.Str("CJK Grid"), JobTypes.CJKGrid));
            }
            else if (currChoice == "CJK Grid")
            {
                currChoice = "Standard"; // if the region no longer allows it, must revert to something else.
            }

            // The two custom layout types are always offered, after Standard and any CJK Grid
            // entry.
            ppJobType.Items.AddRange(new object[] { new ListItem(NetLoc.Localizer.Str("Custom Layout - Standard"), JobTypes.CustomLayoutStandard),
                                                    new ListItem(NetLoc.Localizer.Str("Custom Layout - Extended"), JobTypes.CustomLayoutExtended)});

            // reset to previous value if now valid
            if (currChoice != "")
            {
                ppJobType.Text = currChoice;
            }
            ppJobType.EndUpdate();
        }

        private void PopulateLanguages()
        {
            // "Other" always comes first, followed by every language key that has hyphenation
            // data, in the dictionary's order.
            ppLanguage.Items.Clear();
            ppLanguage.Items.Add("Other");
            PublishingAssistant.Utilities.LocaleUtilities.HyphenationLanguages.Keys.ToList().ForEach(x => ppLanguage.Items.Add(x));
        }

        /// <summary>
        /// NR Composers will be populated differently in different cases, depending on the ID version in use and the
        /// job type.  This function updates the combo to match current needs.
        /// </summary>
        private void PopulateComposers()
        {
            // The text is read before Items.Clear so the choice can be reselected in the new list.
            string currChoice = ppNRComposer.Text;  // in case we need to change the layout and not loose choice.
            ppNRComposer.Items.Clear();
            // CJK Grid jobs get only the two Japanese composers; a prior choice outside them falls
            // back to the first.
            if (GetSelectedJobType() == JobTypes.CJKGrid)
            {
                ppNRComposer.Items.AddRange(new object[] { "Adobe Japanese Paragraph Composer",
                                                            "Adobe Japanese Single-line Composer" });

                if (ppNRComposer.Items.Contains(currChoice))
                {
                    ppNRComposer.SelectedItem = currChoice;
                }
                else
                {
                    ppNRComposer.SelectedIndex = 0;
                }
            }
            else if ((int)UserSelectedIDRelease() >= 5)
            {
                // The Graphite composer is added as a fifth entry only for CC2019 or CS55 and only
                // while ShowSILGraphiteComposer is on.
                if ((UserSelectedIDRelease() == IDReleases.CC2019 || UserSelectedIDRelease() == IDReleases.CS55) &&
                    PAGlobal.AppSettings.ShowSILGraphiteComposer)
                {
                    ppNRComposer.Items.AddRange(new object[] { "Adobe Paragraph Composer",
                                                            "Adobe Single-line Composer",
                                                            "Adobe World-Ready Paragraph Composer (CS4 and later)",
                                                            "Adobe World-Ready Single-line Composer (CS4 and later)",
                                                            "SIL Graphite Single-line Composer"});
                }
                else
                {
                    ppNRComposer.Items.AddRange(new object[] { "Adobe Paragraph Composer",
                                                            "Adobe Single-line Composer",
                                                            "Adobe World-Ready Paragraph Composer (CS4 and later)",
                                                            "Adobe World-Ready Single-line Composer (CS4 and later)"});
                }

                // set previous selection (if there is one) after recreating composers list.
                if (ppNRComposer.Items.Contains(currChoice))
                {
                    // Returning here skips the page binding reset below, so keeping the composer
                    // also keeps the binding.
                    ppNRComposer.SelectedItem = currChoice;
                    return;
                }

                // A current value of "Non-Roman Composer", which is not in the list, is mapped to
                // the World-Ready Paragraph Composer.
                if (currChoice == "Non-Roman Composer")
                {
                    ppNRComposer.SelectedItem = "Adobe World-Ready Paragraph Composer (CS4 and later)";
                }
                else
                {
                    // When the prior choice cannot be kept, the first composer is selected and, if
                    // page binding has items, the binding is also reset to its first item.
                    ppNRComposer.SelectedIndex = 0;
                    if (ppPageBinding.Items.Count > 0)
                    {
                        ppPageBinding.SelectedIndex = 0;
                    }
                }

            }
            else
            {
                // Releases whose enum value is below 5 get the same four composers and never the
                // Graphite one.
                ppNRComposer.Items.AddRange(new object[] { "Adobe Paragraph Composer",
                                                           "Adobe Single-line Composer",
                                                           "Adobe World-Ready Paragraph Composer (CS4 and later)",
                                                           "Adobe World-Ready Single-line Composer (CS4 and later)"});

                // set previous selection (if there is one) after recreaing composers list.
                if (ppNRComposer.Items.Contains(currChoice))
                {
                    ppNRComposer.SelectedItem = currChoice;
                    return;
                }

                if (currChoice == "Non-Roman Composer")
                {
                    ppNRComposer.SelectedItem = "Adobe World-Ready Paragraph Composer (CS4 and later)";
                }
                else
                {
                    ppNRComposer.SelectedIndex = 0;
                    if (ppPageBinding.Items.Count > 0)
                    {
                        ppPageBinding.SelectedIndex = 0;
                    }
                }

            }
        }
        #endregion
        #region Other Form Events

        /// <summary>
        /// Configures the font style the combo boxes. They must be treated specially because their entries need
        /// to depend on the selected font family.
        /// </summary>
        private void ConfigureFontStyleComboBoxes()
        {
            // The style boxes listed here do not get FontStyle_SelectedIndexChanged; every other
            // FontStyle field does.
            HashSet<FontStyleComboBox> noFakeItalicBold = new HashSet<FontStyleComboBox>();
            noFakeItalicBold.Add(ppItalicFaceName);
            noFakeItalicBold.Add(ppBoldFaceName);
            noFakeItalicBold.Add(ppBoldItalicFaceName);
            noFakeItalicBold.Add(ppItalicFaceNameNotes);
            noFakeItalicBold.Add(ppBoldFaceNameNotes);
            noFakeItalicBold.Add(ppItalicFakeBase);
            noFakeItalicBold.Add(ppBoldFakeBase);
            noFakeItalicBold.Add(ppBoldItalicFakeBase);
            noFakeItalicBold.Add(ppItalicFakeBaseNotes);
            noFakeItalicBold.Add(ppBoldFakeBaseNotes);

            // Every field configured as a FontStyle is linked to the family box named by
            // GetStyleReferenceFont; the casts throw if a configured name is not a control of the
            // expected combo type.
            foreach (string fieldName in JobSpecificationsFormConfiguration.GetFieldNamesOfType(SpecType.FontStyle))
            {
                FontStyleComboBox thisBox = (FontStyleComboBox)FormUtilities.FindSubControlByName(fieldName, this);
                FontFamilyComboBox parentBox =
                    (FontFamilyComboBox)FormUtilities.FindSubControlByName(JobSpecificationsFormConfiguration.GetStyleReferenceFont(fieldName), this);
                thisBox.LinkedFontFamilyComboBox = parentBox;
                // A family box can feed several style boxes, and each link adds its own handler,
                // so one family change repopulates every dependent style box.
                parentBox.SelectedIndexChanged += delegate (object sender, EventArgs args)
                {
                    PopulateFontStyleCombo(parentBox, thisBox);
                };
                if (!noFakeItalicBold.Contains(thisBox))
                {
                    thisBox.SelectedIndexChanged += FontStyle_SelectedIndexChanged;
                }
            }
        }
        #endregion
    }
}
