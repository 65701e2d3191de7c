/*
 * Manages the Study Bible page layout file and builds InDesign object styles for Study Bible
 * frames. Layout lookup prefers the XML file over the older text file. Restoring a default backs
 * up the job's current XML file before overwriting it, and the overwrite prompt leads into that
 * restore. SplitBook loads a book's USFM, applies the job's change table and splits it into text
 * and notes. CreateNewSBFrameObjectStyle reads the frame definitions to set direction, columns,
 * gutter and text wrap for each frame style.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using InDesign;
using JetBrains.Annotations;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;
using PtxUtils;
using SIL.Scripture;

namespace PublishingAssistant.Utilities
{
    public static class SBUtilities
    {
        private const string STUDY_BIBLE_PAGE_DEFINITION_NAME = "StudyBibleLayout";
        public const string STUDY_BIBLE_CURRENT_VERSION_FILE_NAME = STUDY_BIBLE_PAGE_DEFINITION_NAME + ".xml";
        const string STUDY_BIBLE_OLD_VERSION_FILE_NAME = STUDY_BIBLE_PAGE_DEFINITION_NAME + ".txt";

        /// <summary>
        /// Returns the current XML layout when it exists, even if an old text layout is also
        /// present. It falls back to the text file and returns null when neither file is in the
        /// directory.
        /// </summary>
        [CanBeNull] public static string DeserializableFilePath(string directory)
        {
            string xmlFile = Path.Combine(directory, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);
            if (File.Exists(xmlFile))
                return xmlFile;
            var txtFile = Path.Combine(directory, STUDY_BIBLE_OLD_VERSION_FILE_NAME);
            if (!File.Exists(txtFile))
                return null;
            return txtFile;
        }

        public static bool DeserializableFileExists(string directory)
        {
            return DeserializableFilePath(directory) != null;
        }

        /// <summary>
        /// The simple flag picks between the two shipped defaults. A missing default throws before
        /// any file in the job folder is touched.
        /// </summary>
        public static void CopyDefaultLayoutFile(string jobPath, bool simple)
        {
            string defaultLayoutFile = Convert.ToString(simple ? "StudyBibleLayoutSimple.xml" : "StudyBibleLayoutComplex.xml");
            string defaultLayoutFileWithPath = Path.Combine(PathUtilities.DefaultFilesFolder, defaultLayoutFile);
            if (!File.Exists(defaultLayoutFileWithPath))
            {
                var msg = String.Format("Missing file: {0}", defaultLayoutFileWithPath);
                var msgLoc = string.Format(Localizer.Str("Missing file: {0}"), defaultLayoutFileWithPath);
                throw new InvalidPADataException(msg, msgLoc);
            }
            // Get the current file name with path and if the file exists then back it up before overwriting it with the custom xml
            string backupLayoutFileWithPath = PtxUtils.PathUtils.GetCyclicFileName(Path.Combine(jobPath,
                STUDY_BIBLE_CURRENT_VERSION_FILE_NAME.Replace(".xml", "")), ".xml");

            // project job layout file with path
            string currentLayoutFileWithPath = Path.Combine(jobPath, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);
            // Copy the old job layout file to the new layout job backup file
            FileUtils.CopyFile(currentLayoutFileWithPath, backupLayoutFileWithPath, true);
            // Copy the default layout file to the job layout file
            FileUtils.CopyFile(defaultLayoutFileWithPath, currentLayoutFileWithPath, true);
        }

        public static Tuple<string, string> SplitBook(int bookNum, ScrText scrBase, Job job, bool includeFNotes, bool includeXRefs)
        {
            // The book is read from chapter 1 verse 1 under the project's own versification.
            var vr = new VerseRef(bookNum, 1, 1);
            vr.Versification = scrBase.Settings.Versification;

            // Load and normalize usfm for book
            SBSplitter split = new SBSplitter();
            // Normalization and the job's "Changes" mapping both run before splitting, so the
            // changes reach both halves. Item1 of the result is the split text and Item2 the
            // notes.
            string initialUsfm = UsfmToken.NormalizeUsfm(scrBase, bookNum, scrBase.GetText(vr, false, true));
            // Map text
            initialUsfm = ChangesTables.MapText(initialUsfm, "Changes", job, "Text");
            // Split Study Bible
            split.Split(initialUsfm, includeFNotes, includeXRefs);

            return new Tuple<string, string>(split.SplitterText, split.SplitterNotes);
        }

        /// <summary>
        /// Returns true when any frame glued to an existing frame's top or bottom names this frame
        /// as its GlueToFrame. Frames with other glue positions are ignored, and an empty
        /// dictionary gives false.
        /// </summary>
        static bool SbFramesAreGluedToMeAsExistingFrame(string sbframeName, Dictionary<string, SBFrameProperties> fdefs)
        {
            foreach (var frameDef in fdefs.Values)
            {
                if (frameDef.GluePosition == GluePositionTypes.GpGlueToExistingFrameTop || frameDef.GluePosition == GluePositionTypes.GpGlueToExistingFrameBottom)
                {
                    if (frameDef.GlueToFrame == sbframeName)
                        return true;
                }
            }
            return false;
        }

        public static ObjectStyle CreateNewSBFrameObjectStyle(string styleName, Document idDocument, bool graphicsStyle,
            Dictionary<string, SBFrameProperties> frameDefinitions, PADocPreferences docPreferences)
        {
            ObjectStyle style;
            // With the NewObjectStyle setting on, the style comes from IDUtilities. Otherwise a
            // bare style is added with its attribute groups switched off, so it only carries what
            // the code below enables.
            if (docPreferences.BreakingChanges[BreakingChangesEnum.NewObjectStyle])
                style = IDUtilities.CreateNewObjectStyle(styleName, idDocument);
            else
            {
                style = idDocument.ObjectStyles.Add();
                style.Name = styleName;
                style.EnableAnchoredObjectOptions = false;
                style.EnableFill = false;
                style.EnableParagraphStyle = false;
                style.EnableStoryOptions = false;
                style.EnableStroke = false;
                style.OverprintStroke = false;
            }
            if (!graphicsStyle)
            {
                // The indexer throws KeyNotFoundException when styleName has no frame definition.
                // Graphics styles skip this lookup entirely.
                var sbFrameProperties = frameDefinitions[styleName];
                style.EnableStoryOptions = true;
                style.StoryPreferences.StoryDirection = (docPreferences.RTL
                    ? idStoryDirectionOptions.idRightToLeftDirection
                    : idStoryDirectionOptions.idLeftToRightDirection);
                // With optical margin alignment on, the margin size is set to the body leading in
                // points.
                if (docPreferences.OMA)
                {
                    style.StoryPreferences.OpticalMarginAlignment = true;
                    var bodyLeading = docPreferences.BodyLeadingInPoints;
                    style.StoryPreferences.OpticalMarginSize = bodyLeading;
                }

                style.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset;
                style.EnableTextFrameBaselineOptions = true;
                style.EnableTextFrameGeneralOptions = true;

                //check if custom frames are overlapping and whether the breakingchnges for compile time should be used or not
                // if the frame is gluetoexisting it will place the frame as textwrap (different from ctjob where only objects are textwrapped)
                if (sbFrameProperties.GluePosition != GluePositionTypes.GpGlueToExistingFrameBottom 
                    && sbFrameProperties.GluePosition != GluePositionTypes.GpGlueToExistingFrameTop
                    && !SbFramesAreGluedToMeAsExistingFrame(sbFrameProperties.SbfName, frameDefinitions))
                {
                    // This branch is for a free-standing frame, one that is neither glued to an
                    // existing frame nor the target of another frame's glue. Text wraps around its
                    // bounding box.
                    style.TextWrapPreferences.TextWrapMode = idTextWrapModes.idBoundingBoxTextWrap;
                    style.EnableTextWrapAndOthers = true;
                }
                else if (docPreferences.BreakingChangeValue(BreakingChangesEnum.OverlappingCustomFrames))
                {
                    // When the OverlappingCustomFrames setting is on, a frame glued to an existing
                    // frame gets a bounding-box wrap, while a frame that others glue to gets none.
                    // When the setting is off, neither kind wraps.
                    if (sbFrameProperties.GluePosition == GluePositionTypes.GpGlueToExistingFrameBottom 
                        || sbFrameProperties.GluePosition == GluePositionTypes.GpGlueToExistingFrameTop)
                    {
                        style.TextWrapPreferences.TextWrapMode = idTextWrapModes.idBoundingBoxTextWrap;
                        style.EnableTextWrapAndOthers = true;
                    }
                    else
                        style.EnableTextWrapAndOthers = false;
                }
                else
                    style.EnableTextWrapAndOthers = false;

                style.TextFramePreferences.TextColumnCount = sbFrameProperties.SbfCols;
                // The gutter string is converted to millimetres. The document's horizontal
                // measurement units and page width are passed along for the conversion.
                var gutter = UnitUtilities.ConvertStringValueToUnits(sbFrameProperties.Gutter,
                    UnitUtilities.IDUnitsToMeasuringUnits(idDocument.ViewPreferences.HorizontalMeasurementUnits),
                    idDocument.DocumentPreferences.IDPageWidth(), MeasuringUnits.MuMillimeters);
                style.TextFramePreferences.TextColumnGutter = gutter;
                style.EnableTextFrameGeneralOptions = true;
            }
            else
                style.EnableTextWrapAndOthers = false;
            return style;
        }

        public static bool PromptUserToOverwriteCustomLayoutFile(Job job, bool simple)
        {
            string msg;
            DialogResult result;
            // The wording names the default that CopyDefaultLayoutFile will install for the same
            // simple flag.
            if (simple) 
            {
                msg = Localizer.Str("Your custom page layout description is missing. Would you like to use the Standard Project default page layout description?");
                result = UI.TestableMessageBox("Your custom page layout description is missing. Would you like to use the Standard Project default page layout description?",
                    msg, Localizer.Str("Custom Layout"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            }
            else
            {
                msg = Localizer.Str("Your custom page layout description is missing. Would you like to use the Extended Notes Study Bible default page layout description?");
                result = UI.TestableMessageBox("Your custom page layout description is missing. Would you like to use the Extended Notes Study Bible default page layout description?",
                    msg, Localizer.Str("Custom Layout"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            }
            // Yes replaces the job layout with the default, backing up the current file first. Any
            // exception for a missing default file propagates to the caller, and No leaves the
            // files unchanged.
            if (result == DialogResult.Yes)
            {
                CopyDefaultLayoutFile(job.JobDirectory, simple);
                return true;
            }
            return false;
        }
    }
}
