/*
 * Wraps one InDesign Document for a typesetting Job and holds the operations shared by all the
 * page-type subclasses, which supply the abstract steps. DoCreate builds a new document in order:
 * create it, save it, close it and reopen it, read Preferences from the reopened file, set units,
 * fonts and layers, then run the subclass's Create. PlaceFiles flows the body and intro text and
 * adds pages until the body thread stops overflowing. Validation, note placement, header updates
 * and gutter rules each pass a per-page lambda to PAPage.PerformPageFunction, and the Do...
 * wrappers show and close the shared progress form around them. IDDoc, Preferences and
 * BreakingChanges are shared state that most members read, so they must be set before those
 * members are used.
 */
#region // Using Directives
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Paratext.Data;

using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Headers;
using PublishingAssistant.Illustrations;
using PublishingAssistant.Interfaces;
using PublishingAssistant.PAForms;
using PublishingAssistant.StudyBible;

using PublishingAssistant.Utilities;
using PtxUtils;
using NetLoc;
using static InDesign.idFitOptions;
using static InDesign.idLocationOptions;
using static PublishingAssistant.Utilities.FileUtilities;
using static PublishingAssistant.Utilities.IDBugFixUtilities;
using static PublishingAssistant.Utilities.IDUtilities;
#endregion

#pragma warning disable SA1101  // ignore hand-coded COM interops
#pragma warning disable 0162 // dead code
#pragma warning disable 0219 // unused variable

namespace PublishingAssistant.Documents
{
    /// <summary>Summary description for PADocument.</summary>
    public abstract class PADocument : IDisposable
    {
        /// <summary>
        /// Per-document preferences. The constructor builds them only when it is given an InDesign
        /// document, and DoCreate rebuilds them after reopening the new file, so they stay null on
        /// a document-less instance until DoCreate runs.
        /// </summary>
        public PADocPreferences Preferences;
        /// <summary>
        /// The live InDesign document. DoCreate and DoExportToTaggedText replace it with a reopened
        /// document, and a failed append in PlaceFiles sets it to null.
        /// </summary>
        public Document IDDoc { get; set; }
        public ScrText ScrText { get; set; }

        public AdjustmentProperties AdjustmentProps { get; set; }
        /// <summary>
        /// The InDesign name after EnsureNotEndsWith with ".indd". Save appends ".indd" to this
        /// value to build the target path, and ToString returns it.
        /// </summary>
        public string DocFileName
        {
            get { return IDDoc.Name.EnsureNotEndsWith(".indd", StringComparison.Ordinal); }
        }

        public Job Job { get; set; }

        /// <summary>
        /// The job directory, where Save and DoCreate write the .indd file.
        /// </summary>
        public string DocDirectory
        {
            get { return Job.JobDirectory; }
        }

        /// <summary>
        /// Supplied by each subclass. ValidateOverflows and RebuildMarginalVerses branch on it.
        /// </summary>
        public abstract PageTypeClass PageType { get; }
        public InDesign.Book Book;
        /// <summary>
        /// Set from DocFileName in the constructor when a document exists, or to the requested name
        /// in DoCreate. It prefixes the "_body" and "_intro" story labels and names the
        /// "_styles.txt" file that AddTextVariables places.
        /// </summary>
        public string DocCanonName;
        /// <summary>
        /// Running counter for the sort-order column of HarvestIllustrationInformation. It carries
        /// over between calls until InitializeIllustrationHarvest resets it.
        /// </summary>
        private int illustrationHarvestSortOrder;
        private bool disposed;
        /// <summary>
        /// Set by InsertIllustrations to the page class it works on.
        /// </summary>
        public PAPage ActivePage;
        public BreakingChanges BreakingChanges;

        /// <summary>
        /// Created in the constructor from this document and its BreakingChanges.
        /// </summary>
        public HeaderFooterDataGatherer Gatherer { get; protected set; }

        #region Construction, disposal
        /// <summary>
        /// Leaves every member unset. Nothing in this class fills them in for this path.
        /// </summary>
        protected PADocument()
        {
        }

        /// <summary>
        /// Job must not be null: ScrText, AdjustmentProps and Book are all taken from it. With a
        /// document, Preferences are read from it and a new BreakingChanges is built from them, and
        /// the breakingChanges argument is ignored. Without a document, the argument is kept and
        /// Preferences stays null.
        /// </summary>
        public PADocument(Document idDocValue, Job jobValue, BreakingChanges breakingChanges)
        {
            Job = jobValue;
            this.IDDoc = idDocValue;
            this.ScrText = this.Job.ScrText;
            if (IDDoc != null)
            {
                Preferences = new PADocPreferences(ScrText, IDDoc, false, false, Job);
                this.BreakingChanges = new BreakingChanges(Preferences);
            }
            else
            {
                BreakingChanges = breakingChanges;
            }

            // Built after the branch above has settled which BreakingChanges to use, so the
            // gatherer sees that set.
            this.Gatherer = new HeaderFooterDataGatherer(this, this.BreakingChanges);

            this.AdjustmentProps = this.Job.AdjustmentProps;
            this.Book = Job.JobBook.IdBook;
            if (IDDoc != null)
            {
                this.DocCanonName = this.DocFileName;
            }
        }

        /// <summary>
        /// Does nothing. Closing the InDesign document is done elsewhere, for example through
        /// IDDoc.Close.
        /// </summary>
        public void Close()
        {
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Sets the flag once, and repeated calls do nothing. No InDesign objects are released
        /// here. Dispose passes true, so the trace message is skipped on that path.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (!disposed)
            {
                disposed = true;
                if (!disposing)
                {
                    ErrorUtils.FirstTimeTraceFail(DocCanonName + " was not disposed of properly.");
                }
            }
        }
        #endregion

        #region abstract functions
        /// <summary>
        /// Steps each page type supplies. DoCreate calls Create after the layers exist,
        /// DoAdjustNotes calls AdjustPages, and DoWhiteSpaceReport calls WhiteSpaceReport with
        /// vertical units switched to centimetres.
        /// </summary>
        protected abstract void Create(string jobAndBookNameFileSpec, OperationOptions options);
        public abstract void ShowLibraryManager();
        public abstract void SaveCaptionEdits();
        public abstract void AddPage(bool adjAfterInsert, OperationOptions options);
        protected abstract bool AdjustPages(Page startPage, OperationOptions options);
        public abstract void ThreadNoteFrames(IDTextFrame tf, ThreadingActionType threadingAction, OperationOptions options);
        public abstract void MoveNote(IDTextFrame tf, InsertionPoint idSel, OperationOptions options);
        public abstract bool Append(string docNameValue, OperationOptions options);
        protected abstract void WhiteSpaceReport(WhiteSpaceData data);
        #endregion

        #region Before Doc Other
        /// <summary>
        /// The order matters. Page size, margins and grid are set first, then the styles file at
        /// importBasePath + "_styles.txt" is loaded, then object styles and master pages, which
        /// read those margins. Progress moves 1, 2, 3, and a cancel request can stop the run
        /// between steps.
        /// </summary>
        protected void LoadStyles(string importBasePath, OperationOptions options)
        {
            ProgressFormSetValue(1, false);
            SetupDocumentPreferences(options);
            CancelUtilities.CheckCancel();
            LoadAllStyles(importBasePath + "_styles.txt");
            // Applied again after the style import, with the same value SetupDocumentPreferences
            // set.
            IDDoc.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset;
            SetupObjectStyles(true);
            ProgressFormSetValue(2, false);
            CancelUtilities.CheckCancel();
            SetupMasterPages();
            ProgressFormSetValue(3, false);
            CancelUtilities.CheckCancel();
        }
        #endregion

        #region Doc
        /// <summary>
        /// Assigns the first master spread to every document spread, replacing whatever master each
        /// had.
        /// </summary>
        public virtual void ApplyDefaultMasterToAllPages()
        {
            MasterSpread firstMasterSpread = IDDoc.MasterSpreads.IDFirst();
            foreach (Spread spPreferencesSpread in IDDoc.Spreads.IDToEnumerable())
                spPreferencesSpread.AppliedMaster = firstMasterSpread;
        }

        /// <summary>
        /// Used for documents that already exist; CreatePADocument calls it. LoadStyles uses the
        /// overload with true while building a new document.
        /// </summary>
        protected virtual void SetupObjectStyles()
        {
            SetupObjectStyles(false);
        }

        protected void SetupObjectStyles(bool creatingNewDoc)
        {
            IDUtilities.SetupObjectStyles(creatingNewDoc, IDDoc, Preferences, Job, false);
        }

        /// <summary>
        /// Imports object, table and table-and-cell styles and the masters from the job's
        /// object-styles file only when ppUseSavedStylesheet starts with "Current", ends with "tb",
        /// or ends with ".isty" while RestrictObjectStylesMaster is off. It then places styleFile
        /// into a temporary frame and deletes the frame. Only what the place added outside that
        /// frame stays in the document.
        /// </summary>
        protected void LoadAllStyles(string styleFile)
        {
            string objectStylesPath = PathUtilities.GetObjectStylesPath(Job.JobDirectory);

            // When the object-styles file does not exist, the whole import is skipped without a
            // message, and only the styles file below is placed.
            if (Job.JobSpecs.GetValue("ppUseSavedStylesheet").StartsWith("Current", StringComparison.Ordinal)
                || (Job.JobSpecs.GetValue("ppUseSavedStylesheet").EndsWith(".isty", StringComparison.Ordinal) && !BreakingChanges[BreakingChangesEnum.RestrictObjectStylesMaster])
                || Job.JobSpecs.GetValue("ppUseSavedStylesheet").EndsWith("tb", StringComparison.Ordinal))
            {
                //
                // Let's see if we have already got an up-to-date LocalObjectStylesMaster.indd file and we can just use that.
                //
                if (File.Exists(objectStylesPath))
                {
                    try
                    {
                        IDDoc.ImportStyles(idImportFormat.idObjectStylesFormat, objectStylesPath, idGlobalClashResolutionStrategy.idLoadAllWithOverwrite);
                        IDDoc.ImportStyles(idImportFormat.idTableStylesFormat, objectStylesPath, idGlobalClashResolutionStrategy.idLoadAllWithOverwrite);
                        IDDoc.ImportStyles(idImportFormat.idTableAndCellStylesFormat, objectStylesPath, idGlobalClashResolutionStrategy.idLoadAllWithOverwrite);

                        // The file's last write time in round-trip "O" format serves as a cache
                        // stamp. TempOSMD.indd in the job directory is rebuilt only when the stamp
                        // differs from JobSettings.ObjectStylesMasterDocTime or the copy is
                        // missing. Masters are then loaded from the copy, never from the source
                        // file.
                        string objectStylesPathLastWriteTimeText = File.GetLastWriteTime(objectStylesPath).ToString("O");
                        string TempOSMDInDesignPath = Path.Combine(Job.JobDirectory, "TempOSMD.indd");
                        // if last time of label different than stored or file not present in project, copy and store
                        if (objectStylesPathLastWriteTimeText != Job.JobSettings.ObjectStylesMasterDocTime
                            || !File.Exists(TempOSMDInDesignPath))
                        {
                            // The copy is rebuilt by opening the source, saving it under the
                            // copy's path and closing it. The new stamp is stored and saved only
                            // after that succeeds, so a failure part way leaves the old stamp and
                            // the next run tries again.
                            FileUtilities.SafeDelete(TempOSMDInDesignPath);
                            Document masterOJDoc = (Document)PAGlobal.IDApp.Open(objectStylesPath,
                                    true, idOpenOptions.idDefaultValue);
                            masterOJDoc.Save(TempOSMDInDesignPath);
                            masterOJDoc.Close(idSaveOptions.idAsk);
                            Job.JobSettings.ObjectStylesMasterDocTime = objectStylesPathLastWriteTimeText;
                            Job.JobSettings.Save();
                        }

                        IDDoc.LoadMasters(TempOSMDInDesignPath, idGlobalClashResolutionStrategyForMasterPage.idLoadAllWithOverwrite);
                    }
                    catch (COMException e)
                    {
                        // Known COM codes become user-facing InvalidPADataException errors with
                        // English and localized text. The first three are reported as a possibly
                        // corrupt file and -2147467259 as a file too new for the running InDesign.
                        // Code 273 becomes a QuietPACancel. These are logged first; any other code
                        // is rethrown without logging.
                        if (e.ErrorCode == -2147417851 || e.ErrorCode == 29441 || e.ErrorCode == 3588)
                        {
                            ErrorUtils.LogException(e);
                            var messageEN = $"Importing styles from \"{objectStylesPath}\" failed. That file may be corrupted.";
                            var messageLoc = Localizer.Str("Importing styles from \"{0}\" failed. That file may be corrupted.");
                            throw new InvalidPADataException(messageEN, string.Format(messageLoc, objectStylesPath));
                        }
                        else if (e.ErrorCode == -2147467259)
                        {
                            ErrorUtils.LogException(e);
                            var messageEN = $"Importing styles from \"{objectStylesPath}\" failed. The version of that file may be too new for your version of InDesign.";
                            var messageLoc = Localizer.Str("Importing styles from \"{0}\" failed. The version of that file may be too new for your version of InDesign.");
                            throw new InvalidPADataException(messageEN, string.Format(messageLoc, objectStylesPath));
                        }
                        else if (e.ErrorCode == 273)
                        {
                            ErrorUtils.LogException(e);
                            throw new QuietPACancel($"Importing styles from \"{objectStylesPath}\" failed because of a missing plug-in.");
                        }
                        else
                        {
                            throw;
                        }
                    }
                }
            }

            // The temporary frame exists only to carry the place; it is deleted at once.
            IDTextFrame styleTextFrame = IDDoc.TextFrames.IDAdd();
            IDUtilities.MyTextFramePlace(styleTextFrame, styleFile);
            styleTextFrame.Delete();
        }

        /// <summary>
        /// Sets the document-wide layout from Preferences: ruler origin, story and column
        /// direction, baseline grid, tagged-text import options, margins, page size and binding,
        /// default font and size, and text wrap justification.
        /// </summary>
        protected void SetupDocumentPreferences(OperationOptions options)
        {
            IDDoc.ViewPreferences.RulerOrigin = idRulerOrigin.idSpreadOrigin;
            // This depends on the region of the running InDesign, not on the job, so it also runs
            // for Latin jobs on a CJK host.
            if (PAGlobal.IDVersion.IDRegion == IDRegions.CJK)
            {
                //
                // Turn off CJK glyph grid in document level, since we need consistency here;
                // no matter that it might be a Latin document
                //
                this.IDDoc.CJKGridPreferences.ShowAllLayoutGrids = false;
            }

            if (Preferences.IsCJKJob)
            {
                // Without a Chinese or Japanese InDesign, the error is shown and the method
                // returns. Every later setting in this method, including page size and margins, is
                // then left as it was.
                if (!CJKIdInstalled())
                {
                    UI.TestableMessageBox(
                        "You must have InDesign Chinese or InDesign Japanese installed to typeset this project",
                        Localizer.Str("You must have InDesign Chinese or InDesign Japanese installed to typeset this project"),
                        Localizer.Str("Create Document"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    return;
                }

                IDO.SetStoryOrientation(IDDoc.StoryPreferences, Preferences.CJKLayout);
                IDDoc.MarginPreferences.ColumnDirection = Preferences.CJKLayout;
                IDDoc.GridPreferences.BaselineGridRelativeOption = idBaselineGridRelativeOption.idTopOfMarginOfBaselineGridRelativeOption;
                IDDoc.GridPreferences.BaselineStart = 0;
            }
            else
            {
                if (PAGlobal.IDVersion.IDRegion == IDRegions.CJK)
                {
                    //
                    // Just make sure it's always false for Latin jobs:
                    //
                    IDO.SetStoryOrientation(IDDoc.StoryPreferences, idHorizontalOrVertical.idHorizontal);
                }

                if (IDUtilities.IDScriptVersion > IDReleases.CS4)
                {
                    IDDoc.MarginPreferences.ColumnDirection = idHorizontalOrVertical.idHorizontal;
                }

                IDDoc.GridPreferences.BaselineGridRelativeOption = idBaselineGridRelativeOption.idTopOfPageOfBaselineGridRelativeOption;
                // The grid starts two leadings above the body frame top, moved down one leading at
                // a time until it is not negative. BodyFrameTop 30 with BodyLeading 12 gives 30 −
                // 24 = 6. BodyFrameTop 10 gives −14, then −2, then 10. The loop needs a positive
                // BodyLeading to end.
                var baselinestart = Preferences.BodyFrameTop - (2d * Preferences.BodyLeading);
                while (baselinestart < 0)
                {
                    baselinestart += Preferences.BodyLeading;
                }

                IDDoc.GridPreferences.BaselineStart = baselinestart;
            }

            // These are application-wide TaggedTextImportPreferences, so they also hold for later
            // tagged-text imports into any open document.
            PAGlobal.IDApp.TaggedTextImportPreferences.StyleConflict = idStyleConflict.idPublicationDefinition;
            PAGlobal.IDApp.TaggedTextImportPreferences.UseTypographersQuotes = false;
            PAGlobal.IDApp.TaggedTextImportPreferences.RemoveTextFormatting = false;

            // InDesign collections here are indexed from 1, hence the 1-based loops. Each page and
            // each master page has its margins lowered to the preference values before the
            // document margins are set.
            for (int i = 1; i <= IDDoc.Pages.Count; i++)
            {
                MakeMarginsSmaller(IDDoc.Pages.IDItem(i).MarginPreferences);
            }

            for (int i = 1; i <= IDDoc.MasterSpreads.Count; i++)
            {
                var masterSpread = IDDoc.MasterSpreads.IDItem(i);
                for (int j = 1; j <= masterSpread.Pages.Count; j++)
                {
                    MakeMarginsSmaller(masterSpread.Pages.IDItem(j).MarginPreferences);
                }
            }

            MakeMarginsSmaller(IDDoc.MarginPreferences);

            var docPrefs = IDDoc.DocumentPreferences;
            // Right-to-left binding only when the preferences ask for it; otherwise left-to-right.
            docPrefs.PageBinding = Preferences.RTLPageBinding ? idPageBindingOptions.idRightToLeft : idPageBindingOptions.idLeftToRight;
            docPrefs.PageOrientation = idPageOrientation.idPortrait;
            docPrefs.PageHeight = Preferences.PageHeight;
            docPrefs.PageWidth = Preferences.PageWidth;
            docPrefs.FacingPages = true;
            docPrefs.PagesPerDocument = 1;
            IDDoc.MarginPreferences.ColumnCount = Preferences.NumberOfColumns;
            IDDoc.MarginPreferences.ColumnGutter = Preferences.ColumnGutter;
            // InDesign margins are distances from the page edge. PageHeight 210 with
            // BodyFrameBottom 190 gives a bottom margin of 20.
            IDDoc.MarginPreferences.Bottom = Preferences.PageHeight - Preferences.BodyFrameBottom;
            IDDoc.MarginPreferences.Left = Preferences.InsideMargin;
            IDDoc.MarginPreferences.Right = Preferences.OutsideBodyFrameMargin;
            IDDoc.MarginPreferences.Top = Preferences.BodyFrameTop;

            IDDoc.GridPreferences.BaselineDivision = Preferences.BodyLeading;

            // HighlightCustomSpacing is turned on unless JobSpecs exists, ppNRComposer starts with
            // the checked prefix, and the InDesign release is before CS5. That is the only case
            // where it is skipped.
            if ((Job.JobSpecs == null) || !Job.JobSpecs.GetValue("ppNRComposer").StartsWith("Adobe World", StringComparison.Ordinal)
                 || PAGlobal.IDVersion.IDRelease >= IDReleases.CS5)
            {
                IDDoc.TextPreferences.HighlightCustomSpacing = true;
            }

            TextDefault textDefaults = IDDoc.TextDefaults;
            // If no default font is found, the user is told. Cancel aborts with QuietPACancel; OK
            // continues with the application's first font.
            Font style = GetDefaultFont();
            if (style != null)
            {
                textDefaults.AppliedFont = style;
            }
            else
            {
                var messageEN = $"There is a problem with the font named \"{Preferences.DefaultFontName}\". Check to see if it is installed on your computer. If you recently installed it, restart your computer.";
                var messageLoc = Localizer.Str("There is a problem with the font named \"{0}\". Check to see if it is installed on your computer. If you recently installed it, restart your computer.");
                if (UI.TestableMessageBox(messageEN, string.Format(messageLoc, Preferences.DefaultFontName), Localizer.Str("Font Problem"), MessageBoxButtons.OKCancel, MessageBoxIcon.Error) == DialogResult.Cancel)
                {
                    throw new QuietPACancel("The user decided to look for a missing font.");
                }

                textDefaults.AppliedFont = PAGlobal.IDApp.Fonts.IDFirst();
            }

            // The size is applied whichever font was chosen above.
            textDefaults.PointSize = Preferences.DefaultFontSizeInPoints;

            IDDoc.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset;

            if (IDDoc.TextPreferences.LinkTextFilesWhenImporting)
            {
                IDDoc.TextPreferences.LinkTextFilesWhenImporting = false;
            }

            // Only on ID2023 or later, and only when the Honour2023Indents breaking change is set.
            if (Preferences.BreakingChangeValue(BreakingChangesEnum.Honour2023Indents) && IDUtilities.IDScriptVersion >= IDReleases.ID2023)
            {
                IDDoc.TextPreferences.HonourTextIndentsWithTextWrap = false;
            }

            // With vertical justification, frames justify top to bottom with no threshold and
            // wraps take part in justification. Otherwise frames align to the top and text abuts
            // wraps.
            if (Preferences.VerticalJustify)
            {
                IDDoc.TextFramePreferences.VerticalJustification = idVerticalJustification.idJustifyAlign;
                IDDoc.TextFramePreferences.VerticalThreshold = 0;
                IDDoc.TextPreferences.JustifyTextWraps = true;
                IDDoc.TextPreferences.AbutTextToTextWrap = false;
            }
            else
            {
                IDDoc.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign;
                IDDoc.TextPreferences.JustifyTextWraps = false;
                IDDoc.TextPreferences.AbutTextToTextWrap = true;
            }
        }

        /// <summary>
        /// Only lowers margins: each one larger than its preference value is set to that value, and
        /// smaller ones are kept. With InsideMargin 15, a left margin of 20 becomes 15, and one of
        /// 10 stays 10. The bottom limit is PageHeight − BodyFrameBottom.
        /// </summary>
        private void MakeMarginsSmaller(MarginPreference mp)
        {
            if (mp.IDBottom() > Preferences.PageHeight - Preferences.BodyFrameBottom)
                mp.Bottom = Preferences.PageHeight - Preferences.BodyFrameBottom;
            if (mp.IDLeft() > Preferences.InsideMargin)
                mp.Left = Preferences.InsideMargin;
            if (mp.IDRight() > Preferences.OutsideBodyFrameMargin)
                mp.Right = Preferences.OutsideBodyFrameMargin;
            if (mp.IDTop() > Preferences.BodyFrameTop)
                mp.Top = Preferences.BodyFrameTop;
        }

        /// <summary>
        /// Works on the first master spread only. With facing pages, pages are added at its end
        /// until it holds two. Each master page then gets column direction, column count, gutter
        /// and margins from Preferences.
        /// </summary>
        protected virtual void SetupMasterPages()
        {
            MasterSpread master = IDDoc.MasterSpreads.IDFirst();
            if (IDDoc.DocumentPreferences.FacingPages)
                while (master.Pages.Count != 2)
                    master.Pages.Add(idLocationOptions.idAtEnd, Type.Missing);
            foreach (Page pmMaster in master.Pages.IDToEnumerable())
            {
                if (Preferences.IsCJKJob)
                {
                    pmMaster.MarginPreferences.ColumnDirection = Preferences.CJKLayout;
                }
                else if (IDUtilities.IDScriptVersion > IDReleases.CS4)
                {
                    pmMaster.MarginPreferences.ColumnDirection = idHorizontalOrVertical.idHorizontal;
                }

                // if this is a study bible, set the master page column count to 1 and do not set the gutter
                if (Preferences.StudyBible)
                {
                    pmMaster.MarginPreferences.ColumnCount = 1;
                }
                else
                {
                    pmMaster.MarginPreferences.ColumnCount = Preferences.NumberOfColumns;
                    pmMaster.MarginPreferences.ColumnGutter = Preferences.ColumnGutter;
                }

                pmMaster.MarginPreferences.Bottom = Preferences.PageHeight - Preferences.BodyFrameBottom;
                pmMaster.MarginPreferences.Left = Preferences.InsideMargin;
                pmMaster.MarginPreferences.Right = Preferences.OutsideBodyFrameMargin;
                pmMaster.MarginPreferences.Top = Preferences.BodyFrameTop;

                // With the development option on, each master page gets a header frame whose
                // contents are replaced by three text variables. A tab separates the first two and
                // a U+0008 character the last two. Left-hand pages run Outside, Center, Inside;
                // right-hand pages run Inside, Center, Outside.
                if (this.Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders))
                {
                    IDTextFrame frame = PAPage.CreateHeaderFrame(pmMaster, IDDoc, Preferences, true);
                    frame.Contents = "";
                    if (pmMaster.Side == idPageSideOptions.idLeftHand)
                    {
                        AddTextVariableToFrame(frame, "PAHeaderOutside");
                        frame.InsertionPoints.IDLast().Contents = "\t";
                        AddTextVariableToFrame(frame, "PAHeaderCenter");
                        frame.InsertionPoints.IDLast().Contents = "\u0008";
                        AddTextVariableToFrame(frame, "PAHeaderInside");
                    }
                    else
                    {
                        AddTextVariableToFrame(frame, "PAHeaderInside");
                        frame.InsertionPoints.IDLast().Contents = "\t";
                        AddTextVariableToFrame(frame, "PAHeaderCenter");
                        frame.InsertionPoints.IDLast().Contents = "\u0008";
                        AddTextVariableToFrame(frame, "PAHeaderOutside");
                    }


                    // The footer frame follows the same layout with the footer variables, and is
                    // made only when Preferences.HasFooter is set.
                    if (Preferences.HasFooter)
                    {
                        frame = PAPage.CreateFooterFrame(pmMaster, IDDoc, Preferences, true);
                        frame.Contents = "";
                        if (pmMaster.Side == idPageSideOptions.idLeftHand)
                        {
                            AddTextVariableToFrame(frame, "PAFooterOutside");
                            frame.InsertionPoints.IDLast().Contents = "\t";
                            AddTextVariableToFrame(frame, "PAFooterCenter");
                            frame.InsertionPoints.IDLast().Contents = "\u0008";
                            AddTextVariableToFrame(frame, "PAFooterInside");
                        }
                        else
                        {
                            AddTextVariableToFrame(frame, "PAFooterInside");
                            frame.InsertionPoints.IDLast().Contents = "\t";
                            AddTextVariableToFrame(frame, "PAFooterCenter");
                            frame.InsertionPoints.IDLast().Contents = "\u0008";
                            AddTextVariableToFrame(frame, "PAFooterOutside");
                        }
                    }
                }
            }
            // Only the first document page is given this master here. AddPage applies the first
            // master to each page it adds.
            IDDoc.Pages.IDFirst().AppliedMaster = master;

            // Appends a variable instance at the frame's current end and links it to the document
            // variable of that name. AddTextVariables creates the "PA"-prefixed variables only
            // when CreateTextFrameTextVariables is on, so the two development options are meant to
            // be used together.
            void AddTextVariableToFrame(IDTextFrame frame, string variableName)
            {
                var ip = frame.InsertionPoints.IDLast();
                var tvInstance = ip.TextVariableInstances.Add(idLocationOptions.idAfter, ip);
                tvInstance.AssociatedTextVariable = IDDoc.TextVariables.IDItem(variableName);
            }
        }

        public void LabelBodyFrames(Page pg)
        {
            // set the body text frame label for pages already created.
            // This check is needed for cases where there is intro text and frames weren't labeled near the beginning of the flow
            // If the body frame does not have a label, add one
            int colsNeeded = pg.MarginPreferences.ColumnCount;
            // Each unlabelled frame on the page gets the BodyFrame object style and the label
            // "body<n>_<page>". n counts down from the page's column count, so on a two-column
            // page named 5 the first unlabelled frame becomes body2_5 and the next body1_5.
            // Already labelled frames are skipped and use up no number.
            for (int j = 1; j <= pg.TextFrames.Count; j++)
            {
                if (j > pg.TextFrames.Count)
                {
                    string messageLoc = Localizer.Str("There was an unexpected change in the number of frames on page {0}. Maybe there's a problem with your BodyFrame object style.");
                    throw new InvalidPADataException($"There was an unexpected change in the number of frames on page {pg.Name}. Maybe there's a problem with your BodyFrame object style.", string.Format(messageLoc, pg.Name));
                }

                var frame = pg.TextFrames.IDItem(j);
                if (frame.Label.Length == 0)
                {
                    // A stroke weight of exactly 1 is reset to 0 before the object style is
                    // applied. Other weights are left to the style.
                    if (frame.IDStrokeWeight() == 1d)
                    {
                        frame.StrokeWeight = 0;
                    }

                    IDUtilities.ApplyObjectStyleToObject(this.IDDoc, frame, "BodyFrame");
                    frame.Label = "body" + colsNeeded.ToString() + "_" + pg.Name;

                    // See SB-82, hopefully this is not needed, but included it just in case something earlier did not do this step and just to be consistent
                    if (!this.BreakingChanges[BreakingChangesEnum.BodyObjectStyleUnfixedWidth])
                    {
                        // Fixed column width is forced on unless the BodyObjectStyleUnfixedWidth
                        // breaking change is set, matching what AddPage does for the frames it
                        // creates.
                        if (frame.TextFramePreferences.UseFixedColumnWidth == false)
                        {
                            frame.TextFramePreferences.UseFixedColumnWidth = true;
                        }
                    }

                    colsNeeded--;
                }
            }
        }

        /// <summary>
        /// Collects inline illustrations from every story with more than two paragraphs and merges
        /// the results with UnionDictionary. Shorter stories are never searched. MatchIllustrations
        /// looks graphic labels up in the keys of this dictionary.
        /// </summary>
        public Dictionary<string, IllustrationInfo> GatherInlineIllustrationsInDoc()
        {
            Dictionary<string, IllustrationInfo> result = new Dictionary<string, IllustrationInfo>();
            Stories iStories = IDDoc.Stories;
            for (var iStory = 1; iStory <= iStories.Count; iStory++)
            {
                var doc = iStories.IDItem(iStory);
                if (doc.Paragraphs.Count > 2)
                {
                    IllustrationCollection im = IllustrationUtilities.GatherFigFieldsInObject(doc, Job, BreakingChanges, Preferences);
                    result = DictionaryUtilities.UnionDictionary(result, im.IllustrationsDictionary);
                }
            }

            return result;
        }

        /// <summary>
        /// Call this before the first HarvestIllustrationInformation of a run. Otherwise the sort
        /// order continues from the previous run or document.
        /// </summary>
        public void InitializeIllustrationHarvest()
        {
            illustrationHarvestSortOrder = 0;
        }

        /// <summary>
        /// Returns CSV text with one row per pair from MatchIllustrations, each row ending in
        /// "\r\n". The ten quoted fields are: document, description, file name, size, location,
        /// copy, caption text from the graphic's group, reference, page, and sort order.
        /// Conditional text visibility is set to false before gathering and is not restored here.
        /// </summary>
        public virtual string HarvestIllustrationInformation()
        {
            string doc = "";
            IDDoc.SetConditionalTextVisibility(false);
            // get illustrations in document in CIE that match paratext inline
            var dictionaryValuesFromInline = GatherInlineIllustrationsInDoc();
            foreach (Tuple<object, IllustrationInfo> keyValue in MatchIllustrations(IDDoc.AllGraphics.IDToList(), dictionaryValuesFromInline))
            {
                string placement = "";
                string textBox = "Unplaced";

                // For a placed graphic, the page column is its page name, or "Pasteboard" when it
                // has no parent page. Parents are then walked up to a Group or the Application.
                // The first text frame of a group gives the placement text, with newlines turned
                // into "//".
                if (keyValue.Item1 != null)
                {
                    var parentObject = IDO.Parent(keyValue.Item1);
                    Page parentPage = parentObject.MyParentPage();
                    textBox = parentPage == null ? "Pasteboard" : parentPage.Name;
                    while (!(parentObject is Group))
                    {
                        if (parentObject is InDesign.Application)
                        {
                            break;
                        }

                        parentObject = IDO.Parent(parentObject);
                    }

                    if (parentObject is Group grp)
                    {
                        if (grp.TextFrames.Count > 0)
                        {
                            placement = grp.TextFrames.IDFirst().IDContents().Replace("\n", "//");
                        }
                    }
                }

                var cie = keyValue.Item2;
                if (keyValue.Item2 != null)
                {
                    // The sort order is max(previous + 1, 10 × page number), so it always rises
                    // and jumps to a multiple of ten on a later page. Previous 20 and an item on
                    // page 3 give 30; another on page 3 gives 31. Previous 31 and an item on page
                    // 2 give 32. A missing page counts as 0.
                    Page cieParentPage = cie.illustrationTextMetadata.StartOffset.MyParentPage();
                    int cieSortOrder = cieParentPage == null ? 0 : Convert.ToInt32(ParseUtilities.SafeParseDouble(cieParentPage.Name));
                    illustrationHarvestSortOrder = Math.Max(illustrationHarvestSortOrder + 1, 10 * cieSortOrder);
                    doc += CSVEscape(IDDoc.Name) + "," +
                        CSVEscape(cie.Description) + "," +
                        CSVEscape(Path.GetFileName(cie.ParatextFileName)) + "," +
                        CSVEscape(cie.Size.AsString()) + "," +
                        CSVEscape(" " + cie.Location) + ",";
                    doc += CSVEscape(cie.Copy) + "," +
                        CSVEscape(placement) + "," +
                        CSVEscape(" " +
                        cie.Reference) + "," +
                        CSVEscape(textBox) + "," +
                        CSVEscape(illustrationHarvestSortOrder.ToString()) + "\r\n";
                }
                else
                {
                    // MatchIllustrations never pairs two nulls, so here Item1 is a placed graphic
                    // with no inline match. The page part of its sort order comes from parsing the
                    // page name through SafeParseDouble; the code does not show what "Pasteboard"
                    // parses to. A graphic with no link gets the unquoted text "No file name";
                    // otherwise the link name is quoted.
                    illustrationHarvestSortOrder = Math.Max(illustrationHarvestSortOrder + 1, 10 * Convert.ToInt32(
                        ParseUtilities.SafeParseDouble(textBox)));
                    var iLink = keyValue.Item1.ItemLink();
                    string fileName = (iLink == null) ? "No file name" : CSVEscape(iLink.Name);
                    doc += CSVEscape(IDDoc.Name) + "," +
                        CSVEscape("") + "," +
                        fileName + "," +
                        CSVEscape("") + "," +
                        CSVEscape("") + ",";
                    doc += CSVEscape("Not in Paratext") + "," +
                        CSVEscape(placement) + "," +
                        CSVEscape("") + "," +
                        CSVEscape(textBox) + "," +
                        CSVEscape(illustrationHarvestSortOrder.ToString()) + "\r\n";
                }
            }

            return doc;
        }

        /// <summary>
        /// Pairs placed graphics with inline illustrations in three passes. Known image types are
        /// sorted by IllustrationOrder; one whose label starts with "fig" (any case) and is a key
        /// of the dictionary is paired and that key removed, and the rest get a null partner.
        /// FixBrokenLinks then pairs graphics by linked file name. Inline illustrations still left
        /// are added with a null graphic. The dictionary passed in is changed by this method.
        /// </summary>
        private static List<Tuple<object, IllustrationInfo>> MatchIllustrations(List<object> allPlacedIllustrations, Dictionary<string, IllustrationInfo> allInlineIllustrations)
        {
            // The placed illustrations are sorted by page; an inline illustration without a matching
            // 'fig' label is matched by its linked file name where possible.
            List<Tuple<object, IllustrationInfo>> result = new List<Tuple<object, IllustrationInfo>>();

            // TakeWhile counts the leading entries that are already paired, have no link, or whose
            // mapped link name differs, ignoring case. insert is therefore the first unpaired
            // graphic with a matching name, or result.Count when there is none. The values are
            // copied with ToList because entries are removed inside the loop.
            void FixBrokenLinks(Func<string, string> mapNames)
            {
                foreach (var anInlineIllustration in allInlineIllustrations.Values.ToList())
                {
                    int insert = result.TakeWhile(
                            f => f.Item2 != null
                            || f.Item1.ItemLink() == null
                            || !string.Equals(
                             mapNames(f.Item1.ItemLink().Name),
                             mapNames(anInlineIllustration.ParatextFileName),
                                    StringComparison.InvariantCultureIgnoreCase)).Count();
                    if (insert < result.Count)
                    {
                        var cieID = anInlineIllustration.FullLinkID;
                        // A match relabels the graphic with the illustration's FullLinkID, so a
                        // later harvest can pair it by label in the first pass.
                        IDO.SetLabel(result[insert].Item1, cieID);
                        result[insert] = new Tuple<object, IllustrationInfo>(result[insert].Item1,
                            anInlineIllustration);
                        allInlineIllustrations.Remove(cieID);
                    }
                }
            }

            allPlacedIllustrations.Sort(IllustrationOrder);
            foreach (var graphic in allPlacedIllustrations)
            {
                if (graphic.IsKnownImageType())
                {
                    string label = graphic.Label();
                    if (label.StartsWith("fig", StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (allInlineIllustrations.ContainsKey(label))
                        {
                            result.Add(new Tuple<object, IllustrationInfo>(graphic, allInlineIllustrations[label]));
                            allInlineIllustrations.Remove(label);
                        }
                        else
                        {
                            result.Add(new Tuple<object, IllustrationInfo>(graphic, null));
                        }
                    }
                    else
                    {
                        result.Add(new Tuple<object, IllustrationInfo>(graphic, null));
                    }
                }
            }

            // The first pass compares whole file names and the second compares names without their
            // extension. A graphic linked to "map1.tif" and an illustration for "map1.jpg" fail
            // the first pass and match in the second as "map1".
            FixBrokenLinks(s => s);
            FixBrokenLinks(Path.GetFileNameWithoutExtension);

            // The rest of the CIE illustrations that does not have its graphics/links kept.
            // This next check looks to see if there are any *other* things
            // that are not on the page.
            foreach (var anInlineIllustration in allInlineIllustrations.Values)
            {
                // A leftover illustration goes just before the first pair with the same LinkID,
                // keeping related entries together; with no such pair it goes at the end.
                int insert = result.FindIndex((Tuple<object, IllustrationInfo> f) => f.Item2 != null && f.Item2.LinkID == anInlineIllustration.LinkID);
                if (insert == -1)
                {
                    result.Add(new Tuple<object, IllustrationInfo>(null, anInlineIllustration));
                }
                else
                {
                    result.Insert(insert, new Tuple<object, IllustrationInfo>(null, anInlineIllustration));
                }
            }

            return result;
        }

        /// <summary>
        /// A Comparison for List.Sort. It orders by page value (−1 off the page), then by the Index
        /// of the containing text frames when both have one, then by top edge, then by left edge,
        /// and otherwise returns 0. Two graphics on page 4 in frames of the same index, both with
        /// top 100 and with lefts 20 and 50, give −1.
        /// </summary>
        private static int IllustrationOrder(object x, object y)
        {
            // First order the objects with respect to the page number. (I am assuming there is no
            // page with a negative page number, but that seems like a fair assumption.)

            #region Order by page number
            Page px = x.MyParentPage();
            Page py = y.MyParentPage();

            int pageX = -1; // In case the first one is on the pasteboard
            int pageY = -1;

            if(px != null)
            {
                pageX = ParseUtilities.PageValue(px);
            }
            if(py != null)
            {
                pageY = ParseUtilities.PageValue(py);
            }

            if (pageX < pageY)
                return -1;
            if (pageX > pageY)
                return 1;

            // At this point it must be the case that x and y are on the same page, and in particular
            // that neither one of them is on the pasteboard. Specifically, pageX = pageY

            #endregion

            #region Order by text frame index

            IDTextFrame tfX = IDUtilities.ContainingTextFrame(x, px);
            IDTextFrame tfY = IDUtilities.ContainingTextFrame(y, py);

            // If one or more of them is not parented by a text frame, we just fall through and
            // punt on the issue for now.

            if (tfX != null && tfY != null)
            {
                if (tfX.Index < tfY.Index)
                    return -1;
                if (tfX.Index > tfY.Index)
                    return 1;
            }

            #endregion

            #region Order by overlapping with respect to x-coordinate

            // Hmm... "geometricBounds" is the array {y1, x1, y2, x2}

            double[] bx = x.GeometricBounds();
            double[] by = y.GeometricBounds();

            if (bx[0] < by[0])
                return -1;
            if (bx[0] > by[0])
                return 1;

            if (bx[1] < by[1])
                return -1;
            if (bx[1] > by[1])
                return 1;

            #endregion

            return 0; // arbitrary
        }

        /// <summary>
        /// Writes an edited caption back into the metadata Data, a '|'-separated field list. For "A
        /// map (John 3:16)", the text before the first "(" ("A map ", trailing space kept) becomes
        /// field 1. The text inside the parentheses is unlocalized and written as ref in field 2.
        /// Nothing is written when the text equals the caption plus its localized reference.
        /// </summary>
        protected void SaveCaptionEdits(string cleanContents, IllustrationInfo illustrationInfo)
        {
            if (cleanContents.Contains("(") && cleanContents.Trim().EndsWith(")", StringComparison.Ordinal))
            {
                string caption = illustrationInfo.Caption + " (" + illustrationInfo.Reference.LocalizeReference(Preferences) + ")";
                if (caption != cleanContents)
                {
                    string[] attributeParts = illustrationInfo.illustrationTextMetadata.Data.Split('|');
                    string captionStartingValue = cleanContents;
                    int parenPos = captionStartingValue.IndexOf("(", StringComparison.Ordinal);
                    string r = captionStartingValue.Substring(parenPos);
                    captionStartingValue = captionStartingValue.Substring(0, parenPos);
                    r = r.Substring(1, r.Length - 2).UnlocalizeReference(Preferences);
                    attributeParts[1] = captionStartingValue;
                    attributeParts[2] = PlaceAttribute(attributeParts[2], "ref", r);
                    illustrationInfo.illustrationTextMetadata.Data = string.Join("|", attributeParts);
                }
            }
            else
            {
                // Without a parenthesised reference only the caption field changes: field 1 when
                // Data has three fields, field 6 otherwise. Data therefore needs at least three or
                // seven fields.
                if (illustrationInfo.Caption != cleanContents)
                {
                    var attributeParts = illustrationInfo.illustrationTextMetadata.Data.Split('|');
                    if (attributeParts.Length == 3)
                    {
                        attributeParts[1] = cleanContents;
                    }
                    else
                    {
                        attributeParts[6] = cleanContents;
                    }

                    illustrationInfo.illustrationTextMetadata.Data = string.Join("|", attributeParts);
                }
            }
        }

        /// <summary>
        /// Sets key="value" inside an attribute string. For 'src="a.jpg" ref="MAT 1:1"' with key
        /// ref and value JHN 3:16, valueBeginPos is the opening quote and valueEndPos the closing
        /// quote, giving 'src="a.jpg" ref="JHN 3:16"'. When the key is absent, key="value" is
        /// appended after a trimmed string and one space, or alone when the string is empty.
        /// </summary>
        protected static string PlaceAttribute(string attributes, string attributeKey, string attributeValue)
        {
            int attrBeginPos = attributes.IndexOf(attributeKey + "=", StringComparison.Ordinal);
            if (attrBeginPos >= 0)
            {
                int valueBeginPos = attrBeginPos + attributeKey.Length + 1;
                int valueEndPos = valueBeginPos + attributes.Substring(valueBeginPos + 1).IndexOf("\"", StringComparison.Ordinal) + 1;
                return attributes.Substring(0, valueBeginPos + 1) + attributeValue + attributes.Substring(valueEndPos);
            }
            else
            {
                if (attributes.Length > 0)
                {
                    attributes = attributes.Trim() + " ";
                }

                return attributes + attributeKey + "=\"" + attributeValue + "\"";
            }
        }

        /// <summary>
        /// Doubles embedded quotes and wraps the value in quotes: a"b becomes "a""b".
        /// </summary>
        private static string CSVEscape(string value)
        {
            return "\"" + value.Replace("\"", "\"\"") + "\"";
        }

        public void SaveNoteEdits(Page pg, bool allPages, int totalDocs, int currentDoc, OperationOptions options)
        {
            // The " (n of m)" suffix is added when either count is positive, e.g. " (2 of 5)".
            string progBarText;
            if (totalDocs > 0 || currentDoc > 0)
            {
                progBarText = " (" + currentDoc.ToString() + " of " + totalDocs.ToString() + ")";
            }
            else
            {
                progBarText = "";
            }

            // With allPages, every page is processed from the first, moving with IDNext. The loop
            // stops after the page whose Id equals the last page's, so the last page is included.
            // A null page class aborts the run with QuietPACancel.
            if (allPages)
            {
                pg = IDDoc.Pages.IDFirst();
                pg.MySetActivePage();
                ProgressFormSetMax(IDDoc.Pages.Count, "Exporting Notes: " + DocFileName + progBarText, Localizer.Str("Exporting Notes: ") + DocFileName + progBarText);
                int pageNumber = 0;
                ProgressFormSetValue(pageNumber, false);

                // Do this for all the pages, even though it can take a long time
                while (true)
                {
                    PAPage paPage = PAPage.GetNewPageClass(this, pg, options);
                    if (paPage == null)
                    {
                        throw new QuietPACancel("There was a missing frame on a page.");
                    }

                    paPage.SaveNoteEdits();
                    CancelUtilities.CheckCancel();
                    if (pg.Id == IDDoc.Pages.IDLast().Id)
                    {
                        break;
                    }

                    pg = IDDoc.Pages.IDNext(pg);

                    pageNumber += 1;
                    ProgressFormSetValue(pageNumber, false);
                }
            }
            else
            {
                // Only the given page is processed, with no progress form updates.
                PAPage.GetNewPageClass(this, pg, options).SaveNoteEdits();
            }
        }

        public virtual void PlaceLibraryItemsAndNotesOnPages(Page startPage, bool validate, bool bothLanguages, OperationOptions options)
        {
            // For each page: place notes (the flag passed is the negation of validate), cap the
            // note frame height, adjust the gutter rule, then validate notes when asked. The
            // lambda always returns true.
            PAPage.PerformPageFunction(startPage, this, options, "Placing Notes", Localizer.Str("Placing Notes"), true, null, (paPage, idPage) =>
            {
                // We do want to call updateNotes as part of "Place Notes" after all
                paPage.PlaceNotes(!validate);
                paPage.SetMaxNoteFrameHeight();
                paPage.AdjustGutterRule(false);

                if (validate)
                {
                    // so that we see the problem, but we don't want to change the measurements we just did or we fix it again
                    paPage.ValidateNotes(true, true, options);
                }
                return true;
            });
        }

        public virtual bool ValidatePages(Page startPage, bool validateColumns, OperationOptions options)
        {
            // When the page run succeeds or ContinueAfterErrors is set, and OnePageOnly is off,
            // the story of the last "body"-labelled frame on the start page is scanned for fig
            // fields. The result is discarded; the call runs the illustration checks. A failure
            // without ContinueAfterErrors beeps.
            bool returnValue = PAPage.PerformPageFunction(startPage, this, options, "Validating note frames", Localizer.Str("Validating note frames"), true, null, (paPage, idPage) =>
            {
                return ValidateOnePage(paPage, idPage, true, validateColumns, options);
            });

            if (returnValue || options.ContinueAfterErrors)
            {
                if (!options.OnePageOnly)
                {
                    Story bodyStory = null;
                    foreach (IDTextFrame frame in startPage.TextFrames.IDToEnumerable())
                    {
                        if (frame.Label.StartsWith("body", StringComparison.Ordinal))
                        {
                            bodyStory = frame.ParentStory;
                        }
                    }

                    if (bodyStory != null)
                    {
                        // Collect unstructured illustration validation here so that Validate all gets the data
                        IllustrationUtilities.GatherFigFieldsInObject(bodyStory, Job, BreakingChanges, this.Preferences);
                    }
                }
            }

            if (!returnValue && !options.ContinueAfterErrors)
            {
                UI.Beep();
            }

            return returnValue;
        }

        /// <summary>
        /// Checks run in order: overflows, spread location, notes, column balance, gutter rule,
        /// then header and footer. The first two stop the page at the first failure unless
        /// ContinueAfterErrors is set. After that the result is the AND of every check.
        /// </summary>
        private bool ValidateOnePage(PAPage paPage, Page pg, bool showStatus, bool validateColumns, OperationOptions options)
        {
            // If something is wrong with the page, exit immediately unless ContinueAfterErrors is set
            bool noProblems = ValidateOverflows(paPage, pg, options);
            if (!noProblems && !options.ContinueAfterErrors)
            {
                return false;
            }

            noProblems &= paPage.ValidateSpreadLocation(options);
            if (!noProblems && !options.ContinueAfterErrors)
            {
                return false;
            }

            var noteProblem = paPage.ValidateNotes(options.OnePageOnly, showStatus, options); // Possibly a huge performance hit here with single note validation
            noProblems &= noteProblem;
            // Column balance runs only when validateColumns is set and either nothing has failed
            // yet or ContinueAfterErrors is set.
            if ((noProblems || options.ContinueAfterErrors) & validateColumns)
            {
                noProblems &= paPage.ValidateColumnBalance(showStatus, options);
            }

            noProblems &= paPage.ValidateGutterRule(PAGlobal.AppSettings.UpdateGutterRuleOnValidate, options);
            // On a single-page run with UpdateHeaderOnValidate, headers are updated rather than
            // reported: only when invalid if ValidateHeadersWithPage is on, always otherwise. This
            // never marks the page as failed.
            if (options.OnePageOnly && PAGlobal.AppSettings.UpdateHeaderOnValidate)
            {
                if (PAGlobal.AppSettings.ValidateHeadersWithPage)
                {
                    if (!paPage.ValidateHeaderFooter(out _, options))
                    {
                        paPage.UpdateHeaderFooter(options);
                    }
                }
                else
                {
                    paPage.UpdateHeaderFooter(options);
                }
            }
            else
            {
                // Otherwise an invalid header or footer is logged once, with what is wrong
                // appended, and the page fails.
                if (PAGlobal.AppSettings.ValidateHeadersWithPage && !paPage.ValidateHeaderFooter(out var whatIsWrongLS, options)) // only print one message
                {
                    var englishMessage = $"Header and/or footer information or location on page {pg.Name} is incorrect." + whatIsWrongLS.English;
                    var localizedMessage = string.Format(Localizer.Str("Header and/or footer information or location on page {0} is incorrect."), pg.Name) + whatIsWrongLS.Localized;
                    LogError(
                        englishMessage, localizedMessage, Localizer.Str("Publishing Assistant"), pg, options);
                    noProblems = false;
                }
            }

            return noProblems;
        }

        /// <summary>
        /// Four checks: intro overflow (BasicBible only), body overflow with no next link, caption
        /// overflow unless captions are hidden, and table cell overflow. LogError returns false
        /// after showing a message in interactive mode, so the first problem returns at once. When
        /// logging to options, every problem is recorded and the result ends false.
        /// </summary>
        private bool ValidateOverflows(PAPage pageClass, Page pg, OperationOptions options)
        {
            bool result = true;
            if (PageType == PageTypeClass.BasicBible && pageClass.IntroFrameHasOverflowed())
            {
                var localizedMessage = Localizer.Str("It appears that the introduction frame on this page is not large enough to contain all of the text. Some text has overflowed and is not visible. Try adjusting notes on the page to automatically fix the problem.");
                if (!LogError("It appears that the introduction frame on this page is not large enough to contain all of the text. Some text has overflowed and is not visible. Try adjusting notes on the page to automatically fix the problem.", localizedMessage, Localizer.Str("Publishing Assistant"), pg, options))
                {
                    return false;
                }

                result = false;
            }

            if (pageClass.OverflowsWithoutNextLink())
            {
                var localizedMessage = Localizer.Str("It appears that some of the main body text on this page does not fit and has not been flowed onto the next page.");
                if (!LogError("It appears that some of the main body text on this page does not fit and has not been flowed onto the next page.", localizedMessage, Localizer.Str("Overflowed text"), pg, options))
                {
                    return false;
                }

                result = false;
            }

            if (pageClass.ImageCaptionOverflows() & !Preferences.HideCaptions)
            {
                var localizedMessage = Localizer.Str("It appears that a caption frame is not not large enough to contain all of the text. Some text has overflowed and is not visible. Try deleting the illustration and placing it again to fix the problem.");
                if (!LogError("It appears that a caption frame is not not large enough to contain all of the text. Some text has overflowed and is not visible. Try deleting the illustration and placing it again to fix the problem.", localizedMessage, Localizer.Str("Publishing Assistant"), pg, options))
                {
                    return false;
                }

                result = false;
            }

            if (pageClass.TableCellOverflows())
            {
                var localizedMessage = Localizer.Str("One of the table cells overflows.");
                if (!LogError("One of the table cells overflows.", localizedMessage, Localizer.Str("Publishing Assistant"), pg, options))
                {
                    return false;
                }

                result = false;
            }
            return result;
        }

        public virtual bool RebuildGutterRules(Page startPage, OperationOptions options)
        {
            // Each page rebuilds its gutter rule with the argument true, and the lambda always
            // returns true.
            return PAPage.PerformPageFunction(startPage, this, options, "Rebuilding Gutter Rules", Localizer.Str("Rebuilding Gutter Rules"), true, null, (paPage, idPage) =>
            {
                paPage.AdjustGutterRule(true);
                return true;
            });
        }

        public virtual bool UpdateHeaders(Page startPage, bool withProgressBar, OperationOptions options, PAPage pageClass)
        {
            // The headFootRefText character style is made sure to exist, based on the "head"
            // paragraph style, before any page updates its header and footer.
            IDUtilities.EnsureCharacterStyleExistsFromParagraphStyle("headFootRefText", IDDoc, "head");
            return PAPage.PerformPageFunction(startPage, this, options, "Updating Headers", Localizer.Str("Updating Headers"), withProgressBar, pageClass, (paPage, idPage) =>
            {
                paPage.UpdateHeaderFooter(options);
                return true;
            });
        }

        /// <summary>
        /// Dispatches one text adjustment on the current selection. oneLineOnly is used only by the
        /// column expand and shrink cases. A value not listed throws NotSupportedException.
        /// </summary>
        public virtual bool AdjustText(AdjustTextTypes adjustType, bool oneLineOnly = false)
        {
            switch (adjustType)
            {
                case AdjustTextTypes.ExpandCol:
                    return ExpandSelectedColumn(oneLineOnly);
                case AdjustTextTypes.ExpandPage:
                    return ExpandSelectedPage();
                case AdjustTextTypes.ExpandPara:
                    return ExpandSelectedPara();
                case AdjustTextTypes.ResetCol:
                    return ResetSelectedColumn();
                case AdjustTextTypes.ResetColHeight:
                    return ResetSelectedColumnHeight();
                case AdjustTextTypes.ResetPage:
                    return ResetSelectedPage();
                case AdjustTextTypes.ResetPageColsHeight:
                    return ResetSelectedPageColsHeight();
                case AdjustTextTypes.ResetPara:
                    return ResetSelectedPara();
                case AdjustTextTypes.ShrinkCol:
                    return ShrinkSelectedColumn(oneLineOnly);
                case AdjustTextTypes.ShrinkPage:
                    return ShrinkSelectedPage();
                case AdjustTextTypes.ShrinkPara:
                    return ShrinkSelectedPara();
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Each paragraph adjustment looks up the selected paragraph, returns false when there is
        /// none, and records the paragraph's frame before the change. It then passes that frame to
        /// PostAdjustmentNoteFrameResize and returns the adjustment's own result.
        /// </summary>
        private bool ShrinkSelectedPara()
        {
            Paragraph iParagraph = GetSelectedParagraph(IDDoc);
            if (iParagraph == null)
            {
                return false;
            }
            IDTextFrame parentFrame = iParagraph.MyParentTextFrame();
            bool retval = IDUtilities.ShrinkPara(IDDoc, iParagraph, Preferences.IsCJKJob);
            PostAdjustmentNoteFrameResize(parentFrame);
            return retval;
        }

        private void PostAdjustmentNoteFrameResize(IDTextFrame frame, Page callingPage = null)
        {
            // Skipped entirely when the SkipNoteFrameResize development option is set.
            if (!this.Job.JobSettings.GetDevelopmentOption(DevelopmentOption.SkipNoteFrameResize))
            {
                // The page is found from the frame itself. For a frame on the pasteboard the
                // callingPage is used, and after that the page is looked up from the spread.
                Page parentPage = frame.MyParentPage();
                if (parentPage == null && callingPage != null)
                {
                    parentPage = callingPage;
                    Trace.TraceInformation("### It looks like the user is adjusting the size of a frame on the pasteboard.");
                }

                if (parentPage == null)
                {
                    parentPage = frame.GetParentFromSpread();
                }

                // A fresh OperationOptions is used, so none of the caller's options apply here.
                // Only frames the page class recognises as note frames get their maximum height
                // and note gutter rule reset.
                PAPage page = PAPage.GetNewPageClass(this, parentPage, new OperationOptions());
                if (page.IsNoteFrame(frame))
                {
                    page.SetMaxNoteFrameHeight(frame);
                    page.AdjustNoteGutterRule();
                }
            }
        }

        private bool ExpandSelectedPara()
        {
            Paragraph iParagraph = GetSelectedParagraph(IDDoc);
            if (iParagraph == null)
            {
                return false;
            }
            IDTextFrame parentFrame = iParagraph.MyParentTextFrame();
            bool retval = IDUtilities.ExpandPara(IDDoc, iParagraph, Preferences.IsCJKJob);
            PostAdjustmentNoteFrameResize(parentFrame);
            return retval;
        }

        private bool ResetSelectedPara()
        {
            Paragraph iParagraph = GetSelectedParagraph(IDDoc);
            if (iParagraph == null)
            {
                return false;
            }
            IDTextFrame parentFrame = iParagraph.MyParentTextFrame();
            bool retval = IDUtilities.ResetPara(IDDoc, iParagraph, Preferences.IsCJKJob);
            PostAdjustmentNoteFrameResize(parentFrame);
            return retval;
        }

        /// <summary>
        /// Each column adjustment works the same way: the selected frame, or false after a message
        /// when none is selected, then the adjustment, then the note frame resize on that same
        /// frame.
        /// </summary>
        private bool ShrinkSelectedColumn(bool oneLineOnly)
        {
            IDTextFrame theColumn = GetSelectedColumn(IDDoc);
            if (theColumn == null)
            {
                return false;
            }
            bool retval = IDUtilities.ShrinkCol(IDDoc, theColumn, oneLineOnly, Preferences.IsCJKJob);
            PostAdjustmentNoteFrameResize(theColumn);
            return retval;
        }

        /// <summary>
        /// Returns null after showing an error when the selection gives no text frame. Every caller
        /// then returns false or does nothing.
        /// </summary>
        private static IDTextFrame GetSelectedColumn(Document idDoc)
        {
            IDTextFrame theColumn = IDUtilities.TextFrameFromSelection(idDoc);
            if (theColumn == null)
            {
                UI.TestableMessageBox(
                    "You must have a document open and click in a column before using this command.",
                    Localizer.Str("You must have a document open and click in a column before using this command."),
                    null,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            else
            {
                Trace.TraceInformation("Selected Column = " + theColumn.PrintLine());
            }
            return theColumn;
        }

        private bool ExpandSelectedColumn(bool oneLineOnly)
        {
            IDTextFrame theColumn = GetSelectedColumn(IDDoc);
            if (theColumn == null)
            {
                return false;
            }
            bool retval = IDUtilities.ExpandCol(IDDoc, theColumn, oneLineOnly, Preferences.IsCJKJob);
            PostAdjustmentNoteFrameResize(theColumn);
            return retval;
        }

        private bool ResetSelectedColumn()
        {
            IDTextFrame theColumn = GetSelectedColumn(IDDoc);
            if (theColumn == null)
            {
                return false;
            }
            bool retval = IDUtilities.ResetCol(IDDoc, theColumn, Preferences.IsCJKJob);
            PostAdjustmentNoteFrameResize(theColumn);
            return retval;
        }

        private bool ResetSelectedColumnHeight()
        {
            IDTextFrame theColumn = GetSelectedColumn(IDDoc);
            if (theColumn == null)
            {
                return false;
            }
            bool retval = IDUtilities.ResetColHeight(IDDoc, theColumn, Preferences.IsCJKJob);
            PostAdjustmentNoteFrameResize(theColumn);
            return retval;
        }

        /// <summary>
        /// Passes the page so that a frame on the pasteboard can still be tied to a page in
        /// PostAdjustmentNoteFrameResize.
        /// </summary>
        public void NoteFrameResize(Page page)
        {
            IDTextFrame column = GetSelectedColumn(IDDoc);
            if (column != null)
            {
                PostAdjustmentNoteFrameResize(column, page);
            }
        }

        private bool ResetSelectedPageColsHeight()
        {
            Page pmThePage = IDUtilities.GetSelectedPage(IDDoc);
            if (pmThePage == null)
                return false;
            // Every body-labelled frame on the page is reset. Once a page is selected, this
            // method returns true, whatever the individual resets return.
            foreach (IDTextFrame frameFrame in pmThePage.TextFrames.IDToEnumerable())
                if (frameFrame.Label.StartsWith("body", StringComparison.Ordinal))
                    IDUtilities.ResetColHeight(IDDoc, frameFrame, Preferences.IsCJKJob);
            return true;
        }

        /// <summary>
        /// The page-level adjustments return false when no page is selected and otherwise return
        /// the utility's result. No note frame resize follows them.
        /// </summary>
        private bool ShrinkSelectedPage()
        {
            Page pmThePage = IDUtilities.GetSelectedPage(IDDoc);
            if (pmThePage == null)
                return false;
            return IDUtilities.ShrinkPage(IDDoc, pmThePage, Preferences, BreakingChanges);
        }

        private bool ExpandSelectedPage()
        {
            Page pmThePage = IDUtilities.GetSelectedPage(IDDoc);
            if (pmThePage == null)
                return false;
            return IDUtilities.ExpandPage(IDDoc, pmThePage, Preferences, BreakingChanges);
        }

        private bool ResetSelectedPage()
        {
            Page pmThePage = IDUtilities.GetSelectedPage(IDDoc);
            if (pmThePage == null)
                return false;
            return IDUtilities.ResetPage(IDDoc, pmThePage, Preferences, BreakingChanges);
        }

        public virtual void RebuildMarginalVerses(Page startPage, OperationOptions options)
        {
            SBPageDefinition sBPageDefs = null;
            // For the StudyBible page type this instance is cast to SBDocument to reach its page
            // definitions; other types pass null.
            if (PageType == PageTypeClass.StudyBible)
                sBPageDefs = ((SBDocument)this).SBPageDefinition;
            PAPage.PerformPageFunction(startPage, this, options, "Rebuilding Marginal Verses", Localizer.Str("Rebuilding Marginal Verses"), true, null, (paPage, idPage) =>
            {
                MarginAnchoredObjects.AnchorMarginalVersesForPage(paPage.BodyFrames, IDDoc, Preferences, ScrText.Settings, PageType, idPage, sBPageDefs);
                return true;
            });
        }

        /// <summary>The book id, from the document's file name with its extension (as BookIdFromFileName takes it).</summary>
        public string BookId
        {
            get
            {
                // Computed from the current name on each read, so it follows IDDoc when that
                // document is replaced.
                return IDUtilities.BookIdFromFileName(IDDoc.Name);
            }
        }
        #endregion

        #region Threading
        public void ProgressFormSetMax(int max, string englishMessage, string localizedMessage)
        {
            PAGlobal.ProgressForm.ProgressSetMax(max, englishMessage, localizedMessage);
        }

        public void ProgressFormSetValue(int value, bool hideCancelButton = false)
        {
            PAGlobal.ProgressForm.ProgressSetValue(value, hideCancelButton);
        }

        #endregion

        public bool DocIsStudyBible => Preferences.StudyBible;
        public string FilePath => IDDoc.FullName;
        public void Save(string forcedDocName = null)
        {
            // The target is DocDirectory/<name>.indd, where name is forcedDocName when given and
            // DocFileName otherwise.
            var filePath = Path.Combine(DocDirectory, (forcedDocName ?? DocFileName) + ".indd");
            try
            {
                // Before the first save of an unsaved document, any other open, saved document
                // already at the path it is saved to is closed without saving (not through ?.,
                // which under Mono does not pass the call through the host object's proxy).
                if (!IDDoc.Saved)
                {
                    var openDoc = GetOpenDoc(filePath);
                    if (openDoc != null) openDoc.Close(idSaveOptions.idNo);
                }

                IDDoc.SaveDocument(filePath);
            }
            catch (COMException e)
            {
                // Every COMException is logged before its code is checked. The two tolerated codes
                // lead to a pause, RepeatedlySave and a second save to the same path; any other
                // code is rethrown.
                ErrorUtils.LogException(e);
                // File already exists exception or The formatting operation failed
                if (e.ErrorCode != 25404 && e.ErrorCode != 3586)
                {
                    throw;
                }

                // On the two tolerated error codes, this waits 1250 ms, then saves again.
                IDSleep(1250);
                IDDoc.RepeatedlySave();
                IDDoc.SaveDocument(filePath); // checked save with retry
            }
        }

        /// <summary>
        /// Returns the first saved open document whose full path equals fileSpec, ignoring case, or
        /// null. Unsaved documents are never returned.
        /// </summary>
        private static Document GetOpenDoc(string fileSpec)
        {
            for (var iDoc = 1; iDoc <= PAGlobal.IDApp.Documents.Count; iDoc++)
            {
                Document iDocItem = PAGlobal.IDApp.Documents.IDItem(iDoc);
                if (iDocItem.Saved && iDocItem.FullName.Equals(fileSpec, StringComparison.OrdinalIgnoreCase))
                {
                    return iDocItem;
                }
            }

            return null;
        }

        #region Operations that manipulate PA code

        /// <summary>
        /// The Do... methods share one pattern: reinitialize and show the shared progress form, run
        /// the operation, then close the form.
        /// </summary>
        public void DoSaveNoteEdits(Page pg, bool allPages, int totalDocs, int currentDoc, OperationOptions options)
        {
            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            this.SaveNoteEdits(pg, allPages, totalDocs, currentDoc, options);
            PAGlobal.ProgressForm.Close();
        }

        public bool DoAdjustNotes(Page startPage, OperationOptions options)
        {
            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            bool retval = this.AdjustPages(startPage, options);
            PAGlobal.ProgressForm.Close();
            return retval;
        }

        public virtual void InsertIllustrations(Page startPage, OperationOptions options)
        {
            // The page class is stored in ActivePage. Illustrations are inserted with
            // DoNotValidateIllustrations set to false, and the gutter rule is then adjusted
            // without a rebuild.
            this.ActivePage = PAPage.GetNewPageClass(this, startPage, options);
            CancelUtilities.CheckCancel();
            this.ActivePage.InsertIllustrations(options.SetDoNotValidateIllustrations(false));
            this.ActivePage.AdjustGutterRule(false);
        }

        public bool DoValidatePage(Page startPage, bool validateColumns, OperationOptions options)
        {
            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            // Validation from here always runs with NoChanges set to true in the options passed
            // on.
            bool retval = ValidatePages(startPage, validateColumns, options.SetNoChanges(true));
            PAGlobal.ProgressForm.Close();
            return retval;
        }

        public bool DoRebuildGutterRules(Page startPage, OperationOptions options)
        {
            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            bool retval = RebuildGutterRules(startPage, options);
            PAGlobal.ProgressForm.Close();
            return retval;
        }

        public bool DoUpdateHeaders(Page startPage, bool withProgressBar, OperationOptions options)
        {
            // The progress form is shown and closed only when withProgressBar is set, and the same
            // flag goes on to PerformPageFunction.
            if (withProgressBar)
            {
                ProgressForm.Reinitialize();
                PAGlobal.ProgressForm.Show();
            }

            bool retval = UpdateHeaders(startPage, withProgressBar, options, null);
            if (withProgressBar)
            {
                PAGlobal.ProgressForm.Close();
            }
            return retval;
        }
        #endregion

        /// <summary>
        /// Closes every open library whose name starts with the document name without extension,
        /// ignoring case. Nothing is closed when no library is open or the name is shorter than
        /// five characters. "MAT.indd" gives the three-character prefix "MAT", so nothing is
        /// closed, while "MATTHEW.indd" closes a library named "MATTHEW notes".
        /// </summary>
        public void CloseLibraries()
        {
            if (PAGlobal.IDApp.Libraries.Count == 0)
            {
                return;
            }

            var prefix = Path.GetFileNameWithoutExtension(IDDoc.Name);
            if (prefix.Length < 5)
            {
                return;
            }

            foreach (InDesign.Library library in PAGlobal.IDApp.Libraries.IDToList())
            {
                if (library.Name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                {
                    library.Close();
                }
            }
        }

        public void DoCreate(string docNameValue, PABook book, Dictionary<string, TaggedTextStyle> textVariables, OperationOptions options)
        {
            this.DocCanonName = docNameValue;
            // With no document presets, the application defaults are changed to facing pages with
            // no primary text frame before the document is added. These changes stay for later
            // documents too.
            if (PAGlobal.IDApp.DocumentPresets.Count == 0)
            {
                if (!PAGlobal.IDApp.DocumentPreferences.FacingPages)
                {
                    PAGlobal.IDApp.DocumentPreferences.FacingPages = true;
                }

                if (PAGlobal.IDApp.DocumentPreferences.CreatePrimaryTextFrame)
                {
                    PAGlobal.IDApp.DocumentPreferences.CreatePrimaryTextFrame = false;
                }

                IDDoc = PAGlobal.IDApp.Documents.Add(false);
            }
            else
            {
                // With presets, the first preset is changed the same way and used. Its primary
                // text frame setting is touched only after CS6.
                var currDocPreset = PAGlobal.IDApp.DocumentPresets.IDItem(1);
                if (!currDocPreset.FacingPages)
                {
                    currDocPreset.FacingPages = true;
                }

                if (IDUtilities.IDScriptVersion > IDReleases.CS6 && currDocPreset.CreatePrimaryTextFrame)
                {
                    currDocPreset.CreatePrimaryTextFrame = false;
                }

                IDDoc = PAGlobal.IDApp.Documents.Add(false, currDocPreset);
            }

            // Composer, swatches from the object-styles file, text variables and the note error
            // colour are set while the document is new and unsaved.
            SetComposer();

            string objectStylesPath = PathUtilities.GetObjectStylesPath(this.Job.JobDirectory);
            if (File.Exists(objectStylesPath))
            {
                IDDoc.LoadSwatches(objectStylesPath);
            }

            this.AddTextVariables(IDDoc, textVariables);
            IDUtilities.CreateNoteErrorColor(IDDoc);
            IDSleep(50);
            // Save and the reopen below use the same path, DocDirectory/docNameValue.indd. The
            // document is closed without saving and reopened with a window, so every later step
            // works on the saved file.
            this.Save(docNameValue);

            IDDoc.Close(idSaveOptions.idNo);
            IDSleep(375);
            IDDoc = IDUtilities.OpenDocumentAndWindow(Path.Combine(DocDirectory, docNameValue + ".indd"));

            // Preferences can only be read now that the reopened document exists. They are backed
            // up and the InDesign preferences refreshed before anything else reads them.
            Preferences = new PADocPreferences(ScrText, IDDoc, true, false, this.Job);
            Preferences.BackupOriginalMetadata();
            RefreshIDDocumentPreferences();

            if (IDUtilities.IDScriptVersion >= IDReleases.CS4)
            {
                if (UI.TestMode)
                {
                    IDSleep(375);
                }

                IDDoc.PreflightOptions.PreflightOff = true;
            }

            // A failed version check stops creation with InvalidPADataException. The document
            // stays saved and open.
            if (!IDUtilities.ValidateIDVersion(Preferences, AdjustmentProps))
            {
                throw new InvalidPADataException("The wrong version of InDesign is open.", Localizer.Str("The wrong version of InDesign is open."));
            }

            CheckMeasurementUnits();
            SetupDefaultDocumentFontStyle();
            book.Add(this);
            // Book numbering is updated at once only for study bibles, diglots with the primary
            // text in the outside column, and vertical CJK layouts.
            if (Preferences.StudyBible ||
                (Preferences.Diglot && Preferences.DiglotColumnLayout ==
                 DiglotColumnLayouts.PrimaryTextInOutsideColumn) ||
                Preferences.CJKLayout == CJKLayoutEnum.Vertical)
            {
                book.UpdateNumbers();
            }

            // Swatches from the import directory load after those from the object-styles file, so
            // entries with the same name come from the import directory.
            LoadSwatches();
            ActiveCacheUtilities.SetCachedActiveClasses(this, this.Job.JobBook, this.Job);
            if (PAGlobal.IDVersion.RegionName == "CJK")
            {
                SetupDocumentForCJK(IDDoc);
            }

            //
            // The default document seems to have a page already, and so the topmost layer contains it.
            // We move the default layer out of the way and create a new "PAContent" layer.
            //
            IDDoc.Layers.IDFirst().Name = "PAContent";
            IDDoc.EnsureLayerExists("PAHidden", true);
            // The subclass's Create runs only after the PAContent and PAHidden layers exist.
            Create(docNameValue, options);
            if (Preferences.RequiresIDME)
                SetIDMEParagraphJustification(IDDoc, Preferences);
            IDDoc.SetConditionalTextVisibility(BreakingChanges);
            // Ruby text is inserted only on a CJK host with the RubyWorkAround breaking change
            // set, and only when the import text at ImportBasePath + ".txt" contains
            // "Ruby:Markup:Start". A missing file is traced only once and creation goes on.
            if (PAGlobal.IDVersion.RegionName == "CJK" && BreakingChanges[BreakingChangesEnum.RubyWorkAround])
            {
                var docDetails = new PathPieces(IDDoc.FullName, false);
                var importText = docDetails.ImportBasePath + ".txt";
                if (File.Exists(importText))
                {
                    if (File.ReadAllText(importText).Contains("Ruby:Markup:Start"))
                        InsertRubyText(this.IDDoc);
                }
                else
                {
                    ErrorUtils.FirstTimeTraceFail("Wrong import path.");
                }
            }
        }

        /// <summary>
        /// Each story's HiddenRuby metadata is read. For each piece whose Subtype is not "Markup",
        /// ruby is set on the character at the piece's start offset, using the piece's data as the
        /// ruby string. Index is 0-based while IDItem counts from 1, hence the + 1. Each story with
        /// pieces gets its own progress form.
        /// </summary>
        private void InsertRubyText(Document idDoc)
        {
            foreach (Story theStory in idDoc.Stories.IDToEnumerable())
            {
                var metaPieces = theStory.ExtractTextMetadata("HiddenRuby", BreakingChanges);
                var pieceCount = metaPieces.Count;
                if (pieceCount > 0)
                {
                    var n = 0;
                    ProgressForm.Reinitialize();
                    PAGlobal.ProgressForm.Show();
                    PAGlobal.ProgressForm.ProgressSetMax(pieceCount, "Inserting Ruby segments: ", Localizer.Str("Inserting Ruby segments: "));
                    foreach (var meta in metaPieces)
                    {
                        if (meta.Subtype != "Markup")
                        {
                            var offsetPos = meta.StartOffset.Index;
                            var ch = theStory.Characters.IDItem(offsetPos + 1);
                            ch.RubyFlag = true;
                            ch.RubyString = meta.Data;
                        }

                        n++;
                        PAGlobal.ProgressForm.ProgressSetValue(n, false);
                        CancelUtilities.CheckCancel();
                    }
                    PAGlobal.ProgressForm.Close();
                }
            }
        }

        /// <summary>
        /// Aligns the document's match-style text variables with the textVariables dictionary. An
        /// existing character- or paragraph-match variable is kept and updated when the dictionary
        /// has its name with the same type; otherwise it is deleted, name absent included.
        /// Variables of other types are left alone. Names not kept are then created.
        /// </summary>
        private void AddTextVariables(Document idDoc, Dictionary<string, TaggedTextStyle> textVariables)
        {
            var addedTextVariables = textVariables.Keys.ToList();
            var PADocumentVariables = new List<string> {
                        "HeaderField",
                        "BookShortName",
                        "BookLongName",
                        "BookAbbreviation",
                        "HeaderOutside",
                        "HeaderCenter",
                        "HeaderInside",
                        "FooterOutside",
                        "FooterCenter",
                        "FooterInside"
                    };


            foreach (TextVariable textVariable in idDoc.TextVariables.IDToList())
            {
                if (textVariable.VariableType == idVariableTypes.idMatchCharacterStyleType || textVariable.VariableType == idVariableTypes.idMatchParagraphStyleType)
                {
                    // if variable already exists with same name and char/para type, use it; updating other variables as needed
                    // otherwise delete whatever is in the way.  Since character variable styles appear in character styles, this allows the same name for one character style as variable if desired
                    if (addedTextVariables.Contains(textVariable.Name))
                    {
                        // Features["Type"] equal to "Character" means a character-match variable,
                        // and any other value means paragraph-match. A type mismatch deletes the
                        // variable, and the name stays in addedTextVariables so it is recreated
                        // below with the right type.
                        var variableFeatures = textVariables[textVariable.Name].Features;
                        if (textVariable.VariableType == idVariableTypes.idMatchCharacterStyleType
                            == (variableFeatures["Type"] == "Character"))
                        {
                            if (variableFeatures["Type"] == "Character")
                            {
                                SetMatchCharacterStylePreferences(idDoc, textVariable, variableFeatures);
                            }
                            else
                            {
                                SetMatchParagraphStylePreferences(idDoc, textVariable, variableFeatures);
                            }

                            addedTextVariables.Remove(textVariable.Name);
                        }
                        else
                        {
                            textVariable.Delete();
                        }
                    }
                    else
                    {
                        textVariable.Delete();
                    }
                }
            }

            // The styles file is placed into a temporary frame before new variables are made,
            // because the Set...Preferences methods look styles up by name and need them in the
            // document. The file is <DocCanonName>_styles.txt in the import directory.
            if (addedTextVariables.Any() || Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
            {
                TextFrame frame = idDoc.TextFrames.Add(Type.Missing, idLocationOptions.idUnknown, Type.Missing);
                IDUtilities.MyTextFramePlace(new IDTextFrame(frame), Path.Combine(PathUtilities.GetImportDirectory(Job), $"{DocCanonName}_styles.txt"));
                frame.Delete();
                if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
                {
                    // Creates a TextVariable paragraph style based on "default", and one
                    // TextVariable<name> style based on it for each name in the list.
                    IDUtilities.EnsureParagraphStyleExists("TextVariable", idDoc, "default");
                    foreach (var i in PADocumentVariables)
                    {
                        IDUtilities.EnsureParagraphStyleExists("TextVariable" + i, idDoc, "TextVariable");
                    }
                }
            }

            if (addedTextVariables.Any())
            {
                foreach (var variableName in addedTextVariables)
                {
                    var variableFeatures = textVariables[variableName].Features;
                    var newTextVariable = idDoc.TextVariables.Add();
                    newTextVariable.Name = variableName;

                    if (variableFeatures["Type"] == "Character")
                    {
                        newTextVariable.VariableType = idVariableTypes.idMatchCharacterStyleType;
                        SetMatchCharacterStylePreferences(idDoc, newTextVariable, variableFeatures);
                    }
                    else
                    {
                        newTextVariable.VariableType = idVariableTypes.idMatchParagraphStyleType;
                        SetMatchParagraphStylePreferences(idDoc, newTextVariable, variableFeatures);
                    }
                }
            }

            // Adds a "PA"-prefixed paragraph-match variable for each name in the list, e.g.
            // PAHeaderOutside. Each matches the first paragraph on the page in style
            // TextVariable<name>, when that style exists. These are the variables SetupMasterPages
            // inserts into master frames.
            if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
            {
                foreach (var textFrameVariableName in PADocumentVariables)
                {
                    var newTextVariable = idDoc.TextVariables.Add();
                    newTextVariable.Name = "PA" + textFrameVariableName;
                    newTextVariable.VariableType = idVariableTypes.idMatchParagraphStyleType;
                    var matchPara = (MatchParagraphStylePreference)newTextVariable.VariableOptions;
                    var textVariableParent = idDoc.ParagraphStyles.IDItemOrNull("TextVariable" + textFrameVariableName);
                    if (textVariableParent != null)
                    {
                        matchPara.AppliedParagraphStyle = textVariableParent;
                    }

                    matchPara.SearchStrategy = idSearchStrategies.idFirstOnPage;
                }
            }
        }

        /// <summary>
        /// Every option is written only when it differs from the current value. An unknown
        /// paragraph style leaves the applied style unchanged, with no message. The features need
        /// the keys AppliedParagraphStyle, Changecase, DeleteEndPunctuation, SearchStrategy,
        /// TextAfter and TextBefore; a missing key throws KeyNotFoundException.
        /// </summary>
        private static void SetMatchParagraphStylePreferences(Document idDoc, TextVariable newTextVariable, Dictionary<string, string> variableFeatures)
        {
            var matchPara = (MatchParagraphStylePreference)newTextVariable.VariableOptions;
            if (matchPara.IDAppliedParagraphStyle() == null || matchPara.IDAppliedParagraphStyle().Name != variableFeatures["AppliedParagraphStyle"])
            {
                var para = idDoc.ParagraphStyles.IDItemOrNull(variableFeatures["AppliedParagraphStyle"]);
                if (para != null)
                {
                    matchPara.AppliedParagraphStyle = para;
                }
            }

            idChangeCaseOptions options = ParseChangeCaseOption(variableFeatures);
            if (matchPara.Changecase != options)
            {
                matchPara.Changecase = options;
            }

            // Only the exact text "True" turns this on. Likewise any search strategy other than
            // "idFirstOnPage" becomes idLastOnPage.
            bool deleteEndPuctuationValue = variableFeatures["DeleteEndPunctuation"] == "True";
            if (matchPara.DeleteEndPunctuation != deleteEndPuctuationValue)
            {
                matchPara.DeleteEndPunctuation = deleteEndPuctuationValue;
            }

            idSearchStrategies searchStrategyValue = variableFeatures["SearchStrategy"] == "idFirstOnPage" ? idSearchStrategies.idFirstOnPage : idSearchStrategies.idLastOnPage;

            if (matchPara.SearchStrategy != searchStrategyValue)
            {
                matchPara.SearchStrategy = searchStrategyValue;
            }

            if (matchPara.TextAfter != variableFeatures["TextAfter"])
            {
                matchPara.TextAfter = variableFeatures["TextAfter"];
            }

            if (matchPara.TextBefore != variableFeatures["TextBefore"])
            {
                matchPara.TextBefore = variableFeatures["TextBefore"];
            }
        }

        /// <summary>
        /// Both "idLowercase" and "idLowerCase" map to lowercase. An unknown or empty value gives
        /// idNone; a missing "Changecase" key throws.
        /// </summary>
        private static idChangeCaseOptions ParseChangeCaseOption(Dictionary<string, string> variableFeatures)
        {
            var options = idChangeCaseOptions.idNone;
            switch (variableFeatures["Changecase"])
            {
                case "idLowercase":
                case "idLowerCase":
                    options = idChangeCaseOptions.idLowercase;
                    break;
                case "idSentencecase":
                    options = idChangeCaseOptions.idSentencecase;
                    break;
                case "idTitlecase":
                    options = idChangeCaseOptions.idTitlecase;
                    break;
                case "idUppercase":
                    options = idChangeCaseOptions.idUppercase;
                    break;
            }

            return options;
        }

        /// <summary>
        /// A missing character style shows an error: Cancel aborts with QuietPACancel, and OK goes
        /// on to set the other options while leaving the applied style as it was.
        /// </summary>
        private static void SetMatchCharacterStylePreferences(Document idDoc, TextVariable newTextVariable, Dictionary<string, string> variableFeatures)
        {
            var matchChar = (MatchCharacterStylePreference)newTextVariable.VariableOptions;
            var ttChar = idDoc.CharacterStyles.IDItemOrNull(variableFeatures["AppliedCharacterStyle"]);
            if (ttChar == null)
            {
                var messageEN = $"The \"{newTextVariable.Name}\" text variable is trying to use the character style \"{variableFeatures["AppliedCharacterStyle"]}\" but it does not exist.";
                var messageLoc = Localizer.Str("The \"{0}\" text variable is trying to use the character style \"{1}\" but it does not exist.");
                if (DialogResult.Cancel == UI.TestableMessageBox(messageEN, string.Format(messageLoc, newTextVariable.Name, variableFeatures["AppliedCharacterStyle"]), Localizer.Str("Missing Style"), MessageBoxButtons.OKCancel, MessageBoxIcon.Error))
                {
                    throw new QuietPACancel("The user chose to fix the text variable.");
                }
            }
            else
            {
                if (matchChar.IDAppliedCharacterStyle() == null || matchChar.IDAppliedCharacterStyle().Name != variableFeatures["AppliedCharacterStyle"])
                {
                    matchChar.AppliedCharacterStyle = ttChar;
                }
            }

            idChangeCaseOptions options = ParseChangeCaseOption(variableFeatures);
            if (matchChar.Changecase != options)
            {
                matchChar.Changecase = options;
            }

            bool deleteEndPuctuationValue = variableFeatures["DeleteEndPunctuation"] == "True";
            if (matchChar.DeleteEndPunctuation != deleteEndPuctuationValue)
            {
                matchChar.DeleteEndPunctuation = deleteEndPuctuationValue;
            }

            idSearchStrategies searchStrategyValue = variableFeatures["SearchStrategy"] == "idFirstOnPage" ? idSearchStrategies.idFirstOnPage : idSearchStrategies.idLastOnPage;
            if (matchChar.SearchStrategy != searchStrategyValue)
            {
                matchChar.SearchStrategy = searchStrategyValue;
            }

            if (matchChar.TextAfter != variableFeatures["TextAfter"])
            {
                matchChar.TextAfter = variableFeatures["TextAfter"];
            }

            if (matchChar.TextBefore != variableFeatures["TextBefore"])
            {
                matchChar.TextBefore = variableFeatures["TextBefore"];
            }
        }

        private void SetComposer()
        {
            IDDoc.TextDefaults.Composer = "$ID/HL Composer";
        }

        /// <summary>
        /// Horizontal units are checked first and vertical units only when horizontal are valid. If
        /// either is invalid, both are set to millimetres after an information message.
        /// Typographic, text-size and stroke units are set to points on every call.
        /// </summary>
        private void CheckMeasurementUnits()
        {
            string units = "";
            if (!UnitUtilities.ValidMeasurementUnits(IDDoc.ViewPreferences.HorizontalMeasurementUnits))
            {
                units = IDDoc.ViewPreferences.HorizontalMeasurementUnits.ToString();
            }
            else if (!UnitUtilities.ValidMeasurementUnits(IDDoc.ViewPreferences.VerticalMeasurementUnits))
            {
                units = IDDoc.ViewPreferences.VerticalMeasurementUnits.ToString();
            }

            if (!string.IsNullOrEmpty(units))
            {
                var messageEN = $"Publishing Assistant is changing the document measurement units from {units} to millimeters. You should check your document presets in InDesign: File > Document Presets > [Default]... .";
                var messageLoc = Localizer.Str("Publishing Assistant is changing the document measurement units from {0} to millimeters. You should check your document presets in InDesign: File > Document Presets > {1} .");
                UI.TestableMessageBox(
                    messageEN,
                    string.Format(
                        messageLoc,
                        units,
                        "[Default]..."),
                        Localizer.Str("Document Measurement Units"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information);
                IDDoc.ViewPreferences.HorizontalMeasurementUnits = idMeasurementUnits.idMillimeters;
                IDDoc.ViewPreferences.VerticalMeasurementUnits = idMeasurementUnits.idMillimeters;
            }

            IDDoc.ViewPreferences.TypographicMeasurementUnits = idMeasurementUnits.idPoints;
            IDDoc.ViewPreferences.TextSizeMeasurementUnits = idMeasurementUnits.idPoints;
            IDDoc.ViewPreferences.StrokeMeasurementUnits = idMeasurementUnits.idPoints;
        }

        /// <summary>
        /// A style starting with "+Fake" looks the font up by family name only; any other style is
        /// passed with the family name.
        /// </summary>
        private Font GetDefaultFont()
        {
            var defaultFontName = Preferences.DefaultFontName;
            var fontStyle = Preferences.DefaultFontStyle;
            if (fontStyle.StartsWith("+Fake", StringComparison.Ordinal)) // find a font where '+Fake' is the font style
            {
                return FontUtilities.AdobeFont(PAGlobal.IDApp, defaultFontName);
            }
            else
            {
                return FontUtilities.AdobeFont(PAGlobal.IDApp, defaultFontName, fontStyle);
            }
        }
        /// <summary>
        /// A CJK host offers the Chinese mojikumi sets beside the Japanese ones only when its
        /// document is told to show them.
        /// </summary>
        private static void SetupDocumentForCJK(Document idDoc)
        {
            IDO.SetSimpleChineseDefault(idDoc.MojikumiUiPreferences, true);
            IDO.SetTraditionalChineseDefault(idDoc.MojikumiUiPreferences, true);
        }

        //Sets up the Appropriates fonts, style, and font sizes in all four corners of the applicable document
        private void SetupDefaultDocumentFontStyle()
        {
            // Applies the default font to the text defaults and to the normal paragraph style. For
            // the three tolerated COM codes the user is told, and the fallback font named in the
            // code is used unless they press Cancel, which aborts with QuietPACancel. Other COM
            // codes are rethrown after logging.
            ParagraphStyle iNormParaStyle = IDDoc.ParagraphStyles.IDItem("$ID/NormalParagraphStyle");
            try
            {
                var iFont = GetDefaultFont();
                IDDoc.TextDefaults.AppliedFont = iFont;
                iNormParaStyle.AppliedFont = iFont;
            }
            catch (COMException e)
            {
                ErrorUtils.LogException(e);
                ErrorUtils.LogParameters("DocPrefs.DefaultFontName", Preferences.DefaultFontName, "IdDoc.TextDefaults.FontStyle", IDDoc.TextDefaults.FontStyle);
                iNormParaStyle.LogObject();
                // That means "font not found"
                if (e.ErrorCode != 15874 && e.ErrorCode != 15875 && e.ErrorCode != 30477)
                {
                    throw;
                }

                var messageEN = $"InDesign did not recognize the \"{Preferences.DefaultFontStyle}\" font style of the \"{Preferences.DefaultFontName}\" font family. Arial is being used instead.";
                var messageLoc = Localizer.Str("InDesign did not recognize the \"{0}\" font style of the \"{1}\" font family. {2} is being used instead.");
                if (DialogResult.Cancel == UI.TestableMessageBox(
                    messageEN,
                    string.Format(
                        messageLoc,
                        Preferences.DefaultFontStyle,
                        Preferences.DefaultFontName,
                        "Arial"),
                    Localizer.Str("Unrecognized Font"),
                    MessageBoxButtons.OKCancel,
                    MessageBoxIcon.Error))
                {
                    throw new QuietPACancel("The user decided to correct the font problem");
                }

                iNormParaStyle.AppliedFont = "Arial";
                IDDoc.TextDefaults.AppliedFont = "Arial";
            }

            // Leading and point size are set on both the style and the text defaults whichever
            // font was applied above.
            iNormParaStyle.Leading = Preferences.BodyLeadingInPoints;
            iNormParaStyle.PointSize = Preferences.DefaultFontSizeInPoints;
            IDDoc.TextDefaults.Leading = Preferences.BodyLeadingInPoints;
            IDDoc.TextDefaults.PointSize = Preferences.DefaultFontSizeInPoints;
        }

        public void DoExportCurrent(Job jobValue, bool displayMessage)
        {
            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            ProgressFormSetMax(10, DocCanonName + ": Exporting styles", DocCanonName + ": " + Localizer.Str("Exporting styles"));
            ProgressFormSetValue(0, false);
            // The ExportStyles object is built before the save, and the document is saved before
            // the modified styles are exported to current.
            ExportStyles exportStyles = new ExportStyles(IDDoc, ScrText, Preferences, jobValue);
            ProgressFormSetValue(1, false);
            IDDoc.Save(Type.Missing, false, Type.Missing, true);
            ProgressFormSetValue(2, false);
            exportStyles.ExportModifiedStylesToCurrent(displayMessage, this);
            PAGlobal.ProgressForm.Close();
        }

        public void DoExportToTaggedText(Dictionary<string, Dictionary<string, string>> allPreferences)
        {
            // force a save or we get different file paths on different machines
            IDDoc.SaveDocument();
            // The original path is kept to reopen after the copy. An open document already at the
            // temp path is closed without saving before the save to that path.
            var origDocName = IDDoc.FullName;
            var tempInDesignDoc = PathUtilities.GetTempInDesignDocumentPath();

            // close temp doc if necessary
            foreach (Document doc in PAGlobal.IDApp.Documents.IDToEnumerable())
            {
                if (doc.IDFullName() == tempInDesignDoc)
                {
                    doc.Close(idSaveOptions.idNo);      // does not normally happen
                }
            }

            IDDoc.SaveDocument(tempInDesignDoc);
            // Only stories whose labels contain "_" are exported, and the name is the text before
            // the first "_". A label with "body" and "secondary" goes to <name>_diglot_out.txt.
            // Other body stories go to <ScrText.Name>_<name>_out.txt, and their book's saved
            // preferences are recorded once. Intro stories go to ..._intro_out.txt.
            for (var i = 1; i <= IDDoc.Stories.Count; i++)
            {
                var currStory = IDDoc.Stories.IDItem(i);
                if (currStory.Label.Contains("_"))
                {
                    var dravilixlTextName = currStory.Label.Substring(0, currStory.Label.IndexOf("_", StringComparison.Ordinal));
                    string bookName;
                    if (dravilixlTextName.Contains("periph"))
                    {
                        // The book name drops "periph" and the two characters before it: in
                        // "ABC12periph", "periph" starts at 5, so the book name is "ABC". At least
                        // two characters are needed before "periph".
                        bookName = dravilixlTextName.Substring(0, dravilixlTextName.IndexOf("periph", StringComparison.Ordinal) - 2);
                    }
                    else
                    {
                        bookName = dravilixlTextName;
                    }

                    if (currStory.Label.Contains("body"))
                    {
                        if (currStory.Label.Contains("secondary"))
                        {
                            currStory.ExportStoryToFile(Path.Combine(Job.ImportDirectory, dravilixlTextName + "_diglot_out.txt"), true);
                        }
                        else
                        {
                            currStory.ExportStoryToFile(Path.Combine(Job.ImportDirectory, ScrText.Name + "_" + dravilixlTextName + "_out.txt"), true);
                            if (!allPreferences.ContainsKey(bookName))
                            {
                                allPreferences.Add(bookName, Preferences.GetSavedPreferences());
                            }
                        }
                    }
                    else if (currStory.Label.Contains("intro"))
                    {
                        currStory.ExportStoryToFile(Path.Combine(Job.ImportDirectory, ScrText.Name + "_" + dravilixlTextName + "_intro_out.txt"), true);
                    }
                }
            }

            // The document is closed without saving and the original path reopened, so IDDoc is
            // the original document again when this returns.
            IDDoc.Close(idSaveOptions.idNo);
            IDDoc = PAGlobal.IDApp.IDOpenDocument(origDocName);
        }

        public void DoWhiteSpaceReport(WhiteSpaceData data)
        {
            // The caller's vertical units are saved, the report runs in centimetres, and the units
            // are then restored.
            idMeasurementUnits measurementUnits = IDDoc.ViewPreferences.VerticalMeasurementUnits;
            IDDoc.ViewPreferences.VerticalMeasurementUnits = idMeasurementUnits.idCentimeters;
            WhiteSpaceReport(data);
            IDDoc.ViewPreferences.VerticalMeasurementUnits = measurementUnits;
        }

        /// <summary>
        /// Mirrors each page's text frames, groups and the images in grouped rectangles
        /// horizontally. MoveBounds changes the given array in place, turning x1 and x2 into mid −
        /// x2 and mid − x1. On a left page spanning x 0 to 150 with outside 20 and inside 15, mid
        /// is 150 + 5 = 155, so a frame at x 15..75 moves to 80..140.
        /// </summary>
        public void ReflectPages()
        {
            bool TheDWasCJKDiglotVerticalorderReversed = (Preferences.JobType == JobTypes.CJKGrid && Preferences.CJKLayout == CJKLayoutEnum.Vertical);
            foreach (Page pg in IDDoc.Pages.IDToEnumerable())
            {
                pg.MySetActivePage();
                double doubleMidpoint = pg.IDBound(3) - pg.IDBound(1);
                if (pg.Side == idPageSideOptions.idLeftHand)
                {
                    doubleMidpoint += (pg.MarginPreferences.IDOutside() - pg.MarginPreferences.IDInside());
                }
                else
                {
                    doubleMidpoint += (pg.MarginPreferences.IDInside() - pg.MarginPreferences.IDOutside());
                }

                double[] MoveBounds(double[] bounds)
                {
                    var goTop = bounds[3];
                    bounds[3] = doubleMidpoint - bounds[1];
                    bounds[1] = doubleMidpoint - goTop;

                    return bounds;
                }

                foreach (IDTextFrame theFrame in pg.TextFrames.IDToEnumerable())
                {
                    // Do not reverse the left-right order of notes in vertical CJK diglot. PA-1812
                    if (TheDWasCJKDiglotVerticalorderReversed && theFrame.Label.StartsWith("note", StringComparison.Ordinal))
                    {
                        continue;
                    }

                    theFrame.GeometricBounds = MoveBounds(theFrame.IDGeometricBounds());
                }

                foreach (Group theGroup in pg.Groups.IDToEnumerable())
                {
                    theGroup.GeometricBounds = MoveBounds(theGroup.IDGeometricBounds());
                    foreach (object pi in theGroup.PageItems.IDToEnumerable())
                    {
                        if (pi is InDesign.Rectangle)
                        {
                            foreach (Image im in ((InDesign.Rectangle)pi).Images.IDToEnumerable())
                            {
                                im.GeometricBounds = MoveBounds(im.IDGeometricBounds());
                            }
                        }
                    }

                }
            }
        }

        /// <summary>
        /// Sets the ruler origin and zero point, turns off SmartTextReflow, forces the tagged-text
        /// style conflict setting, and on ID2020 or later applies the HarfBuzz preference.
        /// </summary>
        private void RefreshIDDocumentPreferences()
        {
            // There is a small chance that this is needed to fix the problem of shy links. But is it worth the time?
            if (IDDoc.ViewPreferences.RulerOrigin != idRulerOrigin.idSpreadOrigin)
            {
                IDDoc.ViewPreferences.RulerOrigin = idRulerOrigin.idSpreadOrigin;
            }

            IDDoc.IDSetZeroPoint();

            // The current script version is captured first. It is set to the running release while
            // SmartTextReflow is turned off, then put back, so the caller's script version is
            // unchanged on return.
            object version = PAGlobal.IDApp.ScriptPreferences.Version;
            if ((string)PAGlobal.IDApp.ScriptPreferences.Version != PAGlobal.IDVersion.ReleaseNumberString)
            {
                PAGlobal.IDApp.ScriptPreferences.Version = PAGlobal.IDVersion.ReleaseNumber;
            }

            if (IDDoc.TextPreferences.SmartTextReflow)
            {
                IDDoc.TextPreferences.SmartTextReflow = false;
            }

            if ((string)PAGlobal.IDApp.ScriptPreferences.Version != (string)version)
            {
                PAGlobal.IDApp.ScriptPreferences.Version = version;
            }

            if (PAGlobal.IDApp.TaggedTextImportPreferences.StyleConflict != idStyleConflict.idPublicationDefinition)
            {
                PAGlobal.IDApp.TaggedTextImportPreferences.StyleConflict = idStyleConflict.idPublicationDefinition;
            }

            if (IDUtilities.IDScriptVersion >= IDReleases.ID2020)
            {
                IDUtilities.SetHarfBuzz(Preferences.HarfBuzz);
            }
        }

        private void LoadSwatches()
        {
            // Loads swatches.ase from the import directory only when it exists.
            if (File.Exists(Path.Combine(Job.ImportDirectory, "swatches.ase")))
            {
                IDDoc.LoadSwatches(Path.Combine(Job.ImportDirectory, "swatches.ase"));
            }
        }

        public void DebugSave()
        {
            IDDoc.DebugSave();
        }

        public override string ToString()
        {
            return this.DocFileName;
        }

        public void DoRebuildMarginalVerses(Page startPage, OperationOptions options)
        {
            // When marginal verses are off, a warning is shown and nothing is rebuilt, and no
            // progress form opens.
            if (!Preferences.MarginalAnchoredVerses)
            {
                UI.TestableMessageBox(
                    "Marginal verses are not enabled for this job.",
                    Localizer.Str("Marginal verses are not enabled for this job."),
                    Localizer.Str("Marginal Verses"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning);
                return;
            }

            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            this.RebuildMarginalVerses(startPage, options);
            PAGlobal.ProgressForm.Close();
        }

        /// <summary>
        /// Checks run in a fixed order, and the first match decides: cover, custom layouts as study
        /// bible, diglot, vertical, concordance, then BasicBible. A job with both ppDiglot and
        /// ppConcordance set to "Yes" becomes Diglot.
        /// </summary>
        private static PageTypeClass GetDocumentType(Job job)
        {
            var jobSpecs = job.JobSpecs;
            if (jobSpecs.GetValue("ppPODCover") == "Yes")
            {
                return PageTypeClass.Cover;
            }

            if (jobSpecs.JobType == JobTypes.CustomLayoutExtended || jobSpecs.JobType == JobTypes.CustomLayoutStandard)
            {
                return PageTypeClass.StudyBible;
            }

            if (jobSpecs.GetValue("ppDiglot") == "Yes")
            {
                return PageTypeClass.Diglot;
            }

            if (jobSpecs.GetValue("ppChineseJapaneseLayout") == "Vertical")
            {
                return PageTypeClass.VerticalBible;
            }

            if (jobSpecs.GetValue("ppConcordance") == "Yes")
            {
                return PageTypeClass.Concordance;
            }

            return PageTypeClass.BasicBible;
        }

        /// <summary>
        /// The same order as the job-spec version, except that vertical also requires a CJK job.
        /// </summary>
        private static PageTypeClass GetDocumentType(PADocPreferences docPrefs)
        {
            if (docPrefs.PODCover)
            {
                return PageTypeClass.Cover;
            }

            if (docPrefs.StudyBible)
            {
                return PageTypeClass.StudyBible;
            }

            if (docPrefs.Diglot)
            {
                return PageTypeClass.Diglot;
            }

            if (docPrefs.CJKLayout == CJKLayoutEnum.Vertical && docPrefs.IsCJKJob)
            {
                return PageTypeClass.VerticalBible;
            }

            if (docPrefs.Concordance)
            {
                return PageTypeClass.Concordance;
            }

            return PageTypeClass.BasicBible;
        }

        /// <summary>
        /// With an existing document, the type comes from its saved preferences. The instance then
        /// gets refreshed InDesign preferences, a check that a diglot has secondary preferences,
        /// and object styles for an existing document. Without one, the type comes from the job
        /// specs and the instance has no IDDoc until DoCreate.
        /// </summary>
        public static PADocument CreatePADocument(Job job, BreakingChanges breakingChanges, Document idDoc = null)
        {
            PageTypeClass docType;
            PADocPreferences docPrefs = null;
            if (idDoc != null)
            {
                docPrefs = new PADocPreferences(job.ScrText, idDoc, false, false, job);
                docType = GetDocumentType(docPrefs);
            }
            else
            {
                docType = GetDocumentType(job);
            }

            PADocument doc;

            switch (docType)
            {
                case PageTypeClass.BasicBible:
                    doc = new BBDocument(idDoc, job, breakingChanges);
                    break;
                case PageTypeClass.Diglot:
                    doc = new DGDocument(idDoc, job, breakingChanges);
                    break;
                case PageTypeClass.VerticalBible:
                    doc = new BBVDocument(idDoc, job, breakingChanges);
                    break;
                case PageTypeClass.StudyBible:
                    doc = new SBDocument(idDoc, job, breakingChanges);
                    break;
                case PageTypeClass.Concordance:
                    doc = new CNCDocument(idDoc, job, breakingChanges);
                    break;
                case PageTypeClass.Cover:
                    doc = new CVDocument(idDoc, job, breakingChanges);
                    break;
                default:
                    throw new ArgumentOutOfRangeException();
            }

            if (idDoc != null)
            {
                doc.RefreshIDDocumentPreferences();
                if (docPrefs.Diglot)
                {
                    if (docPrefs.SecondaryDocPrefs == null)
                    {
                        throw new NotSupportedException("Could not load the secondary doc prefs.");
                    }
                }

                doc.SetupObjectStyles();
            }

            return doc;
        }

        #region Place Text
        /// <summary>
        /// Flows the body file, then the intro, then adds pages until the body thread stops
        /// overflowing. Appending saves first and places the body on a new page after the old last
        /// page; otherwise the body goes on the first page. It returns false when the place or the
        /// intro fails, and true otherwise.
        /// </summary>
        public bool PlaceFiles(string introFileName, string bodyFileName, bool appendFiles, OperationOptions options)
        {
            var currPageCount = 0;
            CancelUtilities.CheckCancel();
            ProgressFormSetMax(2, DocCanonName + ": Flowing the body text into the document", DocCanonName + ": " + Localizer.Str("Flowing the body text into the document"));
            ProgressFormSetValue(1, false);
            Page firstMainTextPageOfOldDoc;
            Page startingPage;
            if (appendFiles)
            {
                IDDoc.Save(Type.Missing, false, Type.Missing, false);
                startingPage = IDDoc.Pages.IDLast();
                firstMainTextPageOfOldDoc = startingPage;
                startingPage = IDDoc.Pages.Add(idLocationOptions.idAtEnd, Type.Missing);
            }
            else
            {
                startingPage = IDDoc.Pages.IDFirst();
                firstMainTextPageOfOldDoc = startingPage;
            }

            CancelUtilities.CheckCancel();
            ProgressFormSetValue(1, false);
            Story stTextStory;
            double[] idPlace;
            if (Preferences.RequiresIDME && Preferences.RTLPageBinding && Preferences.NumberOfColumns == 2)
            {
                // For an RTL two-column layout with IDME, the place point is the page's right edge
                // minus the left margin: a page ending at x 150 with left margin 15 places at x
                // 135.
                idPlace = new double[] { startingPage.IDBound(3) - startingPage.MarginPreferences.IDLeft(), startingPage.MarginPreferences.IDTop() };
            }
            else
            {
                idPlace = new double[] { startingPage.MarginPreferences.IDLeft(), startingPage.MarginPreferences.IDTop() };
            }

            try
            {
                stTextStory = MyPagePlace(startingPage, bodyFileName, idPlace);
            }
            catch (PlaceException e)
            {
                // A PlaceException is reported to the user, and COM code 2 returns false quietly.
                // Any other COM error is rethrown.
                e.ReportToUser();
                return false;
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 2)
                    return false;
                else
                    throw;
            }

            ProgressFormSetValue(1, false);
            CancelUtilities.CheckCancel();
            stTextStory.Label = DocCanonName + "_body";
            // The conditions of the placed text hide their text (as the document keeps them) before
            // the intro is placed and pages are added, so that pages are added for the text shown only.
            IDDoc.SetConditionalTextVisibility(BreakingChanges);
            IDTextFrame firstMainTextFrameOfNewDoc = startingPage.TextFrames.IDFirst();
            firstMainTextFrameOfNewDoc.SetStoryDirection(Preferences);
            firstMainTextFrameOfNewDoc = firstMainTextFrameOfNewDoc.IDStartTextFrame();  // Even if it's the start it shouldn't hurt
            if (Preferences.IsCJKJob)
            {
                // Column width is rounded to whole characters: DefaultColWidth 99 with
                // DefaultFontSize 9 gives 11 characters, 99. The frame height is a number of
                // leadings minus one leading plus one font size. With BodyFrameBottom −
                // BodyFrameTop = 178, leading 12 and size 10, that gives (178 + 12 − 10) / 12 = 15
                // leadings, and 15 × 12 − 12 + 10 = 178.
                var scaledAndAdjustedWidth = (Preferences.DefaultColWidth / Preferences.DefaultFontSize).PrettyDarnCloseFloor() * Preferences.DefaultFontSize;
                firstMainTextFrameOfNewDoc.TextFramePreferences.TextColumnFixedWidth = scaledAndAdjustedWidth;
                var originalBounds = firstMainTextFrameOfNewDoc.IDGeometricBounds();
                // The original code used to reduce the number of lines across while space between lines made room for this but we
                // need "aux lines" now for when column gridlines are on, so we need something like this
                var onlyRoomFor = ((Preferences.BodyFrameBottom - Preferences.BodyFrameTop
                    + Preferences.BodyLeading - Preferences.DefaultFontSize) / Preferences.BodyLeading).PrettyDarnCloseFloor()
                                  * Preferences.BodyLeading - Preferences.BodyLeading + Preferences.DefaultFontSize;
                originalBounds[2] = originalBounds[0] + onlyRoomFor;
                firstMainTextFrameOfNewDoc.GeometricBounds = originalBounds;
                // The same height and width are applied to every frame further along the thread.
                while (firstMainTextFrameOfNewDoc.IDNextTextFrame() != null)
                {
                    firstMainTextFrameOfNewDoc = firstMainTextFrameOfNewDoc.IDNextTextFrame();
                    originalBounds = firstMainTextFrameOfNewDoc.IDGeometricBounds();
                    originalBounds[2] = originalBounds[0] + onlyRoomFor;
                    firstMainTextFrameOfNewDoc.GeometricBounds = originalBounds;
                    firstMainTextFrameOfNewDoc.TextFramePreferences.TextColumnFixedWidth = scaledAndAdjustedWidth;
                }
            }

            IDDoc.SetDefaultParaDirection(Preferences);
            CancelUtilities.CheckCancel();
            // Fills the last page with the missing column frames and continues from the frame it
            // returns.
            firstMainTextFrameOfNewDoc = AddNecessaryColsToLastPage();
            ProgressFormSetValue(2, true); // We don't want the user to be able to cancel while we're placing the intro,
                                           // because the 'cancel' mechanism raises an exception from a generally unexpected
                                           // place, which results in "FILE IMPORT FAILED" This means: if the user
                                           // decides to abort while we are in the process of importing an appended book,
                                           // the user will need to try again.
            CancelUtilities.CheckCancel();
            ProgressFormSetMax(5, DocCanonName + ": Setting up the introduction", DocCanonName + ": " + Localizer.Str("Setting up the introduction"));
            ProgressFormSetValue(1, false);

            CancelUtilities.CheckCancel();

            // When appending, the intro begins on the old document's last page, not on the page
            // the body was placed on.
            if (appendFiles)
            {
                startingPage = firstMainTextPageOfOldDoc;
            }

            startingPage.MySetActivePage();
            bool retvalue = PlaceIntro(startingPage, introFileName, appendFiles, ref firstMainTextFrameOfNewDoc, options);

            CancelUtilities.CheckCancel();
            // A failed intro during an append closes the document without saving and reopens it
            // from its path. IDDoc is left null, so the caller must not use this instance's
            // document afterwards.
            if (appendFiles && !retvalue)
            {
                // Rename the original document back to what it originally was.
                string newDocName = IDDoc.FullName;
                IDDoc.Close(idSaveOptions.idNo);
                IDDoc = null;
                PAGlobal.IDApp.Open(newDocName, true, idOpenOptions.idDefaultValue);
                return false;
            }
            // Pages are added after the thread's last body frame (the intro's page may have added
            // one already) until the text fits.
            firstMainTextFrameOfNewDoc = firstMainTextFrameOfNewDoc.IDEndTextFrame();
            // AddPage threads the new page's frames after the current end frame, and the loop
            // re-reads the end of the thread after each page.
            while (firstMainTextFrameOfNewDoc.Overflows)
            {
                currPageCount++;
                ProgressFormSetValue(currPageCount, false);
                CancelUtilities.CheckCancel();
                startingPage = AddPage(options, firstMainTextFrameOfNewDoc);
                firstMainTextFrameOfNewDoc = firstMainTextFrameOfNewDoc.IDEndTextFrame();
                CancelUtilities.CheckCancel();
            }

            ProgressFormSetValue(5, false);

            firstMainTextPageOfOldDoc.MySetActivePage();
            return true;
        }

        /// <summary>
        /// Adds text frames to make the last page of the document have the right number of
        /// columns.
        /// </summary>
        private IDTextFrame AddNecessaryColsToLastPage()
        {
            int i;
            Page pgLastPage = IDDoc.Pages.IDLast();
            if (pgLastPage.TextFrames.Count == Preferences.NumberOfColumns)
            {
                return pgLastPage.TextFrames.IDFirst();
            }

            IDTextFrame tfPreviousTextFrame = pgLastPage.TextFrames.IDFirst();
            double[] thefeebs = tfPreviousTextFrame.IDGeometricBounds(); // {x1, y1, x2, y2}
            double doxValue = thefeebs[1];
            double colWidth = thefeebs[3] - thefeebs[1]; // y2 - y1 = width of the column
            // Adds frames from the current count up to NumberOfColumns − 1. Each is offset i
            // column widths plus i gutters from the first frame, to the left for IDME RTL and to
            // the right otherwise, and threaded after the previously added frame. With the first
            // frame at x 15..75 and gutter 5, i = 1 gives 80..140 and i = 2 gives 145..205.
            for (i = pgLastPage.TextFrames.Count; i <= Preferences.NumberOfColumns - 1; i++)
            {
                IDTextFrame tfX = pgLastPage.TextFrames.IDAdd();
                tfX.SetStoryDirection(Preferences);
                if (Preferences.RequiresIDME && Preferences.RTLPageBinding)
                {
                    thefeebs[1] = doxValue - (colWidth * i) - (pgLastPage.MarginPreferences.IDColumnGutter() * i);
                    thefeebs[3] = thefeebs[1] + colWidth;
                }
                else
                {
                    thefeebs[1] = doxValue + (colWidth * i) + (pgLastPage.MarginPreferences.IDColumnGutter() * i);
                    thefeebs[3] = thefeebs[1] + colWidth;
                }

                tfX.GeometricBounds = thefeebs;
                tfX.PreviousTextFrame = tfPreviousTextFrame;
                tfPreviousTextFrame = tfX;
            }

            return tfPreviousTextFrame;
        }

        private bool PlaceIntro(Page firstIntroPage, string introFileName, bool appendFiles, ref IDTextFrame firstMainTextFrameOfNewDoc, OperationOptions options)
        {
            var onFirstPage = true;
            var tooShort = false;
            IDTextFrame nicelyPositionedIntro = null;
            IDTextFrame previousIntroFrame = null;
            // Each pass puts one intro frame on one page and threads it after the previous pass's
            // frame. The loop ends once a frame no longer overflows, or when an append check or
            // error returns false.
            while (true)
            {
                CancelUtilities.CheckCancel();
                // On the first page of an append, a page that already has an intro moves the work
                // to the next page. Otherwise an existing ColumnBalance frame is reused with the
                // IntroFrame style; with none, the next page is used.
                if (appendFiles && onFirstPage)
                {
                    IDTextFrame introFrame = GetFrameByLabel("intro", firstIntroPage);
                    if (introFrame != null)
                    {
                        firstIntroPage = IDDoc.Pages.IDNext(firstIntroPage);
                        onFirstPage = false;
                    }
                    else
                    {
                        // PA-870: If appending a chapter and a book is already appended and this is the last page of that, make sure
                        // there is a chapters and page reference frame first; There may be an intro if the main text
                        // is laid out so that there is only room for a small amount, just enough to interfere here):
                        nicelyPositionedIntro = GetFrameByLabel("ColumnBalance", firstIntroPage);
                        if (nicelyPositionedIntro != null)
                        {
                            IDUtilities.ApplyObjectStyleToObject(IDDoc, nicelyPositionedIntro, "IntroFrame");
                        }
                        else
                        {
                            firstIntroPage = IDDoc.Pages.IDNext(firstIntroPage);
                            onFirstPage = false;
                        }
                    }
                }

                if (IDDoc.Pages.IDLast().Id == firstIntroPage.Id)
                {
                    // we always need another page below, so we make sure we have one here
                    LabelBodyFrames(firstIntroPage);
                    IDTextFrame lastFrame = PAPage.GetNewPageClass(this, firstIntroPage, options).BodyFrames.Last();
                    AddPage(options, lastFrame);
                }

                if (nicelyPositionedIntro == null)
                {
                    nicelyPositionedIntro = AddIntroFrameToPage(firstIntroPage, previousIntroFrame);
                }

                // The hidden intro frame is set up and the intro file placed only on the first
                // pass. Later frames receive text through threading.
                if (previousIntroFrame == null)
                {
                    IDUtilities.SetupHiddenIntroFrame(firstIntroPage, introFileName, Preferences, nicelyPositionedIntro.IDGeometricBounds());
                }

                double[] introFrameSize = nicelyPositionedIntro.IDGeometricBounds();
                SetupIntroFrame(firstIntroPage, nicelyPositionedIntro, previousIntroFrame);
                Story introTextStory;

                if (previousIntroFrame == null)
                {
                    try
                    {
                        introTextStory = IDUtilities.MyTextFramePlace(nicelyPositionedIntro, introFileName);
                    }
                    catch (COMException e)
                    {
                        if (e.ErrorCode == 2)
                        {
                            return false; // main text file missing
                        }

                        throw;
                    }

                    // An intro story shorter than two characters counts as no intro: its frame is
                    // deleted and false is returned.
                    if (nicelyPositionedIntro.ParentStory.IDContents().Length < 2)
                    {
                        nicelyPositionedIntro.Delete();
                        return false;
                    }

                    introTextStory.Label = DocCanonName + "_intro";
                    if (Preferences.IsCJKJob)
                    {
                        // For CJK the intro width is rounded to whole characters across the page
                        // width minus both margins, and the height measured before is restored.
                        double Ysize = nicelyPositionedIntro.IDGeometricBound(2) - nicelyPositionedIntro.IDGeometricBound(0);
                        var scaledAndAdjustedWidth = ((Preferences.PageWidth - Preferences.InsideMargin - Preferences.OutsideMargin) / Preferences.DefaultFontSize).PrettyDarnCloseFloor() * Preferences.DefaultFontSize;
                        nicelyPositionedIntro.TextFramePreferences.TextColumnFixedWidth = scaledAndAdjustedWidth;
                        var originalBounds = nicelyPositionedIntro.IDGeometricBounds();
                        originalBounds[2] = originalBounds[0] + Ysize;
                        nicelyPositionedIntro.GeometricBounds = originalBounds;
                    }
                }

                if (nicelyPositionedIntro.IDContents() == "\r" || nicelyPositionedIntro.IDContents() == "\r ")
                {
                    // The definition of too short generally.
                    // SB-154 Account for upper top margin preference (.125") if the intro frame is "empty"
                    // SB-154: Removed 'additional height' of 1 LS code to avoid double spacing
                    if (!nicelyPositionedIntro.Overflows)
                    {
                        // An intro holding only a return shrinks to a sliver that starts 0.02
                        // picas above the top margin and is 0.01 picas tall. The loop then ends.
                        introFrameSize[0] = firstIntroPage.MarginPreferences.IDTop() - 0.02.ConvertUnits(MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits);
                        introFrameSize[2] = introFrameSize[0] + 0.01.ConvertUnits(MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits);
                        nicelyPositionedIntro.GeometricBounds = introFrameSize;
                        break;
                    }
                }

                if (appendFiles && onFirstPage)
                {
                    // Appending needs room. An overflowing intro with fewer than 6 lines, or a
                    // fitted intro leaving less than three body leadings beneath it, shows a
                    // message and returns false. The trial fit's bounds are restored after the
                    // test.
                    if (nicelyPositionedIntro.Overflows)
                    {
                        // Test the height for 6 lines
                        if (nicelyPositionedIntro.Lines.Count < 6)
                        {
                            tooShort = true;
                        }
                    }
                    else
                    {
                        object geoBounds = nicelyPositionedIntro.GeometricBounds;
                        nicelyPositionedIntro.Fit(idFitOptions.idFrameToContent);
                        // if there's not enough room for the body text under the intro frame, set tooShort
                        if (!IDUtilities.EnoughRoomForTextUnderFrame(firstIntroPage, nicelyPositionedIntro, Preferences.BodyLeading * 3))
                        {
                            tooShort = true;
                        }

                        nicelyPositionedIntro.GeometricBounds = geoBounds;
                    }

                    if (tooShort)
                    {
                        string messageEN = "There is not enough room on the last page of the existing book to append a new book. Please use the menu command 'File > Add Paratext Books' instead.";
                        string messageLoc = Localizer.Str("There is not enough room on the last page of the existing book to append a new book.") + "\r\n" + Localizer.Str("Please use the menu command 'File > Add Paratext Books' instead.");
                        UI.TestableMessageBox(
                            messageEN, messageLoc,
                            null,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
                        return false;
                    }
                }

                nicelyPositionedIntro.BringToFront();

                // In the case where we thought we could fit 6 lines, the text might
                // have changed.
                if (!nicelyPositionedIntro.Overflows)
                {
                    TightFitIntroFrame(firstIntroPage, nicelyPositionedIntro);
                    nicelyPositionedIntro.WaitForFrameToSettle();

                    // Done unless in appending mode...
                    if (!(appendFiles && onFirstPage))
                    {
                        break;
                    }
                    else
                    {
                        // A body frame is built under the intro. If it does not show the whole
                        // existing story, the loop ends as is. If it does, its onward link is cut,
                        // the last page deleted, and the caller's main frame reference moved to
                        // it.
                        IDTextFrame tfTextFrame = SetupAppendBodyText(firstIntroPage, nicelyPositionedIntro);
                        IDUtilities.ApplyObjectStyleToObject(IDDoc, tfTextFrame, "AppendedBodyFrameUnderIntro", false, false);

                        // In case the user made the window too short to see any of the existing text
                        if (tfTextFrame.IDContents() != tfTextFrame.ParentStory.IDContents())
                        {
                            break;
                        }

                        tfTextFrame.NextTextFrame = idNothingEnum.idNothing;
                        IDDoc.Pages.IDLast().Delete();
                        firstMainTextFrameOfNewDoc = tfTextFrame; // tfIntro is now pointing at the main body of the text!
                        break;
                    }
                }

                // A frame that is empty while still overflowing means even its first line cannot
                // fit, so the problem is logged and false is returned.
                if (nicelyPositionedIntro.IDContents() == "")
                {
                    // In jobs with really large point sizes this problem is more likely, because the width in
                    // points is adjusted unnecessarily.  However, it is not as simple as just expanding the page size as
                    // text on left/right pages may not align with the adjustment, so this will just have to remain a
                    // "check manually for breaks if this very large situation occurs"
                    Paragraph iParagraph = nicelyPositionedIntro.GetFirstParagraphInStoryThatIsNotInAFrame();
                    var messageEN = $"A line in the introduction with the paragraph style \"{iParagraph.IDAppliedParagraphStyle().Name}\" does not fit in the column. Try setting this style to a smaller point size.";
                    var messageLoc = Localizer.Str("A line in the introduction with the paragraph style \"{0}\" does not fit in the column. Try setting this style to a smaller point size.");
                    LogError(messageEN, string.Format(messageLoc, iParagraph.IDAppliedParagraphStyle().Name), null, null, options);
                    return false;
                }

                if (Preferences.VerticalJustify)
                {
                    nicelyPositionedIntro.TextFramePreferences.VerticalJustification = idVerticalJustification.idJustifyAlign;
                    nicelyPositionedIntro.WaitForFrameToSettle();
                }

                // Next pass: this frame becomes the previous one and a new frame is made on the
                // following page.
                previousIntroFrame = nicelyPositionedIntro;
                nicelyPositionedIntro = null;
                firstIntroPage = IDDoc.Pages.IDNext(firstIntroPage);
                onFirstPage = false;
            }

            // After the loop the last intro frame is loose-fitted, unless vertical justification
            // is on or the frame is empty.
            if (!Preferences.VerticalJustify && nicelyPositionedIntro.IDContents() != "")
            {
                LooseFitIntroFrame(firstIntroPage, nicelyPositionedIntro);
            }
            return true;
        }
        #endregion

        #region Text Manipulation

        /// <summary>
        /// Adds a page at the end, or uses existingPage, and applies the first master. Every page
        /// but the first gets one body frame per column, labelled body&lt;n&gt;_&lt;page&gt; and
        /// threaded. Header, footer and note frames follow. The page selected before the call is
        /// made active again.
        /// </summary>
        public Page AddPage(OperationOptions options, IDTextFrame previousBodyFrame = null, Page existingPage = null)
        {
            Page originalActivePage = IDUtilities.GetSelectedPage(IDDoc);
            if (Book != null)
            {
                // Automatic pagination on the InDesign book is turned off before pages are added.
                Book.AutomaticPagination = false;
            }

            Page newPage = existingPage ?? IDDoc.Pages.Add(idLocationOptions.idAtEnd, Type.Missing);
            bool firstPage = IDDoc.Pages.IDFirst().Id == newPage.Id;
            newPage.AppliedMaster = IDDoc.MasterSpreads.IDFirst();  // always create pages with the default master

            if (!firstPage)
            {
                for (var jLoop = 0; jLoop <= newPage.MarginPreferences.ColumnCount - 1; jLoop++)
                {
                    IDTextFrame f = newPage.TextFrames.IDAdd();
                    IDUtilities.SetupBodyFrameDefaults(f, this);
                    // Need to set the size in an LTR multi-column document so that the text will flow in the RTL order we want.
                    if (Preferences.RequiresIDME && Preferences.RTLPageBinding)
                        f = PositionBodyFrameOnPageRTL(newPage, jLoop, f);
                    else
                        f = PositionBodyFrameOnPageLTR(newPage, jLoop, f);
                    // See SB-82, hopefully this is not needed, but included it just in case something
                    // earlier did not do this step and just to be consistent
                    if (!BreakingChanges[BreakingChangesEnum.BodyObjectStyleUnfixedWidth])
                    {
                        f.TextFramePreferences.UseFixedColumnWidth = true;
                    }

                    // Add a bunch of frames to each page in the right spots. Make sure it's
                    // linked, and the text is in the right direction and so on.
                    f.Label = "body" + Convert.ToString(jLoop + 1) + "_" + newPage.Name;
                    // With no frame given, the link source is "body<NumberOfColumns>" on the
                    // previous page. When that page has an "intro<NumberOfColumns>" frame starting
                    // at the top margin (within one leading) with no previous frame,
                    // "body<NumberOfColumns>1" is used instead, e.g. "body21" for two columns.
                    if (previousBodyFrame == null)
                    {
                        //OriginalBodyFrame is going to be the last one on the current page to have the body text in it.
                        IDTextFrame previousPageIntro = IDUtilities.GetFrameByLabel("intro" + Preferences.NumberOfColumns.ToString(), IDDoc.Pages.IDPrevious(newPage));
                        if (previousPageIntro != null)
                        {
                            if (MathUtilities.DoubleEquals(previousPageIntro.IDGeometricBound(0), newPage.MarginPreferences.IDTop(), Preferences.BodyLeading) && previousPageIntro.PreviousTextFrame == null)
                            {
                                // intro goes up to and fills the top, we're at a first frame of a page, we link from the last column to here.
                                // Without this check, text appended after an intro ending on the first line of a page
                                // would be linked to the last column instead of the first one.
                                previousBodyFrame = IDUtilities.GetFrameByLabel("body" + Preferences.NumberOfColumns.ToString() + 1.ToString(), IDDoc.Pages.IDPrevious(newPage));
                            }
                            else
                            {
                                previousBodyFrame = IDUtilities.GetFrameByLabel("body" + Preferences.NumberOfColumns.ToString(), IDDoc.Pages.IDPrevious(newPage));
                            }

                            // Very first page of document
                            if (previousBodyFrame == null)
                            {
                                // If no source frame is found, the previous page's frames are
                                // labelled first and the same lookup is repeated.
                                LabelBodyFrames(IDDoc.Pages.IDPrevious(newPage));
                                if (MathUtilities.DoubleEquals(previousPageIntro.IDGeometricBound(0), newPage.MarginPreferences.IDTop(), Preferences.BodyLeading) && previousPageIntro.PreviousTextFrame == null)
                                {
                                    previousBodyFrame = IDUtilities.GetFrameByLabel("body" + Preferences.NumberOfColumns.ToString() + 1.ToString(), IDDoc.Pages.IDPrevious(newPage));
                                }
                                else
                                {
                                    previousBodyFrame = IDUtilities.GetFrameByLabel("body" + Preferences.NumberOfColumns.ToString(), IDDoc.Pages.IDPrevious(newPage));
                                }
                            }
                        }
                        else
                        {
                            previousBodyFrame = IDUtilities.GetFrameByLabel("body" + Preferences.NumberOfColumns.ToString(), IDDoc.Pages.IDPrevious(newPage));
                        }
                    }

                    if (previousBodyFrame == null)
                    {
                        previousBodyFrame = IDUtilities.GetFrameByLabel("body", IDDoc.Pages.IDPrevious(newPage)); // one column layout
                    }

                    if (previousBodyFrame != null)
                    {
                        f.PreviousTextFrame = previousBodyFrame;
                    }

                    // Each new frame becomes the source for the next column, so the page's frames
                    // chain in column order after the given frame.
                    previousBodyFrame = f;
                }
            }


            bool createTVHeaderFooters = Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders);

            PAPage.CreateHeaderFrame(newPage, IDDoc, Preferences, createTVHeaderFooters);
            PAPage.CreateFooterFrame(newPage, IDDoc, Preferences, createTVHeaderFooters);

            // Add PA content frame to hold all the PA entities
            CreateNoteFrame(newPage);

            // The text-variable frame is added only with the CreateTextFrameTextVariables
            // development option, through SafeGetNewPageClass.
            if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
            {
                var tvPage = PAPage.SafeGetNewPageClass(this, newPage, options);
                tvPage.CreateTextVariableTextFrame(newPage, IDDoc, Preferences, Job, options);
            }

            IDUtilities.MySetActivePage(originalActivePage);
            return newPage;
        }

        /// <summary>
        /// Creates a frame from the top margin down to the bottom margin, within the page's side
        /// margins. It is sent to the back, filled with Paper and given the IntroFrame style.
        /// </summary>
        public IDTextFrame AddIntroFrameToPage(Page pg, IDTextFrame tfPreviousIntro)
        {
            IDTextFrame tfintro; // Put the intro frame in this variable
            tfintro = pg.TextFrames.IDAdd();
            tfintro.SetStoryDirection(Preferences);
            double[] gb = tfintro.IDGeometricBounds(); // {x1, y1, x2, y2}
            gb[0] = pg.MarginPreferences.IDTop();
            // For the first intro frame with an empty footer and FooterPageNumber first-page
            // headers, the bottom is raised by one leading plus half the footer space above, and
            // body frames are cut to that line. With page height 210, bottom margin 20, leading 12
            // and FooterFrameSpaceAbove 6, this gives 210 − 20 − 15 = 175.
            if (tfPreviousIntro == null && Preferences.FooterEmpty && Preferences.FirstPageHeaders == FirstPageHeadersOptions.FooterPageNumber)
            {
                gb[2] = pg.IDBound(2) - pg.MarginPreferences.IDBottom() - (Preferences.BodyLeading + Preferences.FooterFrameSpaceAbove / 2d);
                // PA-4481 reduce body frame height when footer is removed
                ReduceBodyFrameHeights(pg, gb[2]);
            }
            else
            {
                gb[2] = pg.IDBound(2) - pg.MarginPreferences.IDBottom();
            }

            // Bug PA-1027: Intro was going too low because of the change to make the body frame start
            // right below the intro frame: Put the intro frame at the bottom outside margin.
            GeometryUtilities.AdjustGbLeftRightMargins(pg, gb, Preferences.RequiresIDME && Preferences.RTLPageBinding);
            tfintro.GeometricBounds = gb;
            tfintro.SendToBack();
            tfintro.FillColor = IDDoc.Swatches["Paper"];
            IDUtilities.ApplyObjectStyleToObject(IDDoc, tfintro, "IntroFrame");
            return tfintro;
        }

        private static void ReduceBodyFrameHeights(Page page, double bottom)
        {
            // Only frames labelled "body..." or unlabelled are changed, and only when their bottom
            // lies below the limit. Tops and widths are kept.
            foreach (IDTextFrame frame in page.TextFrames.IDToList())
            {
                // Work around frames which do not have labels but seem to be body frames if you look closely at the content
                if (frame.Label.StartsWith("body", StringComparison.Ordinal) || frame.Label == "")
                {
                    var gb = frame.IDGeometricBounds();
                    if (gb[2] > bottom)
                    {
                        gb[2] = bottom;
                        frame.GeometricBounds = gb;
                    }
                }
            }
        }

        public void SetupIntroFrame(Page pg, IDTextFrame tfintro, IDTextFrame tfPreviousIntro)
        {
            // The label is "intro" plus the page name. The frame is set to one column, top
            // alignment and OMA, and threaded after the previous intro frame when there is one.
            tfintro.Label = "intro" + pg.Name;
            tfintro.TextFramePreferences.TextColumnCount = 1;
            tfintro.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign;
            IDUtilities.SetupOMA(tfintro, Preferences, IDDoc);

            if (tfPreviousIntro != null)
            {
                tfintro.PreviousTextFrame = tfPreviousIntro;
            }
        }

        /// <summary>
        /// Fit the intro frame based on equivalent to InDesign "Fit frame to content" for the text object, but in this
        /// case we only support overflows for the document level docType of doc
        /// </summary>
        protected void TightFitIntroFrame(Page pg, IDTextFrame tfIntro)
        {
            // A lone frame uses FitFrameBottomToContent when FixIntroductionFrameSize is set, and
            // InDesign's fit otherwise. The last frame of a thread always fits its bottom.
            if (tfIntro.PreviousTextFrame == null && tfIntro.NextTextFrame == null) /*Single frame*/
            {
                if (BreakingChanges[BreakingChangesEnum.FixIntroductionFrameSize])
                    IDUtilities.FitFrameBottomToContent(tfIntro, pg, Preferences);
                else
                    tfIntro.Fit(idFitOptions.idFrameToContent);
            }
            else if (tfIntro.NextTextFrame == null) /*last of multiframes*/
            {
                IDUtilities.FitFrameBottomToContent(tfIntro, pg, Preferences);
            }
            else /* Overflowed frame - go to the last frame and work
                    our way back to the first frame - it will free up text from those frames, but if the next
                    one got larger, it will be okay */
            {
                // A middle frame is first stretched to the body bottom and the method runs again.
                // Once it reaches that bottom, an empty next frame is deleted and the method
                // repeats; a non-empty next frame stops it.
                double inBodyBottom = pg.IDBound(2) - pg.MarginPreferences.IDBottom();
                if (MathUtilities.PrettyDarnClose(tfIntro.IDGeometricBound(2), inBodyBottom))
                {
                    if (!IDUtilities.TextFrameIsEmpty(tfIntro.IDNextTextFrame()))
                    {
                        return;
                    }

                    tfIntro.IDNextTextFrame().Delete();
                    TightFitIntroFrame(pg, tfIntro);
                }
                else
                {
                    double[] intb = tfIntro.IDGeometricBounds();
                    intb[2] = inBodyBottom;
                    tfIntro.GeometricBounds = intb;
                    TightFitIntroFrame(pg, tfIntro);
                }
            }
        }

        // Change the height of tfIntro to be the right size for when we are in the value viewing mode.  Section
        // (3.2.2.2) of base typesetting spec.
        protected void LooseFitIntroFrame(Page pg, IDTextFrame tfIntro)
        {
            // The frame is tight-fitted first. Overflowing frames and CJK jobs stop there.
            TightFitIntroFrame(pg, tfIntro);
            if (tfIntro.Overflows)
            {
                return;
            }

            if (Preferences.IsCJKJob)
            {
                return; // PA-3388: We can't confidently move the frame bottom for CJK jobs
            }
            /* Grid each baseline we verticolumn-gap apart, but the leading of the last
            line might be different (maybe) */
            if (!Preferences.VerticalJustify && tfIntro.IDContents() != "")
            {
                // The bottom is snapped to the closest baseline grid line. If that makes the frame
                // overflow, the original bounds are restored and it is snapped again with the
                // first flag set to true.
                var gbOrig = tfIntro.IDGeometricBounds();
                tfIntro.SetFrameBottomToClosestBaselineGrid(pg, false, false, false, Preferences);
                if (tfIntro.Overflows)
                {
                    tfIntro.SetGeometricBounds(gbOrig);
                    tfIntro.SetFrameBottomToClosestBaselineGrid(pg, true, false, false, Preferences);
                }
            }
        }

        private IDTextFrame SetupAppendBodyText(Page pg, IDTextFrame tfintro)
        {
            // Builds a frame from the intro's bottom to BodyFrameBottom with the job's column
            // count and gutter, a bounding-box wrap with top offset 1.1 × descender height, and
            // sends it to the back.
            IDTextFrame retval = pg.TextFrames.IDAdd();
            retval.SetStoryDirection(Preferences);
            double[] gb = retval.IDGeometricBounds();
            IDUtilities.GetFrameByLabel("note", pg);
            gb[0] = tfintro.IDGeometricBound(2); // Place the top of the body frame on the bottom of the intro frame.
            gb[2] = Preferences.BodyFrameBottom; // Place the bottom of the body frame on the bottom of the body frame
            GeometryUtilities.AdjustGbLeftRightMargins(pg, gb, Preferences.RequiresIDME && Preferences.RTLPageBinding);
            retval.GeometricBounds = gb;
            int i = 1;

            // The label uses the first number from 1 to 10 with no "body<i>" frame on the page, or
            // 11 when all ten exist, e.g. "body3UnderIntro".
            for (; i <= 10; i++)
            {
                if (IDUtilities.GetFrameByLabel("body" + i, pg) == null)
                {
                    break;
                }
            }

            retval.Label = "body" + i + "UnderIntro";
            retval.TextFramePreferences.TextColumnCount = Preferences.NumberOfColumns;
            retval.TextFramePreferences.TextColumnGutter = Preferences.ColumnGutter;
            IDUtilities.MySetTextWrapType(retval, "idBoundingBoxTextWrap");
            retval.TextWrapPreferences.TextWrapOffset = new object[] { Preferences.DescenderHeight * 1.1, "0", "0", "0" };
            retval.SendToBack();
            Page pgTargetOfExistingLink = IDDoc.Pages.IDNext(pg);
            // The frame is threaded before the last frame of the next page, and that page's story
            // label is saved before linking so it can be put back.
            string saveOrigStory = pgTargetOfExistingLink.TextFrames.IDLast().ParentStory.Label;
            pgTargetOfExistingLink.TextFrames.IDLast().PreviousTextFrame = retval;
            // Restoring the original story name after it got changed as a side effect of
            // the line above
            retval.ParentStory.Label = saveOrigStory;
            // NOTE: "retval" is going to become the text frame at the top of the first column
            // of the newly-added page, and be recycled when the text starts to be appended.
            // That is, this is a "body text frame".
            return retval;
        }

        /// <summary>
        /// Positions the body frame at the correct location on the page for LTR layouts.
        /// </summary>
        private IDTextFrame PositionBodyFrameOnPageLTR(Page pg, int colNum, IDTextFrame tf)
        {
            // Right-hand pages start at InsideMargin and left-hand pages at
            // OutsideBodyFrameMargin. Column x1 is leftEdge + colNum × (width + gutter): with
            // InsideMargin 15, width 60 and gutter 5, column 1 runs 80..140.
            double width = Preferences.DefaultColWidth;
            double leftEdge; // How far from the left edge of the page will we start our column(s)?
            if (pg.Side == idPageSideOptions.idRightHand)
            {
                leftEdge = Preferences.InsideMargin;
            }
            else
            {
                leftEdge = Preferences.OutsideBodyFrameMargin;
            }

            double[] gb = tf.IDGeometricBounds(); // {x1, y1, x2, y2}
            gb[0] = Preferences.BodyFrameTop;
            // Adjust our column width and y value so it aligns with the leading
            if (Preferences.IsCJKJob)
            { // Adjust the column width so that it is some integer number of CJK characters
                width = (Preferences.DefaultColWidth / Preferences.DefaultFontSize).PrettyDarnCloseFloor() * Preferences.DefaultFontSize;
                tf.TextFramePreferences.TextColumnFixedWidth = width;
                // The original code used to reduce the number of lines across while space between lines made room for this but we
                // need "aux lines" now for when column gridlines are on, so we need something like this
                var onlyRoomFor = ((Preferences.BodyFrameBottom - Preferences.BodyFrameTop
                    + Preferences.BodyLeading - Preferences.DefaultFontSize) / Preferences.BodyLeading).PrettyDarnCloseFloor()
                                  * Preferences.BodyLeading - Preferences.BodyLeading + Preferences.DefaultFontSize;
                // CJK frames round their width to whole characters and take the height from the
                // same leading formula as PlaceFiles. Latin frames run down to BodyFrameBottom.
                gb[2] = gb[0] + onlyRoomFor;
            }
            else
            { // Latin
                gb[2] = Preferences.BodyFrameBottom;
            }

            gb[1] = leftEdge + width * colNum + pg.MarginPreferences.IDColumnGutter() * colNum;
            gb[3] = gb[1] + width;

            tf.GeometricBounds = gb;
            return tf;
        }

        private static IDTextFrame PositionBodyFrameOnPageRTL(Page pg, int colNum, IDTextFrame tf)
        {
            // Column width is (page x2 − right margin − left margin − (columns − 1) × gutter) /
            // columns. A page ending at x 150 with margins of 15, two columns and gutter 6 gives
            // (150 − 30 − 6) / 2 = 57.
            var columnWidth = (pg.IDBound(3) - pg.MarginPreferences.IDRight() - pg.MarginPreferences.IDLeft() -
                               ((pg.MarginPreferences.ColumnCount - 1) * pg.MarginPreferences.IDColumnGutter()))
                              / (double)pg.MarginPreferences.ColumnCount;

            double doubleOrigin; // How far from the left edge of the page will we start our column(s)
            // Columns run leftwards from the right. On a right page, column 0 starts at 150 − 15 −
            // 57 = 78 and column 1 at 78 − 63 = 15. On a left page, the start is x1 − left margin
            // − width, shifted by a page width when negative, then moved left in the same steps.
            if (pg.Side == idPageSideOptions.idRightHand)
            {
                doubleOrigin = pg.IDBound(3) - pg.MarginPreferences.IDRight() - columnWidth - (colNum * (columnWidth + pg.MarginPreferences.IDColumnGutter()));
            }
            else
            {
                doubleOrigin = pg.IDBound(1) - pg.MarginPreferences.IDLeft() - columnWidth;
                if (doubleOrigin < 0) // if our left margin is less than the width... may not be needed
                {
                    var doubleHorizontalPageWidth = pg.IDBound(3) - pg.IDBound(1);
                    doubleOrigin = doubleOrigin + doubleHorizontalPageWidth;
                }

                doubleOrigin = doubleOrigin + (-(colNum * (columnWidth + pg.MarginPreferences.IDColumnGutter())));
            }

            var gb = tf.IDGeometricBounds(); // {x1, y1, x2, y2}
            gb[0] = pg.MarginPreferences.IDTop();
            gb[2] = pg.IDBound(2) - pg.MarginPreferences.IDBottom();
            gb[1] = doubleOrigin;
            gb[3] = gb[1] + columnWidth;

            tf.GeometricBounds = gb;
            return tf;
        }

        public IDTextFrame CreateNoteFrame(Page pg)
        {
            // A page that already has a frame found by the "note" label keeps it, and no second
            // note frame is made.
            IDTextFrame retval = GetFrameByLabel("note", pg);
            if (retval != null)
            {
                return retval;
            }

            retval = pg.TextFrames.IDAdd();
            retval.SetStoryDirection(Preferences);
            double[] gb = retval.IDGeometricBounds();
            // The frame starts at BodyFrameBottom with the page's minimum frame height. Its side
            // edges come from the note-frame margin rule.
            gb[0] = Preferences.BodyFrameBottom;
            gb[2] = gb[0] + IDUtilities.MinimumFrameHeightInRulerUnits(pg);

            GeometryUtilities.AdjustGbLeftRightNoteFrameMargins(pg, gb, Preferences, retval);

            retval.Label = "note" + pg.Name;
            IDUtilities.ApplyObjectStyleToObject(IDDoc, retval, "NoteFrame", false, false);
            retval.TextFramePreferences.InsetSpacing = new object[] { "0", "0", "0", "0" };
            retval.SendToBack();
            IDUtilities.SetupOMA(retval, Preferences, IDDoc);
            if (Preferences.IsCJKJob)
            {
                retval.ParentStory.StoryPreferences.IDSetFrameType(1417176692);
            }
            // The bounds are assigned after the object style, inset, stacking and OMA setup, so
            // the frame ends with exactly gb whatever those steps changed.
            retval.GeometricBounds = gb;
            return retval;
        }

        protected bool LogError(string englishMessage, string localizedMessage, string caption, Page pg, OperationOptions options)
        {
            // In logging mode, the error is recorded against the document and page and true is
            // returned. Otherwise a warning box is shown and false is returned, which the
            // validation callers treat as a stop.
            if (options.LogErrors)
            {
                options.LogError(IDDoc.Name, pg, englishMessage, localizedMessage);
                return true;
            }

            UI.TestableMessageBox(englishMessage, localizedMessage, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return false;
        }

        public void RenumberConditionalText()
        {
            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            this.ProgressFormSetMax(IDDoc.Stories.Count, "Renumbering Conditional Text: " + this.DocFileName, Localizer.Str("Renumbering Conditional Text: ") + this.DocFileName);
            int pgno = 0;
            // Each story renumbers its text metadata with this document's BreakingChanges.
            // Progress counts stories from 0, and a cancel request can stop the run between
            // stories.
            foreach (Story iStory in IDDoc.Stories.IDToEnumerable())
            {
                this.ProgressFormSetValue(pgno++, false);
                iStory.RenumberTextMetadata(this.BreakingChanges);
                CancelUtilities.CheckCancel();
            }
            PAGlobal.ProgressForm.Close();
        }

        #endregion
#pragma warning restore 0162 // dead code
#pragma warning restore 0219 // unused variable
    }
}
