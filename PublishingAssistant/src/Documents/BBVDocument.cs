/*
 * Builds and lays out a vertical Bible document in InDesign. Create and Append both require an
 * _intro, a body and a _header tagged-text file in the job's import directory. PlaceFiles joins
 * the intro and body into a _combo file, places it, and pads the last page with threaded column
 * frames. SetupCreatedPages then gives each new page its note, header and footer frames.
 * AdjustPages walks the pages from a start page, wrapping each in a BBVPage held through
 * ActivePage. DoAdjustPage adds pages on overflow, trims empty following pages, balances columns
 * and can delete an empty current page; the last page gets extra balancing tries.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using SIL.Scripture;
using PtxUtils;
using static System.Windows.Forms.MessageBoxButtons;
using static System.Windows.Forms.MessageBoxIcon;
using PublishingAssistant.Illustrations;

namespace PublishingAssistant.Documents
{
    /// ----------------------------------------------------------------------------
    /// <summary>
    /// Summary description for VBBibleDocument.
    /// </summary>
    /// ----------------------------------------------------------------------------
    public class BBVDocument : PADocument
    {
        // This is simpler to write and read.
        private BBVPage bbvPage
        {
            // The cast throws if ActivePage holds a page object of another type, so only BBVPage
            // instances should be stored through this property.
            get { return (BBVPage)ActivePage; }
            set { ActivePage = value; }
        }

        /// ------------------------------------------------------------------------------------
        public override PageTypeClass PageType
        {
            get
            {
                // This document type always reports itself as a vertical Bible, whatever the
                // preferences say.
                return PageTypeClass.VerticalBible;
            }
        }

        private bool m_TopHeaders
        {
            get
            {
                return Preferences.TopHeaders;
            }
        }
        #region Constructor

        /// <summary>
        /// All state and setup come from the base class; nothing vertical-specific happens until
        /// Create or Append is called.
        /// </summary>
        public BBVDocument(InDesign.Document idDocValue, Job jobValue, BreakingChanges breakingChanges)
            : base(idDocValue, jobValue, breakingChanges)
        {
        }
        #endregion

        /// ------------------------------------------------------------------------------------
        public override void MoveNote(IDTextFrame tf, InDesign.InsertionPoint idSel, OperationOptions options)
        {
            // Note frames in this layout are not moved by this operation; callers get an exception
            // rather than a silent no-op.
            throw new System.NotSupportedException();
        }

        public override void ThreadNoteFrames(IDTextFrame tf, ThreadingActionType threadingAction, OperationOptions options)
        {
            throw new System.NotSupportedException();
        }

        /// ------------------------------------------------------------------------------------
        protected override void WhiteSpaceReport(WhiteSpaceData data)
        {
            throw new System.NotSupportedException();
        }

        /// ------------------------------------------------------------------------------------
        public override void RebuildMarginalVerses(InDesign.Page startPage, OperationOptions options)
        {
            // Unlike the unsupported operations above, this one tells the user through a message
            // box and returns normally instead of throwing.
            UI.TestableMessageBox("Verses in the margin are not supported for vertical Bibles.",
                Localizer.Str("Verses in the margin are not supported for vertical Bibles."), null, OK, Error);
            return;
        }

        /// ------------------------------------------------------------------------------------
        public override bool Append(string docName, OperationOptions options)
        {
            // The canonical name is set before any check, so it stays changed even when a file
            // check below fails and false is returned.
            DocCanonName = docName;

            // The maximum is 3, and the value jumps straight to 3 once all three files are found.
            ProgressFormSetMax(3, $"{docName}: Initializing",
                $"{docName}: " + Localizer.Str("Initializing"));

            string fileBasePath = Path.Combine(Job.ImportDirectory, docName);

            // Each missing file shows its own message box and stops the append with false; nothing
            // has been placed yet at that point.
            if (!CheckForFile(fileBasePath + "_intro.txt"))
                return false;

            if (!CheckForFile(fileBasePath + ".txt"))
                return false;

            if (!CheckForFile(fileBasePath + "_header.txt"))
                return false;

            ProgressFormSetValue(3, false);
            CancelUtilities.CheckCancel();

            // This is a landmark in the document that we need to capture so that we can
            // apply changes from this point on.
            int savePageCount = IDDoc.Pages.Count;

            // In append mode, PlaceFiles saves the document first and adds a fresh page at the
            // end, so the new text never lands on an existing page.
            PlaceFiles(fileBasePath + "_intro.txt", fileBasePath + ".txt", true);

            // Extra frames are only added when pages now exist past the saved last page, and only
            // to those new pages (savePageCount + 1 onward).
            if (IDDoc.Pages.IDItem(savePageCount).Id != IDDoc.Pages.IDLast().Id)
                SetupCreatedPages(fileBasePath + "_header.txt", options, savePageCount + 1);
            // The old last page is left active, which is the page just before the appended text.
            IDUtilities.MySetActivePage(IDDoc.Pages.IDItem(savePageCount));
            return true;
        }

        /// <summary>
        /// This reports a missing file with a message box and returns false; Create instead uses a
        /// local helper that throws.
        /// </summary>
        private bool CheckForFile(string fullName)
        {
            if (!File.Exists(fullName))
            {
                string message = $"File is missing: {fullName}";
                string localMessage = string.Format(Localizer.Str("File is missing: {0}"), fullName);
                UI.TestableMessageBox(message, localMessage, null, OK, Error);
                return false;
            }
            return true;
        }

        /// ------------------------------------------------------------------------------------
        protected override bool AdjustPages(InDesign.Page startPage, OperationOptions options)
        {
            // The balance flag starts true and is only overwritten when balancing actually runs,
            // so a false value from one page stays false unless a later balancing call replaces
            // it.
            bool ok, numberOfColsBalancedProperly = true;

            bbvPage = BBVPage.Create(this, startPage, options);
            InDesign.Page cachedPageRef = startPage;
            CancelUtilities.ProgressCancel = false;

            if (options.OnePageOnly)
            {
                ProgressFormSetMax(2, $"{DocFileName}: Adjusting note frames",
                    $"{DocFileName}: " + Localizer.Str("Adjusting note frames"));
                ProgressFormSetValue(1, false);
                if (options.ResetPagesFirst)
                    bbvPage.ResetPageToDefaults();
                BBVPage pageToAdjust = bbvPage;
                // A property cannot be passed by ref, so the page goes through a local and is
                // copied back, because DoAdjustPage may replace it when it deletes an empty page.
                ok = DoAdjustPage(ref cachedPageRef, ref pageToAdjust, ref numberOfColsBalancedProperly, options);
                bbvPage = pageToAdjust;
                bbvPage.AdjustGutterRule(false);
            }
            else
            {
                // The maximum counts the pages from the start page to the end, plus 3. For
                // example, with 10 pages starting at page 4 it is 10 - 3 + 3 = 10.
                ProgressFormSetMax(IDDoc.Pages.Count - (cachedPageRef.PageValue() -
                    IDDoc.Pages.IDFirst().PageValue()) + 3, $"{DocFileName}: Adjusting note frames",
                    $"{DocFileName}: " + Localizer.Str("Adjusting note frames"));

                while (true)
                {
                    if (options.ResetPagesFirst)
                        bbvPage.ResetPageToDefaults();

                    BBVPage pageToAdjust = bbvPage;
                    // cachedPageRef is also passed by ref; if DoAdjustPage deletes the current
                    // empty page, it comes back pointing at the previous page, and the loop
                    // carries on from there.
                    ok = DoAdjustPage(ref cachedPageRef, ref pageToAdjust, ref numberOfColsBalancedProperly, options);
                    bbvPage = pageToAdjust;
                    // A failed column balance only counts as an error when automatic column
                    // balancing is on.
                    if (PAGlobal.AppSettings.AutoColumnBalance && !numberOfColsBalancedProperly)
                        ok = false;
                    bbvPage.AdjustGutterRule(false);
                    CancelUtilities.CheckCancel();
                    // The loop stops at the last page, or at the first failure unless the caller
                    // asked to continue after errors.
                    if (cachedPageRef.Id == IDDoc.Pages.IDLast().Id || (!ok && !options.ContinueAfterErrors))
                    {
                        break;
                    }
                    cachedPageRef = IDDoc.Pages.IDNext(cachedPageRef);
                    IDUtilities.MySetActivePage(cachedPageRef);
                    // A fresh BBVPage is built for each page, because the wrapper is tied to the
                    // page it was created for.
                    bbvPage = BBVPage.Create(this, cachedPageRef, options);
                    ProgressFormSetValue(cachedPageRef.PageValue() - startPage.PageValue(), false);
                }
            }
            CancelUtilities.CheckCancel();
            // The last page gets its own balancing here, but only when every step succeeded and
            // the walk actually reached the end of the document.
            if (ok && cachedPageRef.Id == IDDoc.Pages.IDLast().Id)
            {
                if (bbvPage == null)
                {
                    bbvPage = BBVPage.Create(this, cachedPageRef, options);
                }

                if (PAGlobal.AppSettings.AutoColumnBalance)
                {
                    // There are up to four tries on the last page: no shrink; then reset
                    // paragraphs and allow shrinking unless DoNotShrink is set; then no shrink
                    // again; then shrink again. The first success stops the sequence.
                    numberOfColsBalancedProperly = bbvPage.BalanceColsWithoutChangingNotes(false, true);
                    if (!numberOfColsBalancedProperly)
                    {
                        bbvPage.ResetPageParasToDefaults(true);
                        numberOfColsBalancedProperly
                            = bbvPage.BalanceColsWithoutChangingNotes(!options.DoNotShrink, true);
                        if (!numberOfColsBalancedProperly)
                        {
                            numberOfColsBalancedProperly
                                = bbvPage.BalanceColsWithoutChangingNotes(false, true);
                            if (!numberOfColsBalancedProperly)
                                numberOfColsBalancedProperly
                                    = bbvPage.BalanceColsWithoutChangingNotes(!options.DoNotShrink, true);
                        }
                    }
                }
                bbvPage.AdjustGutterRule(false);
            }

            // The user is told about unbalanced columns even when ok is true, and the return value
            // below reflects both results.
            if (!numberOfColsBalancedProperly)
                IDUtilities.TellUserColsAreNotBalanced(IDDoc, cachedPageRef, options);

            if (!ok)
                UI.Beep();

            return ok && numberOfColsBalancedProperly;
        }

        /// ------------------------------------------------------------------------------------
        protected override void Create(string docName, OperationOptions options)
        {
            // Unlike CheckForFile, a missing import file here aborts creation with an exception
            // that carries both the plain and the localized message.
            void EnsureFileExists(string fullName)
            {
                if (!File.Exists(fullName))
                {
                    string message = $"File is missing: {fullName}";
                    string localMessage = string.Format(Localizer.Str("File is missing: {0}"), fullName);
                    throw new InvalidPADataException(message, localMessage);
                }
            }

            DocCanonName = docName;
            ProgressFormSetMax(3, $"{DocFileName}: Initializing",
                $"{DocFileName}: " + Localizer.Str("Initializing"));

            string fileBasePath = Path.Combine(Job.ImportDirectory, docName);

            // Only the three text files are checked; the _styles.txt file loaded below is not
            // checked first.
            EnsureFileExists(fileBasePath + "_intro.txt");
            EnsureFileExists(fileBasePath + ".txt");
            EnsureFileExists(fileBasePath + "_header.txt");

            ProgressFormSetValue(1, false);

            // Order matters here: preferences, styles and object styles must exist before the
            // master pages are set up and the text is placed, because placement and frame creation
            // apply those styles by name.
            SetupDocumentPreferences(options);

            LoadAllStyles(fileBasePath + "_styles.txt");

            // Sets the first baseline offset to the leading offset for every text frame in the
            // document.
            IDDoc.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset;

            SetupObjectStyles(true);
            // This creates the headFootRefText character style from the head paragraph style.
            IDUtilities.EnsureCharacterStyleExistsFromParagraphStyle("headFootRefText", IDDoc, "head");
            ProgressFormSetValue(2, false);
            CancelUtilities.CheckCancel();
            SetupMasterPages();
            ProgressFormSetValue(3, false);
            CancelUtilities.CheckCancel();
            // With appendFiles false, the text is placed on the document's first page.
            PlaceFiles(fileBasePath + "_intro.txt", fileBasePath + ".txt", false);
            // Without a start page argument, every page from 1 onward gets its note, header and
            // footer frames.
            SetupCreatedPages(fileBasePath + "_header.txt", options);
        }

        public override void AddPage(bool adjAfterInsert, OperationOptions options)
        {
            // The adjAfterInsert flag is ignored; the page is always added at the end without
            // adjusting anything.
            AddPage(options);
        }

        public InDesign.Page AddPage(OperationOptions options, IDTextFrame previousBodyFrame = null)
        {
            // The active page is saved here and restored just before returning, so adding a page
            // does not move the user's view.
            InDesign.Page activePage = PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage;
            if (Book != null)
                Book.AutomaticPagination = false;

            InDesign.Page pg = IDDoc.Pages.Add(idLocationOptions.idAtEnd, Type.Missing);
            double[] gbPage = pg.IDBounds();
            // Columns are stacked down the page in this vertical layout. This value is the page's
            // extent along indexes 0 and 2 (the vertical axis, where PageWidth uses 1 and 3 for
            // the horizontal one), minus the top and bottom margins and all gutters. For example:
            // 600 - 36 - 36 - (2 - 1) * 12 = 516, so each of two columns is 258.
            double right = gbPage[2] - gbPage[0] - pg.MarginPreferences.IDBottom()
                - pg.MarginPreferences.IDTop() - (pg.MarginPreferences.ColumnCount - 1)
                * pg.MarginPreferences.IDColumnGutter();
            double pgTop = pg.MarginPreferences.IDTop();
            double columnWdth = right / pg.MarginPreferences.ColumnCount;
            pg.AppliedMaster = IDDoc.MasterSpreads.IDFirst();

            IDTextFrame bodyFrame;
            int start, end, inc;
            // For right-to-left text the columns are created from the highest index down, so the
            // threading chain runs from the last column back to the first.
            if (Preferences.RTL)
            {
                start = pg.MarginPreferences.ColumnCount - 1;
                end = 0;
                inc = -1;
            }
            else
            {
                start = 0;
                end = pg.MarginPreferences.ColumnCount - 1;
                inc = 1;
            }
            for (int i = start; inc > 0 ? i <= end : i >= end; i += inc)
            {
                bodyFrame = pg.TextFrames.IDAdd();
                IDUtilities.SetStoryDirection(bodyFrame, Preferences);
                IDUtilities.MySetTextWrapType(bodyFrame, "idNone");
                double[] gb = bodyFrame.IDGeometricBounds();
                // On right-hand pages the frame spans from the left margin to the right margin. On
                // left-hand pages the two margins are applied the other way round.
                if (pg.Side == idPageSideOptions.idRightHand)
                {
                    gb[1] = pg.MarginPreferences.IDLeft();
                    gb[3] = gbPage[3] - pg.MarginPreferences.IDRight();
                }
                else
                {
                    gb[1] = pg.MarginPreferences.IDRight();
                    gb[3] = gbPage[3] - pg.MarginPreferences.IDLeft();
                }
                // Each column band starts below the previous one plus a gutter. With a top of 36,
                // a column size of 258 and a gutter of 12, column 0 spans 36 to 294 and column 1
                // spans 306 to 564.
                gb[0] = pgTop + columnWdth * i + pg.MarginPreferences.IDColumnGutter() * i;
                gb[2] = gb[0] + columnWdth;
                bodyFrame.GeometricBounds = gb;
                // Labels are 1-based and follow the column index, not the creation order; other
                // code looks up frames by these labels.
                bodyFrame.Label = "body" + (i + 1);
                bodyFrame.TextFramePreferences.UseFixedColumnWidth = true;
                // The previous page's last frame in reading order is needed for threading: body1
                // when right-to-left, body plus the column count otherwise. A frame labelled just
                // body is the fallback.
                var prevPage = IDDoc.Pages.IDPrevious(pg);
                if (previousBodyFrame == null)
                    previousBodyFrame = IDUtilities.GetFrameByLabel("body" + (Preferences.RTL ? "1" : Preferences.NumberOfColumns.ToString()), prevPage, true);
                if (previousBodyFrame == null)
                    previousBodyFrame = IDUtilities.GetFrameByLabel("body", prevPage, true);
                // If the previous page has no body frame to thread from, the half-built page is
                // deleted before throwing, so no orphan page is left behind.
                if (previousBodyFrame == null)
                {
                    pg.Delete();
                    throw new InvalidPADataException(
                        $"There is a problem with the body frames on page \"{prevPage.Name}\". You need to create your document again.",
                        string.Format(Localizer.Str("There is a problem with the body frames on page \"{0}\". You need to create your document again."), prevPage.Name));
                }
                IDUtilities.ApplyObjectStyleToObject(IDDoc, bodyFrame, "BodyFrame",
                    false, false);
                // Each new frame is threaded after the previous one, so text flows from the old
                // page into this page's columns in order.
                bodyFrame.PreviousTextFrame = previousBodyFrame;
                previousBodyFrame = bodyFrame;
            }

            // Header and footer creation return an existing frame instead of making a second one
            // if a matching label is already on the page.
            CreateHeaderFrame(pg);
            CreateFooterFrame(pg);
            if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
                ActivePage.CreateTextVariableTextFrame(pg, IDDoc, Preferences, Job, options);

            CreateNoteFrame(pg);

            IDUtilities.MySetActivePage(activePage);
            return pg;
        }

        public override void SaveCaptionEdits()
        {
            // The gathered illustrations are looked up below by each graphic's label, so a
            // graphic's label must match a key in this collection.
            var illustrations = GatherInlineIllustrationsInDoc();

            if (illustrations.Count <= 0)
                return;

            // AllGraphics is indexed from 1 through Count, the same 1-based indexing used for
            // pages elsewhere in this class.
            for (int i = 1; i <= IDDoc.AllGraphics.Count; i++)
            {
                var graphic = IDDoc.AllGraphics.IDItem(i);
                // Only graphics of a known image type whose label starts with fig (in any letter
                // case) are treated as illustrations; everything else is skipped.
                if (!IllustrationUtilities.IsKnownImageType(graphic) || !IDO.Label(graphic).StartsWith("fig",
                    StringComparison.OrdinalIgnoreCase))
                {
                    continue;
                }

                string key = IDO.Label(graphic);
                // calling function call in a loop is not great.. but I didn't expect a call
                // to change much!
                var parent = IDUtilities.IDParentUntilClassEncountered<InDesign.Group>(graphic);
                // The caption is taken to be the first text frame inside the group that encloses
                // the graphic.
                IDTextFrame caption = IDO.TextFrames(parent).IDFirst();
                IllustrationInfo illustrationInfo = illustrations[key];

                string text = caption.IDContents();
                // Line breaks in the caption are turned into // before saving, so the saved
                // caption holds no newlines.
                text = text.Replace("\n", "//"); // Illustration markup
                SaveCaptionEdits(text, illustrationInfo);
            }
        }

        public override void ShowLibraryManager()
        {
            throw new System.NotSupportedException($"Invalid library request for a vertical basic Bible.");
        }

        /// <summary>
        /// Uses indexes 1 and 3 of the bounds as the horizontal extent, so this returns the page
        /// width.
        /// </summary>
        private static double PageWidth(InDesign.Page pg)
        {
            double[] bounds = pg.IDBounds();
            return bounds[3] - bounds[1];
        }

        /// <summary>
        /// Returns 0 for left-hand pages. For a right-hand page it returns the page's left bound.
        /// If that bound equals the page width (as judged by DoubleEquals with BodyLeading), it
        /// steps back one page width instead. For example, left 400 and right 800 gives width 400,
        /// so the result is 0.
        /// </summary>
        private double RightPageLeftSide(InDesign.Page pg)
        {
            double right, left;
            double left2 = 0;
            if (pg.Side == idPageSideOptions.idRightHand)
            {
                var gb = pg.IDBounds();
                left2 = left = gb[1];
                right = gb[3];
                if (MathUtilities.DoubleEquals(left, right - left, Preferences.BodyLeading)) // to help compute inside side of right pages
                    left2 = left - (right - left);
            }

            return left2;
        }

        /// <summary>
        /// Create a new header frame to a page
        /// </summary>
        /// <param name="pg"></param>
        public IDTextFrame CreateHeaderFrame(InDesign.Page pg, string headerFileName = "")
        {
            // Frames made here are labelled headerRef plus the page name; any frame found by this
            // lookup is returned as is.
            var existingHeader = IDUtilities.GetFrameByLabel("headerRef", pg, true);
            if (existingHeader != null)
                return existingHeader;

            // With top headers, creation goes to the shared PAPage code, and the story is forced
            // horizontal even in this vertical document.
            if (Preferences.TopHeaders)
            {
                var headerFrame = PAPage.CreateHeaderFrame(pg, IDDoc,
                    Preferences, Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders),
                    headerFileName);

                headerFrame.ParentStory.StoryPreferences.IDSetStoryOrientation(idHorizontalOrVertical.idHorizontal);

                return headerFrame;
            }

            // Side-specific head styles are derived from head so they exist for later formatting;
            // the frame itself gets plain head below.
            if (pg.Side == idPageSideOptions.idLeftHand)
                IDUtilities.EnsureParagraphStyleExists(@"head LeftPg", IDDoc, "head");

            if (pg.Side == idPageSideOptions.idRightHand)
                IDUtilities.EnsureParagraphStyleExists(@"head RightPg", IDDoc, "head");
            // The header frame's width is the head style's point size converted to ruler units.
            double totalHeadSize = UnitUtilities.ConvertUnits(
                IDDoc.ParagraphStyles.IDItem("head").IDPointSize(),
                MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, IDDoc);
            var headerFrm = pg.TextFrames.IDAdd();
            IDUtilities.SetStoryDirection(headerFrm, Preferences);
            double[] gb = headerFrm.IDGeometricBounds();
            // Vertically, the header runs from the page top plus BodyFrameTop down to
            // BodyFrameBottom, which is used as an absolute position.
            gb[0] =  pg.IDBound(0) + Preferences.BodyFrameTop;
            gb[2] = Preferences.BodyFrameBottom;
            if (pg.Side == idPageSideOptions.idRightHand)
            {
                // On right-hand pages the header sits just past the body's outside edge: spread
                // origin, plus page width, minus the outside margin, plus one body leading. It is
                // one head size wide.
                gb[1] = RightPageLeftSide(pg) +
                        PageWidth(pg) - Preferences.OutsideBodyFrameMargin +
                        Preferences.BodyLeading;
                gb[3] = gb[1] + totalHeadSize;
            }
            else
            {
                // On left-hand pages the header mirrors this: its right edge is one body leading
                // inside the outside margin line, and it extends one head size to the left.
                gb[3] = pg.IDBound(1) + Preferences.OutsideBodyFrameMargin -
                        Preferences.BodyLeading;
                gb[1] = gb[3] - totalHeadSize;
            }
            headerFrm.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign;
            // A stored default header takes priority over the header file, so the file is placed
            // at most once per run until DefaultHeader is set.
            if (Preferences.DefaultHeader.Length > 0)
            {
                // default header
                headerFrm.ParentStory.Contents = Preferences.DefaultHeader;
            }
            else if (headerFileName.Length > 0)
            {
                try
                {
                    IDUtilities.MyTextFramePlace(headerFrm, headerFileName);
                }
                catch (System.Runtime.InteropServices.COMException exception)
                {
                    // A COM error code of 2 is tolerated and the frame is left with whatever it
                    // holds; any other COM error is rethrown.
                    if (exception.ErrorCode != 0x0002) // File not found.
                    {
                        throw;
                    }
                }
                // first header
                Preferences.DefaultHeader = headerFrm.ParentStory.IDContents();
            }
            // Bounds are applied after the content is set. If there is neither a default header
            // nor a file name, the frame stays empty.
            headerFrm.GeometricBounds = gb;
            headerFrm.Label = "headerRef" + pg.Name;
            headerFrm.TextFramePreferences.TextColumnCount = 1;
            IDUtilities.MySetTextWrapType(headerFrm, "idNone");
            IDUtilities.ApplyObjectStyleToObject(IDDoc, headerFrm, "HeaderFrame",
                false, false);
            headerFrm.ParentStory.AppliedParagraphStyle = IDDoc.ParagraphStyles.IDItem("head");

            return headerFrm;
        }

        /// <summary>
        /// Create a new footer frame to a page
        /// </summary>
        /// <param name="pg"></param>
        public IDTextFrame CreateFooterFrame(InDesign.Page pg)
        {
            // Frames made here are labelled footer plus the page name, and an existing one is
            // reused unchanged.
            var existingFooter = IDUtilities.GetFrameByLabel("footer", pg, true);
            if (existingFooter != null)
                return existingFooter;
            InDesign.ParagraphStyle headStyle = IDDoc.ParagraphStyles.IDItem("head");
            // The footer height comes from the head style's actual leading, read before headStyle
            // is reassigned below.
            double footHeight = UnitUtilities.ConvertUnits(headStyle.IDActualLeading(),
                MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, IDDoc);
            IDTextFrame footerFrm = pg.TextFrames.IDAdd();
            IDO.SetStoryOrientation(footerFrm.ParentStory.StoryPreferences, idHorizontalOrVertical.idHorizontal);
            // headStyle now refers to the foot style derived from head; that is the style applied
            // to the footer story at the end.
            headStyle = IDUtilities.EnsureParagraphStyleExists(@"foot", IDDoc, "head");
            IDUtilities.EnsureParagraphStyleExists(@"foot RightPg", IDDoc, "foot");
            IDUtilities.EnsureParagraphStyleExists(@"foot LeftPg", IDDoc, "foot");
            double[] gb = footerFrm.IDGeometricBounds();

            // A non-empty footer sits FooterFrameSpaceAbove below the body and is one leading
            // tall. Otherwise only a 0.2 pt sliver is placed 0.2 pt below the body.
            if (Preferences.FooterNotEmpty)
            {
                gb[0] = Preferences.BodyFrameBottom + Preferences.FooterFrameSpaceAbove;
                gb[2] = gb[0] + footHeight;
            }
            else
            {
                gb[0] = Preferences.BodyFrameBottom + UnitUtilities.ConvertUnits(0.2,
                    MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, IDDoc);
                gb[2] = gb[0] + UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPoints,
                    MeasuringUnits.MuRulerUnits, 2, IDDoc);
            }
            // The horizontal extent uses Preferences.PageWidth and the margins rather than this
            // page's bounds. Right-hand pages are shifted by the spread offset from
            // RightPageLeftSide.
            if (pg.Side == idPageSideOptions.idRightHand)
            {
                var leftSide = RightPageLeftSide(pg);
                gb[1] = Preferences.InsideMargin + leftSide;
                gb[3] = Preferences.PageWidth - Preferences.OutsideBodyFrameMargin +
                    leftSide;
            }
            else
            {
                gb[1] = Preferences.OutsideBodyFrameMargin;
                gb[3] = Preferences.PageWidth - Preferences.InsideMargin;
            }

            footerFrm.TextFramePreferences.TextColumnCount = 1;
            footerFrm.Label = "footer" + pg.Name;
            footerFrm.GeometricBounds = gb;
            IDUtilities.ApplyObjectStyleToObject(IDDoc, footerFrm, "FooterFrame", false, false);
            footerFrm.ParentStory.AppliedParagraphStyle = headStyle;
            return footerFrm;
        }

        /// <summary>
        /// Create a new note frame to a page
        /// </summary>
        /// <param name="pg"></param>
        public IDTextFrame CreateNoteFrame(InDesign.Page pg)
        {
            IDTextFrame noteFrame = pg.TextFrames.IDAdd();
            IDUtilities.SetStoryDirection(noteFrame, Preferences);
            double[] gb = noteFrame.IDGeometricBounds();
            // When the note frame is not page-wide, its vertical extent is copied from one of the
            // body frames. Otherwise it spans from the top margin to the page bottom minus the
            // bottom margin.
            if (PAUtilities.NoteFrameIsNotPageWide(Preferences))
            {
                AdjustGbInsideColOutsideColNoteframeMarginsV(pg, gb, Preferences);
            }
            else
            {
                gb[0] = pg.MarginPreferences.IDTop();
                gb[2] = pg.IDBound(2) - pg.MarginPreferences.IDBottom();
            }
            if (pg.Side == idPageSideOptions.idRightHand)
            {
                var leftSide = RightPageLeftSide(pg);
                gb[1] = leftSide + pg.MarginPreferences.IDLeft();
            }
            else
                gb[1] = pg.IDBound(1) + pg.MarginPreferences.IDRight();
            // The frame starts 0.1 pica outside the margin line and almost zero wide (0.0000001
            // pica), so it takes no visible room when created.
            gb[1] = gb[1] - UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, IDDoc);
            gb[3] = gb[1] + UnitUtilities.ConvertUnits(0.0000001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, IDDoc);
            noteFrame.GeometricBounds = gb;
            noteFrame.Label = "note" + pg.Name;
            IDUtilities.ApplyObjectStyleToObject(IDDoc, noteFrame, "NoteFrame", false, false);
            // Sent behind the other frames on the page.
            noteFrame.SendToBack();
            IDUtilities.SetupOMA(noteFrame, Preferences, IDDoc);
            return noteFrame;
        }

        /// <summary>
        /// startPage is 1-based. Append passes the first page after the old last page, so existing
        /// pages are not given duplicate frames.
        /// </summary>
        private void SetupCreatedPages(string headerFileName, OperationOptions options, int startPage = 1)
        {
            // The progress maximum is the total page count even when starting partway, so progress
            // begins at startPage rather than at 1.
            ProgressFormSetMax(IDDoc.Pages.Count, $"{DocFileName}: Adding Header/Note frames to each page",
                $"{DocFileName}: " + Localizer.Str("Adding Header/Note frames to each page"));
            InDesign.Page pg;
            IDTextFrame bodyFrame;
            for (int i = startPage; i <= IDDoc.Pages.Count; i++)
            {
                ProgressFormSetValue(i, false);
                CancelUtilities.CheckCancel();
                pg = IDDoc.Pages.IDItem(i);
                // Body frames are labelled first, since CreateNoteFrame and later lookups find
                // body frames on the page.
                LabelBodyFrames(pg);
                CreateNoteFrame(pg);
                CreateHeaderFrame(pg, headerFileName);
                CreateFooterFrame(pg);
                if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
                    ActivePage.CreateTextVariableTextFrame(pg, IDDoc, Preferences, Job, options);
            }
            ProgressFormSetValue(IDDoc.Pages.Count, true);
            CancelUtilities.CheckCancel();
            // Only the first processed page's body1 frame gets this OMA setup; if that page has no
            // body1 frame, this step is skipped.
            pg = IDDoc.Pages.IDItem(startPage);
            bodyFrame = IDUtilities.GetFrameByLabel("body1", pg, true);
            if (bodyFrame != null)
                IDUtilities.SetupOMA(bodyFrame, Preferences, IDDoc);
            IDUtilities.MySetActivePage(pg);
        }

        /// <summary>
        /// Place the introduction and body text files, put in hidden layer frames, and add cols where necessary.
        /// </summary>
        private void PlaceFiles(string introFileName, string bodyFileName, bool appendFiles)
        {
            CancelUtilities.CheckCancel();

            ProgressFormSetMax(2, $"{DocFileName}: Flowing the body text into the document",
                $"{DocFileName}: " + Localizer.Str("Flowing the body text into the document"));
            ProgressFormSetValue(1, false);

            InDesign.Page firstPage, activePage;
            InDesign.Story story;
            // The combined file is named after the document file, and any earlier copy is deleted
            // first so the concatenation starts from an empty file.
            string comboFileName = Path.Combine(Job.ImportDirectory, DocFileName + @"_combo.txt");
            File.Delete(comboFileName);
            TaggedTextUtilities.ConcatTaggedTextFiles(introFileName, bodyFileName, comboFileName);

            if (appendFiles)
            {
                // Save the document before placing the new text in order to avoid a problem that
                // InDesign has that causes it to remove existing links between text and text frames
                // when an InDesign document has at least one link to a pdf file.
                IDDoc.Save(Type.Missing, false, Type.Missing, false);

                activePage = IDDoc.Pages.IDLast();
                // In append mode firstPage is the old last page and the text goes onto a freshly
                // added page. Otherwise both are the document's first page.
                firstPage = activePage; // we need to return the first page (for finding hidden frames)
                                        // when appending, the page needed to add at the end should
                                        // be the first page
                activePage = IDDoc.Pages.Add(idLocationOptions.idAtEnd, Type.Missing);
            }
            else
            {
                activePage = IDDoc.Pages.IDFirst();
                firstPage = activePage;
            }
            // The place point is the page's index-3 bound minus the inside margin, at the top
            // margin.
            double[] loc = new double[] { activePage.IDBound(3) - Preferences.InsideMargin,
                                            activePage.MarginPreferences.IDTop() };
            try
            {
                story = IDUtilities.MyPagePlace(activePage, comboFileName, loc, null, false, true);
            }
            catch (System.Runtime.InteropServices.COMException ex)
            {
                // A COM error code of 2 from placing is turned into a quiet cancel; other COM
                // errors are logged and rethrown.
                if (ex.ErrorCode == 0x0002) // File not found.
                    throw new QuietPACancel("The user cancelled this operation.", null);
                ErrorUtils.LogException(ex);
                throw;
            }
            // The story gets a label built from the document file name so it can be found by
            // label.
            story.Label = DocFileName + "_body";
            // Direction is set on the first frame of the page the text was placed on, before the
            // last page is padded with more columns.
            IDTextFrame thread = activePage.TextFrames.IDFirst();
            IDUtilities.SetStoryDirection(thread, Preferences);
            IDUtilities.SetDefaultParaDirection(IDDoc, Preferences);
            CancelUtilities.CheckCancel();
            // thread now refers to the last column frame on the document's last page, and its
            // bounds position the hidden intro frame below.
            thread = AddNecessaryColsToLastPage();

            ProgressFormSetValue(2, true);
            CancelUtilities.CheckCancel();
            ProgressFormSetMax(5, $"{DocFileName}: Setting up the hidden layer",
                $"{DocFileName}: " + Localizer.Str("Setting up the hidden layer"));
            ProgressFormSetValue(1, false);
            CancelUtilities.CheckCancel();

            IDUtilities.MySetActivePage(firstPage);

            // The hidden intro frame is set up against the page the text was placed on, using the
            // bounds of the final body column.
            IDUtilities.SetupHiddenIntroFrame(activePage, introFileName, Preferences,
                thread.IDGeometricBounds());
            ProgressFormSetValue(5, false);
            IDUtilities.MySetActivePage(firstPage);
        }

        /// <summary>
        /// Add the proper number of columns to the last page in the document.
        /// </summary>
        private IDTextFrame AddNecessaryColsToLastPage()
        {
            InDesign.Page pg = IDDoc.Pages.IDLast();

            // The check counts every text frame on the last page. If the count already matches,
            // the first frame is returned rather than the last.
            if (pg.TextFrames.Count == Preferences.NumberOfColumns)
                return pg.TextFrames.IDFirst();

            // Get the text frame in the first column on the page - we know
            // there is just one at this point.
            IDTextFrame prevTf = pg.TextFrames.IDFirst();
            double[] gb = prevTf.IDGeometricBounds();
            // The first frame's index-0 bound and its extent along indexes 0 and 2 act as the
            // column start and size for the new frames.
            double left = gb[0];
            double colWidth = gb[2] - gb[0];

            for (int i = pg.TextFrames.Count; i <= Preferences.NumberOfColumns - 1; i++)
            {
                IDTextFrame tf = pg.TextFrames.IDAdd();
                IDUtilities.SetStoryDirection(tf, Preferences);
                // Each new column is offset from the first by i columns and i gutters. With a
                // start of 36, a size of 258 and a gutter of 12, i = 1 gives 306 to 564.
                gb[0] = left + colWidth * i + pg.MarginPreferences.IDColumnGutter() * i; // initially, the column to the right!
                gb[2] = gb[0] + colWidth;
                tf.GeometricBounds = gb;
                // New frames are threaded after the previous one, so the placed story continues
                // into them in order.
                tf.PreviousTextFrame = prevTf;
                prevTf = tf;
            }

            return prevTf;
        }

        /// ------------------------------------------------------------------------------------
        /// <summary>
        /// Adjust a single page of a document based on the layout options that have been set.
        /// </summary>
        /// <param name="pg"></param>
        private bool DoAdjustPage(
            ref InDesign.Page pg,
            ref BBVPage pageToAdjust,
            ref bool colBalanceSuccess,
            OperationOptions options)
        {
            // Illustrations are inserted before anything else; if the second item of the result is
            // false, the page fails with no layout changes.
            if (AdjustmentProps.ImportIllustrations && !pageToAdjust.InsertIllustrations(options).Item2)
                return false;

            bool ok;
            if (PAUtilities.DocIsScriptureBook(DocFileName))
            {
                // Shrink-first balancing below is only allowed when the adjustment did not already
                // remove blank lines to make the text fit.
                bool removedBlankLinesForFit = false; // This should get set to true if balance process eliminates blank lines to make it fit.
                ok = pageToAdjust.AdjustPage(false, ref removedBlankLinesForFit, options);
                // An overflowing page gets a new page at the end so the threaded text has
                // somewhere to flow.
                if (pageToAdjust.Overflows())
                    AddPage(options);
                if (!ok)
                {
                    // A failed adjustment still counts as success when the page is empty and
                    // nothing overflows.
                    if (pageToAdjust.PageIsEmpty() && !pageToAdjust.Overflows())
                        ok = true;
                }
                else
                {
                    // Now deal with column balancing.
                    if (pg.Id != IDDoc.Pages.IDLast().Id)
                    {
                        if (!pageToAdjust.Overflows())
                        {
                            // We don't want to balance columns if it would increase the number
                            // of pages in the document. So we might need to adjust the page for
                            // overflow before balancing. But we only want to do it if that would
                            // not actually increase the page count, i.e. there is a blank or
                            // empty page after this page.
                            while (pg.Id != IDDoc.Pages.IDLast().Id)
                            {
                                InDesign.Page nextPage = IDDoc.Pages.IDNext(pg);
                                if (!BBVPage.Create(this, nextPage, options).PageIsEmpty())
                                    break;
                                // otherwise we delete this empty page and check for another
                                nextPage.Delete();
                            }
                        }

                        // Columns are only balanced when at least one page still follows this one.
                        if (pg.Id != IDDoc.Pages.IDLast().Id) // we still have at least one page
                        {
                            // To make it easier to keep the TE renderings matching, there is a danger that
                            // the one frame will overflow onto the necessary second frame even if it would
                            // be okay with a one line reduction.
                            colBalanceSuccess = pageToAdjust.BalanceColumns(!removedBlankLinesForFit &&
                                                            PAGlobal.AppSettings.PreferShrinkFirst && !options.DoNotShrink, true, options);
                        }
                    }
                }
            }
            else
            {
                // For documents that are not Scripture books, no page adjustment is done, but the
                // same trailing-page trimming and column balancing still run.
                ok = true;
                if (!pageToAdjust.Overflows())
                {
                    while (pg.Id != IDDoc.Pages.IDLast().Id)
                    {
                        InDesign.Page nextPage = IDDoc.Pages.IDNext(pg);
                        if (!BBVPage.Create(this, nextPage, options).PageIsEmpty())
                            break;
                        // otherwise we delete this empty page and check for another
                        nextPage.Delete();
                    }
                }

                if (pg.Id != IDDoc.Pages.IDLast().Id)
                    colBalanceSuccess = pageToAdjust.BalanceColumns(PAGlobal.AppSettings.PreferShrinkFirst &&
                        !options.DoNotShrink, true, options);
            }

            if (options.HandleHeaders)
                UpdateHeaders(pg, true, options.SetOnePageOnly(true), pageToAdjust);

            if (pageToAdjust.PageIsEmpty())
            {
                // An empty page other than the first is deleted. pg and pageToAdjust then point at
                // the previous page and are handed back to the caller through the ref parameters.
                if (pg.Id != IDDoc.Pages.IDFirst().Id)
                {
                    var pgToDelete = pg;
                    pg = IDDoc.Pages.IDPrevious(pg);
                    pgToDelete.Delete();
                    pageToAdjust = BBVPage.Create(this, pg, options);
                }
                else
                    return ok;
            }
            else if (pageToAdjust.Overflows())
                AddPage(options);

            return ok;
        }

        private static void AdjustGbInsideColOutsideColNoteframeMarginsV(InDesign.Page pg, double[] gb, PADocPreferences docprefs)
        {
            // Expects at least two body frames on the page; they are ordered by their index-0
            // bound, so bodyFrms[0] is the higher frame.
            IDTextFrame[] bodyFrms = new IDTextFrame[2];
            List<IDTextFrame> strFrms = IDUtilities.GetBodyFrames(pg);
            if (strFrms[0].IDGeometricBound(0) < strFrms[1].IDGeometricBound(0))
            {
                bodyFrms[0] = strFrms[0];
                bodyFrms[1] = strFrms[1];
            }
            else
            {
                bodyFrms[0] = strFrms[1];
                bodyFrms[1] = strFrms[0];
            }
            // For inside-column and left-column note styles, the note frame takes the higher body
            // frame's extent along indexes 0 and 2; for any other style it takes the lower one's.
            if (docprefs.NoteFrameStyle == NoteFrameStylesEnum.NfInsideCol  || docprefs.NoteFrameStyle == NoteFrameStylesEnum.NfLeftCol)
            {
                // gb is changed in place; the caller writes it back to the note frame.
                gb[0] = bodyFrms[0].IDGeometricBound(0);
                gb[2] = bodyFrms[0].IDGeometricBound(2);
            }
            else
            {
                gb[0] = bodyFrms[1].IDGeometricBound(0);
                gb[2] = bodyFrms[1].IDGeometricBound(2);
            }
        }
    }
}
