/*
 * Builds and lays out a concordance document. Create loads styles from the job's import directory,
 * places the intro and body text files, then adds header and footer frames to each page.
 * AdjustPages walks either one page or every page from a start page, wrapping each in a fresh
 * CNCPage and handing it to DoAdjustPage. DoAdjustPage adjusts the page, adds pages on overflow,
 * deletes empty pages, and may move the caller's page reference back one page. The m_CNCPage
 * property wraps the base ActivePage and is the state shared by these two methods. Intro text is
 * placed in frames threaded across following or newly added pages while it overflows.
 */
using InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace PublishingAssistant.Documents
{
    class CNCDocument : PADocument
    {
        /************************************************************************************/
        #region Member data
        /************************************************************************************/
        #endregion

        /************************************************************************************/
        #region Construction and initialization
        /************************************************************************************/
        public CNCDocument(Document idDocValue, Job jobValue, BreakingChanges breakingChanges) : base(idDocValue, jobValue, breakingChanges)
        {
        }

        #endregion // Construction and initialization

        /************************************************************************************/
        #region Member functions
        /************************************************************************************/
        CNCPage m_CNCPage
        {
            // The cast throws InvalidCastException if the base ActivePage holds something other
            // than a CNCPage. The setter writes through to ActivePage, so reassigning m_CNCPage
            // also changes the base class's active page.
            get { return (CNCPage)ActivePage; }
            set { ActivePage = value; }
        }

        #endregion // Member functions

        /************************************************************************************/
        #region Properties
        /************************************************************************************/
        public override PageTypeClass PageType {
            get { return PageTypeClass.Concordance; }
        }
        #endregion // Properties

        /************************************************************************************/
        #region Public functions
        /************************************************************************************/
        public override void MoveNote(IDTextFrame tf, InsertionPoint idSel, OperationOptions options)
        {
            // A programming issue for developers rather than one that should require a localizable string.
            throw new NotSupportedException();
        }
        public override void ThreadNoteFrames(IDTextFrame tf, ThreadingActionType threadingAction, OperationOptions options)
        {
            // A programming issue for developers rather than one that should require a localizable string.
            throw new NotSupportedException();
        }

        protected override void WhiteSpaceReport(WhiteSpaceData data)
        {
            // A programming issue for developers rather than one that should require a localizable string.
            throw new NotSupportedException();
        }

        public override void SaveCaptionEdits()
        {
            // A programming issue for developers rather than one that should require a localizable string.
            throw new NotSupportedException();
        }

        /// <summary>
        /// Unlike the members above, this reports the limitation to the user in a message box
        /// rather than throwing. The English text is passed along with its localized form.
        /// </summary>
        public override void RebuildMarginalVerses(Page startPage, OperationOptions options)
        {
            UI.TestableMessageBox("Verses in the margin are not supported for concordances.", Localizer.Str("Verses in the margin are not supported for concordances."),
                null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
        }

        public override void ShowLibraryManager()
        {
            // A programming issue for developers rather than one that should require a localizable string.
            throw new NotSupportedException("Invalid library request for a concordance.");
        }

        /// <summary>
        /// The empty string means there is no illustration information to gather for a concordance.
        /// </summary>
        public override string HarvestIllustrationInformation()
        {
            return "";
        }

        /// <summary>
        /// Deliberately empty: placement requests complete without changing any page.
        /// </summary>
        public override void PlaceLibraryItemsAndNotesOnPages(Page startPage, bool validate, bool bothLanguages, OperationOptions options)
        {
        }

        public override bool Append(String docNameValue, OperationOptions options)
        {
            UI.TestableMessageBox("The append operation is not supported for Concordances.", Localizer.Str("The append operation is not supported for Concordances."),
                null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            // Only the message is shown; the document is not changed, yet the method still reports
            // true.
            return true;
        }

        #endregion // Public functions

        /************************************************************************************/
        #region // Private and protected functions
        /************************************************************************************/
        protected override bool AdjustPages(Page startPage, OperationOptions options)
        {
            // The page object is created before either branch, so both one-page and all-page modes
            // start from startPage.
            m_CNCPage = CNCPage.Create(this, startPage, options);

            Page pg = startPage;
           // Clears any earlier cancel request so that the CheckCancel calls below stop only on a
           // cancel made during this run.
           CancelUtilities.ProgressCancel = false;
            bool bFound;
            if (options.OnePageOnly) {
                // In one-page mode the progress range is 2 and is set to 1, which shows the bar
                // half full for the single page.
                ProgressFormSetMax(2, DocFileName + ": Adjusting note frames", DocFileName + ": " + Localizer.Str("Adjusting note frames"));
                ProgressFormSetValue(1, false);
                if (options.ResetPagesFirst) {
                    m_CNCPage.ResetPageToDefaults();
                }
                AdjustIntroFrameIfNecessary(pg);
                bFound = DoAdjustPage(ref pg, m_CNCPage, options);
                m_CNCPage.AdjustGutterRule();
            }
            else {
                // Starts true and is only ever cleared, so the result is true only if every
                // visited page adjusted successfully.
                bFound = true;
                ProgressFormSetMax(IDDoc.Pages.Count + 3, DocFileName + ": Adjusting note frames", DocFileName + ": " + Localizer.Str("Adjusting note frames"));
                // Progress is the page's offset from the first page. For example, starting on the
                // first page gives 0, and the third page gives 2.
                ProgressFormSetValue(ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(IDDoc.Pages.IDFirst()), false);
                while (true) {
                    if (options.ResetPagesFirst) {
                        m_CNCPage.ResetPageToDefaults();
                    }
                    AdjustIntroFrameIfNecessary(pg);
                    bool retBool = DoAdjustPage(ref pg, m_CNCPage, options);
                    if (!retBool)
                        bFound = false;
                    m_CNCPage.AdjustGutterRule();
                    CancelUtilities.CheckCancel();
                    // IDLast is read again on every pass because DoAdjustPage may add or delete
                    // pages. The loop stops at the last page, or at the first failure unless
                    // ContinueAfterErrors is set.
                    if (pg.Id == IDDoc.Pages.IDLast().Id || (!retBool && !options.ContinueAfterErrors))
                        break;
                    else {
                        pg = IDDoc.Pages.IDNext(pg);
                        IDUtilities.MySetActivePage(pg);
                        // A new page object is needed for each page, because DoAdjustPage and
                        // AdjustGutterRule work on m_CNCPage.
                        m_CNCPage = CNCPage.Create(this, pg, options);
                        ProgressFormSetValue(ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(IDDoc.Pages.IDFirst()), false);
                    }
                }
            }
            // The beep is the only signal of failure here; callers also get false.
            if (!bFound)
                UI.Beep();
            return bFound;
        }

        protected override void Create(string docName, OperationOptions options)
        {
            DocCanonName = docName;

            ProgressFormSetMax(3, DocFileName + ": Initializing", DocFileName + ": " + Localizer.Str("Initializing"));

            // Every input file is derived from this base path. For a docName of "abc" the code
            // reads "abc_intro.txt" and "abc.txt" for text and "abc_header.txt" for headers, all
            // in ImportDirectory. Styles are loaded before placing so the placed text can use
            // them. Pages are set up afterwards so that pages created during placement also get
            // their frames.
            string importString = Path.Combine(Job.ImportDirectory, docName);
            LoadStyles(importString, options);
            PlaceFiles(importString + "_intro.txt", importString + ".txt", false, options);
            SetupCreatedPages(importString + "_header.txt");
        }

        // Add page during adjust.
        public override void AddPage(bool adjAfterInsert, OperationOptions options)
        {
            // adjAfterInsert is ignored; the page is always added through the overload with a null
            // second argument.
            AddPage(options, null);
        }

        void CreateMissingFooterFrame(Page pg)
        {
            // Whether headers use text-frame variables comes from a job development option, and
            // the same option is passed for headers below.
            PAPage.CreateFooterFrame(pg, IDDoc, Preferences, 
                Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders));
        }

        void CreateMissingHeaderFrame(Page pg, string headerFileName = "")
        {
            PAPage.CreateHeaderFrame(pg, IDDoc, Preferences, 
                Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders), headerFileName);
        }


        /// <summary>
        /// startPage is a 1-based page index and the loop includes the last page. After the loop
        /// kPage is Count + 1, which is the value given to the progress bar for the final step.
        /// </summary>
        void SetupCreatedPages(string headerFileName, int startPage = 1)
        {
            ProgressFormSetMax(IDDoc.Pages.Count, DocFileName + ": Adding Header/Note frames to each page",
                DocFileName + ": " + Localizer.Str("Adding Header/Note frames to each page"));
            Page pg;
            int kPage;
            for (kPage = startPage; kPage <= IDDoc.Pages.Count; kPage++) {
                ProgressFormSetValue(kPage, true);
                CancelUtilities.CheckCancel();
                pg = IDDoc.Pages.IDItem(kPage);
                LabelBodyFrames(pg); // Lay out columns and name the overset and underset frames.

                // Set up the header frames.
                CreateMissingHeaderFrame(pg, headerFileName);

                // Set up the footer frames.
                CreateMissingFooterFrame(pg);
            }

            // Set up the root first page.
            ProgressFormSetValue(kPage, true);
            CancelUtilities.CheckCancel();
            pg = IDDoc.Pages.IDItem(startPage);
            // Only the start page's frame labelled "body1" gets SetupOMA. If no such frame exists,
            // the step is skipped and the page is still made active.
            IDTextFrame tf = IDUtilities.GetFrameByLabel("body1", pg);
            if (tf != null)
                tf.SetupOMA(Preferences, IDDoc);

            IDUtilities.MySetActivePage(pg);
        }

        IDTextFrame AddNecessaryColsToLastPage()
        {
            Page lastPg = IDDoc.Pages.IDLast();
            // When the page already has the required number of frames, the first frame is
            // returned. Otherwise the last frame added is returned.
            if (lastPg.TextFrames.Count == Preferences.NumberOfColumns) {
                return lastPg.TextFrames.IDFirst();
            }
            IDTextFrame tfLast = lastPg.TextFrames.IDFirst();
            double[] boundsExisting = tfLast.IDGeometricBounds();
            double leftBoundPrevious = boundsExisting[1];
            // Uses index 1 as the left edge and index 3 as the right edge. Each new column copies
            // the first frame's top and bottom, since the same array is reused, and takes the same
            // width.
            double columnWidth = boundsExisting[3] - boundsExisting[1];
            for (int kCol = lastPg.TextFrames.Count; kCol < Preferences.NumberOfColumns; kCol++) {
                IDTextFrame tfNew = lastPg.TextFrames.IDAdd();

                // Makes everything come out on Right to Left.
                IDUtilities.SetStoryDirection(tfNew, Preferences);
                if (Preferences.RTL) {
                    // For right-to-left text each added column sits one column width plus one
                    // gutter left of the previous left edge, so the columns read from
                    // right to left.
                    boundsExisting[1] = leftBoundPrevious - columnWidth - Convert.ToDouble(lastPg.MarginPreferences.ColumnGutter);
                    boundsExisting[3] = boundsExisting[1] + columnWidth;
                }
                else { 
                    // With the same numbers left to right, the new left edge is 36 + 150 + 12 =
                    // 198 and the right edge is 348.
                    boundsExisting[1] = leftBoundPrevious + columnWidth + (double)lastPg.MarginPreferences.ColumnGutter;
                    boundsExisting[3] = boundsExisting[1] + columnWidth;
                }
                tfNew.GeometricBounds = boundsExisting;
                // The next column is placed relative to the bound read back from the new frame
                // rather than the computed value.
                leftBoundPrevious = tfNew.IDGeometricBound(1);
                // Each new frame is threaded after the previous one, so the story flows column by
                // column in the order they were added.
                tfNew.PreviousTextFrame = tfLast;
                tfLast = tfNew;
            }
            return tfLast;
        }

        /**
        * Place the intro text witin its frame(s). Always begins on the first page of the document.
        * If the intro takes up more than one frame, then add pages if necessary until it's all in.
        */
        bool PlaceIntro(Page pg, string introFileName, OperationOptions options)
        { 
            // tfFirst is the previous overflowing frame that the next frame threads from. It is
            // null only while the first frame is being filled, and that is the only time the file
            // is placed.
            IDTextFrame tfFirst = null;
            IDTextFrame intro = null;
            while (true) {
                // Get the first empty frame.
                if (intro == null)
                    intro = AddIntroFrameToPage(pg, tfFirst);

                // The bounds are captured before SetupIntroFrame so that the near-empty case below
                // can rebuild the frame from them.
                double[] originalBounds = intro.IDGeometricBounds();
                SetupIntroFrame(pg, intro, tfFirst);

                if (tfFirst == null) {
                    Story fileStory;

                    try {
                        fileStory = IDUtilities.MyTextFramePlace(intro, introFileName);
                    }
                    catch (COMException e) {
                        // File not found will occur for frames where the intro is blank, so just delete the 
                        // first intro frame if that happens and place the story in the second one.
                        if (e.ErrorCode == 2) {
                            // COM error code 2 ends placement with false and leaves the frame in
                            // place.
                            return false;
                        }
                        throw;
                    }
                    // If the intro is blank, just delete the frame.
                    if (intro.ParentStory.IDContents().Length < 2) { 
                        // Fewer than two characters, for example a lone paragraph return, counts
                        // as an empty intro. The frame is removed and false is returned.
                        intro.Delete();
                        return false;
                    }
                    fileStory.Label = DocFileName + "_intro";
                }

                // Check for absurdly early break or empty string (don't remember exactly why this is necessary).
                if ((intro.IDContents() == "\r" || intro.IDContents() == "\r ") && !intro.Overflows) {
                    // Collapses the frame to a thin strip whose top is 0.02 picas above the top
                    // margin and whose height is 0.01 picas. Both values are converted to ruler
                    // units with 2 as the precision argument.
                    originalBounds[0] = pg.MarginPreferences.IDTop() - 
                        UnitUtilities.ConvertUnits(0.02, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, IDDoc);
                        originalBounds[2] = originalBounds[0] + 
                            UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, IDDoc);
                    intro.GeometricBounds = originalBounds; 
                    break;
                }
                intro.BringToFront(); // Make this the front frame of the stack it should belong too.

                if (!intro.Overflows) {
                    TightFitIntroFrame(pg, intro);
                    IDUtilities.WaitForFrameToSettle(intro);
                    break;
                }
                else {
                    // An overflowing frame with no contents means not even its first line fit. The
                    // first paragraph not in a frame supplies the style name for the logged error.
                    if (intro.IDContents() == "") {
                        Paragraph para = IDUtilities.GetFirstParagraphInStoryThatIsNotInAFrame(intro);
                        string message;
                        message = string.Format(
                            "A line in the introduction with the paragraph style \"{0}\" does not fit in the column. Try setting this style to a smaller point size.",
                            para.IDAppliedParagraphStyle().Name);
                        string msgTranslated;
                        msgTranslated = string.Format(Localizer.Str(
                            "A line in the introduction with the paragraph style \"{0}\" does not fit in the column. Try setting this style to a smaller point size."),
                            para.IDAppliedParagraphStyle().Name);
                        LogError(message, msgTranslated, null, null, options);
                        return false;
                    }
                    if (Preferences.VerticalJustify) {
                        // The full frame is vertically justified before the text moves on, since
                        // it will not be trimmed later.
                        intro.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idJustifyAlign;
                        IDUtilities.WaitForFrameToSettle(intro);
                    }
                    // The full frame becomes the threading source, and the next frame goes on the
                    // following page or on a newly added last page.
                    tfFirst = intro;
                    intro = null;
                    if (IDDoc.Pages.IDLast().Id == pg.Id) {
                        pg = AddPage(options, null);
                    }
                    else {
                        pg = IDDoc.Pages.IDNext(pg);
                    }
                }
            }

            // expand to fit on the page if there is still room
            if (!Preferences.VerticalJustify && intro.IDContents() != "") {
                IDUtilities.WaitForFrameToSettle(intro);
                intro.SetFrameBottomToClosestBaselineGrid(pg, false, false, false, Preferences);
                if (intro.Overflows) {
                    TightFitIntroFrame(pg, intro);
                    IDUtilities.WaitForFrameToSettle(intro);
                    // Snap again to what the grid will hold. This would be a better way to compute it.
                    intro.SetFrameBottomToClosestBaselineGrid(pg, true, false, false, Preferences);
                }
            }
            // The hidden intro frame goes on the page where the intro ends, using the final
            // frame's bounds.
            IDUtilities.SetupHiddenIntroFrame(pg, introFileName, Preferences, intro.IDGeometricBounds());
            return true;
        }

        void FlowIntroOntoNextPage(Page pg, IDTextFrame tfIntro, OperationOptions options)
        {
            Page pg1;

            // When pg is the last page, a new page is appended; otherwise the existing next page
            // is reused.
            if (pg.Id == IDDoc.Pages.IDLast().Id) {
                pg1 = AddPage(options, null);
            }
            else {
                pg1 = IDDoc.Pages.IDNext(pg);
            }

            IDTextFrame tfIntro1 = AddIntroFrameToPage(pg1, tfIntro);
            SetupIntroFrame(pg1, tfIntro1, tfIntro);
            // Only one extra frame is added. If the text still overflows it, the new frame keeps
            // the size SetupIntroFrame gave it.
            if (!tfIntro.Overflows) {
                TightFitIntroFrame(pg1, tfIntro1);
                return;
            }
        }



        bool DoAdjustPage(ref Page pg, CNCPage concPage, OperationOptions options)
        {
            Page pgNext;
            // concPage is the same object as the caller's m_CNCPage. pg is passed by ref because
            // deleting an empty page moves it back one page.
            bool retBool = concPage.AdjustPage(options);

            if (concPage.Overflows())
                AddPage(options, null);

            if (retBool && concPage.IntroFrameHasOverflowed())
                FlowIntroOntoNextPage(pg, concPage.IntroFrame, options);

            // Delete any trailing pages.
            if (!retBool) {
                // A failed adjustment on an empty page that does not overflow is counted as
                // success.
                if (concPage.PageIsEmpty() && !concPage.Overflows()) {
                    retBool = true;
                }
            }
            else if (pg.Id != IDDoc.Pages.IDLast().Id) { // Check to see if any pages following are empty, and get rid of them if it's the 2nd-to-last page.
                if (!concPage.Overflows()) {
                    // Deletes the empty pages that follow, stopping at the first non-empty one.
                    // IDLast is reread after each deletion.
                    while (pg.Id != IDDoc.Pages.IDLast().Id) {
                        pgNext = IDDoc.Pages.IDNext(pg);
                        var nextConcPage = CNCPage.Create(this, pgNext, options);
                        if (!nextConcPage.PageIsEmpty()) {
                            break;
                        }
                        pgNext.Delete();
                    }
                }
            }
            // Now adjust the header.
            if (options.HandleHeaders)
                concPage.UpdateHeaderFooter(options);

            if (concPage.PageIsEmpty()) {
                if (pg.Id != IDDoc.Pages.IDFirst().Id) {
                    pgNext = pg;
                    // The first page is never deleted. For later pages, pg steps back and
                    // m_CNCPage is rebuilt for it, so the caller's next AdjustGutterRule and page
                    // advance work from the surviving page.
                    pg = IDDoc.Pages.IDPrevious(pg);
                    pgNext.Delete();
                    m_CNCPage = CNCPage.Create(this, pg, options);
                }
            }
            else if (concPage.Overflows()) { // this will have come undone during the header and footer change, if done
                AddPage(options, null);
            }

            return retBool;
        }

        /**
        * Drop the bottom of any overset intro frames so they won't show up in neighboring pages.
        */
        void AdjustIntroFrameIfNecessary(Page pg)
        {
            // Only pages after the first are checked, and only an overflowing frame labelled
            // "intro" whose top sits at the top margin, within PrettyDarnClose tolerance, has its
            // bottom fitted to its content.
            if (pg.Id != IDDoc.Pages.IDFirst().Id) {
                IDTextFrame intro = IDUtilities.GetFrameByLabel("intro", pg);
                if (intro != null && intro.Overflows) {
                    double[] startBounds = intro.IDGeometricBounds();
                    if (MathUtilities.PrettyDarnClose(startBounds[0], pg.MarginPreferences.IDTop())) {
                        // We want to be out of the way of the running head. If no nearby baseline, then 
                        // set bottom equal to first baseline on the page.
                        intro.FitFrameBottomToContent(pg, Preferences);
                    }
                }
            }
        }
        #endregion // Private and protected functions

   }
}
