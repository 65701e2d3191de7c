/*
 * Event handlers for the job specifications form that tie template selection, font and style combo
 * boxes, composer options, tab order and menu commands to the form's state. Many combo handlers
 * use one rule: when the user changes a main box, each dependent box that still held the main
 * box's PreviousText takes the new value, so boxes the user set apart keep their own values. These
 * handlers skip that step while programmaticChanges is true or programmaticFontChange is nonzero.
 * The style handlers all use ShowHideFakeFields to show the "+Fake" base, weight and skew fields.
 * Template choices and menu commands run their work through ClickExecute.
 */
using NetLoc;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms
{
    public partial class JobSpecificationsForm : Form
    {
        /// <summary>
        /// CheckedChanged fires for both the newly checked and the newly unchecked radio, so
        /// SelectTemplate runs with false or true each time, but ppUseSavedStylesheet is only set
        /// when this radio becomes checked.
        /// </summary>
        private void radioButtonNoTemplate_CheckedChanged(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                if (radioButtonNoTemplate.Checked)
                    ppUseSavedStylesheet = "None";
                SelectTemplate(radioButtonNoTemplate.Checked);
            }, false);
        }

        /// <summary>
        /// Same pattern as the "None" radio: the stylesheet becomes "Current" only on check, while
        /// SelectTemplate is told the checked state either way.
        /// </summary>
        private void radioButtonCurrentTxt_CheckedChanged(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                if (radioButtonCurrentTxt.Checked)
                    ppUseSavedStylesheet = "Current";
                SelectTemplate(radioButtonCurrentTxt.Checked);
            }, false);
        }

        /// <summary>
        /// Choosing a list entry alone only calls SelectTemplate(false); the template is shown as
        /// applied only after uiApplyTemplateButton_Click.
        /// </summary>
        private void uiTemplatesListBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                SelectTemplate(false);
            }, false);
        }

        /// <summary>
        /// The notes italic face box follows the enabled state of its font box, unless its name is
        /// listed in disabledControlNames, which keeps it disabled whatever the font box does.
        /// </summary>
        private void ppItalicFontNameNotes_EnabledChanged(object sender, EventArgs e)
        {
            ppItalicFaceNameNotes.Enabled = ((Control)sender).Enabled && !disabledControlNames.Contains("ppItalicFaceNameNotes");
        }

        /// <summary>
        /// Same rule as the italic handler, for the notes bold face box.
        /// </summary>
        private void ppBoldFontNameNotes_EnabledChanged(object sender, EventArgs e)
        {
            ppBoldFaceNameNotes.Enabled = ((Control)sender).Enabled && !disabledControlNames.Contains("ppBoldFaceNameNotes");
        }

        /// <summary>
        /// Assigns TabIndex values in the order given by TabOrderTable, numbering controls
        /// separately within each container. levelLists maps a container's Name to the last index
        /// used inside it, and the form starts at -1 so its first child gets 0.
        /// </summary>
        private void SetTabOrder()
        {
            var tabOrder = JobSpecificationsFormConfiguration.TabOrderTable();
            var levelLists = new Dictionary<string, int>();
            levelLists.Add(this.Name, -1);
            foreach (var name in tabOrder)
            {
                var control = FormUtilities.FindSubControlByName(name, this);
                // Names in the table that match no control on the form are skipped and use no
                // index.
                if (control == null)
                    continue;
                var parent = control.Parent;
                // Walks up from the control until it reaches a container already in levelLists.
                // Each new container on the way gets a counter of 0, and the container itself is
                // then numbered within its parent. Example: textbox A inside panel P on form F,
                // table [A, B]. A gets 0 and levelLists[P] becomes 0. P then gets 0 within F. B,
                // also in P, gets 1.
                while (true)
                {
                    if (levelLists.ContainsKey(parent.Name))
                    {
                        control.TabIndex = levelLists[parent.Name] + 1;
                        levelLists[parent.Name] = control.TabIndex;
                        break; // While
                    }
                    else
                    {
                        control.TabIndex = 0;
                        levelLists[parent.Name] = 0;
                        control = parent;
                        parent = control.Parent;
                    }
                }
            }
        }

        /// <summary>
        /// Each menu handler below passes a MenuUtilities action to ClickExecute; the second
        /// argument differs between handlers and is passed as given.
        /// </summary>
        private void createSRServerReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.CreateSRServerReport, true);
        }

        private void AddMissingCatalogLinksToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.AddMissingCatalogLinks, true);
        }

        private void BackupSRServerDataToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.BackupSRServerData();
            }, true);
        }

        /// <summary>
        /// The verse and page number script boxes follow the chapter box only if they still held
        /// its previous value. Example: all three were "Latin" and chapter changes to "Arabic", so
        /// both follow; a verse box set to "Roman" stays as it is.
        /// </summary>
        private void ppChapterNumberScriptName_SelectedIndexChanged(object sender, EventArgs e)
        {
            var newComboBoxValue = ppChapterNumberScriptName.Text;

            if (!programmaticChanges)
            {
                if (ppVerseNumberScriptName.Text == ppChapterNumberScriptName.PreviousText)
                    ppVerseNumberScriptName.Text = newComboBoxValue;

                if (ppPageNumberScriptName.Text == ppChapterNumberScriptName.PreviousText)
                    ppPageNumberScriptName.Text = newComboBoxValue;
            }
        }

        /// <summary>
        /// The notes bold and italic fonts follow the notes regular font under the same
        /// previous-value rule, and not while code is changing fonts.
        /// </summary>
        private void ppFontNoteName_SelectedIndexChanged(object sender, EventArgs e)
        {
            var newFont = ppFontNoteName.Text;
            if (!programmaticChanges && programmaticFontChange == 0)
            {
                if (ppBoldFontNameNotes.Text == ppFontNoteName.PreviousText)
                    ppBoldFontNameNotes.Text = newFont;

                if (ppItalicFontNameNotes.Text == ppFontNoteName.PreviousText)
                    ppItalicFontNameNotes.Text = newFont;
            }
        }

        /// <summary>
        /// The notes italic face follows the main italic face only if it held the old main face and
        /// both italic font boxes name the same font. The fake-field visibility is updated even
        /// during programmatic changes.
        /// </summary>
        private void ppItalicFaceName_SelectedIndexChanged(object sender, EventArgs e)
        {
            var newStyle = ppItalicFaceName.Text;
            if (!programmaticChanges && programmaticFontChange == 0)
            {
                if (ppItalicFaceNameNotes.Text == ppItalicFaceName.PreviousText && ppItalicFontNameNotes.Text == ppItalicFontName.Text)
                    ppItalicFaceNameNotes.Text = newStyle;
            }
            ShowHideFakeItalicFields();
        }

        private void ShowHideFakeItalicFields()
        {
            ShowHideFakeFields(ppItalicFaceName, linkLabelppItalicFakeBase, ppItalicFakeBase,
                linkLabelppItalicFakeWeight, ppItalicFakeWeight, linkLabelppItalicFakeSkew, ppItalicFakeSkew);
        }

        /// <summary>
        /// A style whose text starts with "+Fake" shows all six base, weight and skew controls, and
        /// any other style hides them. Defaults come from words in the style. "+Fake Bold Italic"
        /// gives 10 ‰ weight and 10 ° skew; "+Fake Italic" gives 0 ‰ and 10 °; "+Fake Bold" gives
        /// 10 ‰ and 0 °.
        /// </summary>
        private void ShowHideFakeFields(FontStyleComboBox styleBox, Label baseLabel, FontStyleComboBox baseBox, Label weightLabel, MeasurementTextBox weightBox, Label skewLabel, MeasurementTextBox skewBox)
        {
            var style = styleBox.Text;
            bool fakeItalic = style.StartsWith("+Fake");
            baseLabel.Visible = fakeItalic;
            baseBox.Visible = fakeItalic;
            weightLabel.Visible = fakeItalic;
            weightBox.Visible = fakeItalic;
            skewLabel.Visible = fakeItalic;
            skewBox.Visible = fakeItalic;
            if (fakeItalic)
            {
                // Only the default-value function is replaced here, as the method name states;
                // whatever the user has typed into the box is left in place.
                if (style.Contains("Bold"))
                {
                    weightBox.SetDefaultValueFunctionWithoutChangingValue(() => "10 ‰");
                }
                else
                {
                    weightBox.SetDefaultValueFunctionWithoutChangingValue(() => "0 ‰");
                }
                if (style.Contains("Italic"))
                {
                    skewBox.SetDefaultValueFunctionWithoutChangingValue(() => "10 °");
                }
                else
                {
                    skewBox.SetDefaultValueFunctionWithoutChangingValue(() => "0 °");
                }
            }
        }

        /// <summary>
        /// Mirrors the italic handler: the notes bold face follows only when it matched the
        /// previous main bold face and both bold font boxes name the same font.
        /// </summary>
        private void ppBoldFaceName_SelectedIndexChanged(object sender, EventArgs e)
        {
            var newStyle = ppBoldFaceName.Text;
            if (!programmaticChanges && programmaticFontChange == 0)
            {
                if (ppBoldFaceNameNotes.Text == ppBoldFaceName.PreviousText && ppBoldFontNameNotes.Text == ppBoldFontName.Text)
                    ppBoldFaceNameNotes.Text = newStyle;
            }
            ShowHideFakeBoldFields();
        }

        private void ShowHideFakeBoldFields()
        {
            ShowHideFakeFields(ppBoldFaceName, linkLabelppBoldFakeBase, ppBoldFakeBase,
                linkLabelppBoldFakeWeight, ppBoldFakeWeight, linkLabelppBoldFakeSkew, ppBoldFakeSkew);
        }

        /// <summary>
        /// Clearing a checked radio raises its own handler, which calls SelectTemplate(false) and
        /// can set ppUseSavedStylesheet, before the applied-template labels are filled and
        /// SelectTemplate(true) runs.
        /// </summary>
        private void uiApplyTemplateButton_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                radioButtonNoTemplate.Checked = false;
                radioButtonCurrentTxt.Checked = false;
                uiTemplateAppliedNameLabel.Enabled = true;
                uiTemplateAppliedLabel.Enabled = true;
                uiTemplateAppliedNameLabel.Text = uiTemplatesListBox.Text;
                SelectTemplate(true);
            }, false);
        }

        private void ppBoldItalicFaceName_SelectedIndexChanged(object sender, EventArgs e)
        {
            ShowHideFakeBoldItalicFields();
        }

        private void ShowHideFakeBoldItalicFields()
        {
            ShowHideFakeFields(ppBoldItalicFaceName, linkLabelppBoldItalicFakeBase, ppBoldItalicFakeBase,
                linkLabelppBoldItalicFakeWeight, ppBoldItalicFakeWeight, linkLabelppBoldItalicFakeSkew, ppBoldItalicFakeSkew);
        }


        private void ppItalicFaceNameNotes_SelectedIndexChanged(object sender, EventArgs e)
        {
            ShowHideFakeItalicNotesFields();
        }

        private void ShowHideFakeItalicNotesFields()
        {
            ShowHideFakeFields(ppItalicFaceNameNotes, linkLabelppItalicFakeBaseNotes, ppItalicFakeBaseNotes,
                linkLabelppItalicFakeWeightNotes, ppItalicFakeWeightNotes, linkLabelppItalicFakeSkewNotes, ppItalicFakeSkewNotes);
        }

        private void ppBoldFaceNameNotes_SelectedIndexChanged(object sender, EventArgs e)
        {
            ShowHideFakeBoldNotesFields();
        }

        private void ShowHideFakeBoldNotesFields()
        {
            ShowHideFakeFields(ppBoldFaceNameNotes, linkLabelppBoldFakeBaseNotes, ppBoldFakeBaseNotes,
                linkLabelppBoldFakeWeightNotes, ppBoldFakeWeightNotes, linkLabelppBoldFakeSkewNotes, ppBoldFakeSkewNotes);
        }

        /// <summary>
        /// A shared handler for style boxes. Only the three "+Fake" styles choose a main style box
        /// and font box; any other value leaves styleBox null, so nothing is copied.
        /// </summary>
        private void FontStyle_SelectedIndexChanged(object sender, EventArgs e)
        {
            var combo = (FontStyleComboBox)sender;
            var newStyle = combo.Text;
            if (!programmaticChanges && programmaticFontChange == 0)
            {
                FontStyleComboBox styleBox = null;
                FontFamilyComboBox fontBox = null;
                switch (newStyle)
                {
                    case "+Fake Italic":
                        styleBox = ppItalicFaceName;
                        fontBox = ppItalicFontName;
                        break;
                    case "+Fake Bold":
                        styleBox = ppBoldFaceName;
                        fontBox = ppBoldFontName;
                        break;
                    case "+Fake Bold Italic":
                        styleBox = ppBoldItalicFaceName;
                        fontBox = ppBoldItalicFontName;
                        break;
                }
                // The main box takes the new fake style only if it showed this box's previous
                // style and its font matches the family box linked to this box. Example: a linked
                // family of "X" changes from "Italic" to "+Fake Italic", and ppItalicFaceName then
                // becomes "+Fake Italic" if it was "Italic" and ppItalicFontName is "X".
                if (styleBox != null && styleBox.Text == combo.PreviousText)
                {
                    var fontFamilyComboBox = combo.LinkedFontFamilyComboBox;
                    if (fontBox.Text == fontFamilyComboBox.Text)
                        styleBox.Text = combo.Text;
                }
            }
        }

        private void ppNRComposer_SelectedIndexChanged(object sender, EventArgs e)
        {
            EnableDisableHarfBuzz();
        }

        /// <summary>
        /// HarfBuzz can be enabled only for a composer whose name starts with "Adobe World-Ready"
        /// and a selected release of ID2020 or later. Otherwise it is unchecked as well as
        /// disabled, so a hidden true value cannot remain.
        /// </summary>
        private void EnableDisableHarfBuzz()
        {
            if (ppNRComposer.SelectedItem.ToString().StartsWith("Adobe World-Ready") && 
                UserSelectedIDRelease() >= IDReleases.ID2020)
            {
                // Even when composer and release allow it, a name in disabledControlNames keeps
                // the box disabled.
                ppHarfBuzz.Enabled = !disabledControlNames.Contains("ppHarfBuzz");
            }
            else
            {
                ppHarfBuzz.Checked = false;
                ppHarfBuzz.Enabled = false;
            }
        }

        private void ppLanguage_SelectedIndexChanged(object sender, EventArgs e)
        {
            // This check is not just an optimization; failure would result in an infinite datachanged loop.
            if (programmaticChanges)
                return;
            // "Other" has no entry to look up, so the composer is left as it is. Every other
            // language must appear in HyphenationLanguages, whose composer value picks one of
            // three composer names; any other value throws NotSupportedException.
            if (ppLanguage.Text != "Other")
            {
                string desiredComposer;
                if (LocaleUtilities.HyphenationLanguages[ppLanguage.Text].Item2 == ComposerEnum.World_Ready)
                    desiredComposer = "Adobe World-Ready Paragraph Composer (CS4 and later)";
                else if (LocaleUtilities.HyphenationLanguages[ppLanguage.Text].Item2 == ComposerEnum.Japanese)
                    desiredComposer = "Adobe Japanese Paragraph Composer";
                else if (LocaleUtilities.HyphenationLanguages[ppLanguage.Text].Item2 == ComposerEnum.Adobe)
                    desiredComposer = "Adobe Paragraph Composer";
                else
                    throw new NotSupportedException();
                // Returning when the composer already matches avoids setting the combo index
                // again.
                if (ppNRComposer.Text == desiredComposer)
                    return;
                // Changing the composer here can in turn raise ppNRComposer_SelectedIndexChanged,
                // which rechecks the HarfBuzz box.
                FormUtilities.SetComboBoxIndex(desiredComposer, ppNRComposer);
            }
        }

        private void selectBooksToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(SelectBooks, false);
        }

        /// <summary>
        /// When a caller-sequence box is left empty, it is refilled with the default sequence for
        /// that box's name and scrText. The sender must be a TextBox.
        /// </summary>
        private void CallerSequence_Leave(object sender, EventArgs e)
        {
            var textBox = (TextBox)sender;
            if (textBox.Text == "")
                textBox.Text = TaggedTextUtilities.GetDefaultCallerSequence(textBox.Name, scrText);
        }

        private void exportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.ClickExportStyles();
            }, true);
        }

        private void deleteSRJobToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.DeleteSRJob, true);
        }

        private void deleteSRCatalogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.DeleteSRCatalog, true);
        }

        private void enableToolbarKeyboardShortcutsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.EnableDisableToolbarShortcuts, true);
        }

        private void rebuildFontCatalogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.ThoroughRebuildFontCatalog, true);
        }

        private void uiQuickRebuildFontCatalogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.QuickRebuildFontCatalog, true);
        }

        /// <summary>
        /// The folder and edit commands below pass the current Job to MenuUtilities inside
        /// ClickExecute.
        /// </summary>
        private void uiOpenJobFolderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.OpenJobFolder(Job);
            }, false);
        }

        private void uiOpenProjectFolderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.OpenProjectFolder(Job);
            }, false);
        }

        private void uiOpenTemplateFolderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.OpenTemplateFolder();
            }, false);
        }

        private void uiEditCurrentTxtToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.EditCurrentTxt(Job);
            }, false);
        }
        private void uiEditCurrentTxtChildrenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.EditCurrentTxtChildren(Job);
            }, false);
        }


        private void uiEditCurrentTxtAndChildrenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                MenuUtilities.EditCurrentTxtAndChildren(Job);
            }, false);
        }

        private void uiEditTemplateToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                throw new InvalidPADataException(
                    "This feature is under development.",
                    Localizer.Str("This feature is under development.", "", "", ""));
            }, false);
        }

        private void uiEditTemplateChildrenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                throw new InvalidPADataException(
                    "This feature is under development.",
                    Localizer.Str("This feature is under development.", "", "", ""));
            }, false);
        }

        private void uiEditTemplateAndChildrenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                throw new InvalidPADataException(
                    "This feature is under development.",
                    Localizer.Str("This feature is under development.", "", "", ""));
            }, false);
        }

        /// <summary>
        /// Disposes the designer's components container, if there is one, only on explicit
        /// disposal, then lets the base Form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
