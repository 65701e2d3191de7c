using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using System.Windows.Forms;
using NetLoc;
using SIL.Scripture;
using Newtonsoft.Json;


using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Extensions;

using static PublishingAssistant.Utilities.ParseUtilities;
using static PublishingAssistant.Utilities.IllustrationUtilities;
using static PublishingAssistant.Utilities.IDBugFixUtilities;

namespace PublishingAssistant.Documents
{
    /// <summary>
    /// This is a document of the BasicBible page type. Bible documents have no notes, so the note
    /// operations below throw NotSupportedException. Page adjustment runs per page through BBPage,
    /// and empty trailing pages are removed as it goes.
    /// </summary>
    public class BBDocument : PADocument
    {
        // Convenience accessor (parallels Job.cs functionality)
        private BBPage bbPage 
        { 
            // The cast assumes the active page of this document is always a BBPage. Assigning here
            // replaces the base class's active page.
            get { return (BBPage)ActivePage; }
            set { ActivePage = value; }
        }

        #region Abstract overrides

            // --------------------------------------------------------------------------------------------
            public override PageTypeClass PageType
            {
                // This page type decides which page class and which margin-verse handling are
                // used, including the BasicBible argument passed when anchoring marginal verses.
                get { return PageTypeClass.BasicBible; }
            }

        #endregion

        #region Constructor(s)
            // --------------------------------------------------------------------------------------------
            /// <summary>
            /// Constructor
            /// </summary>
            /// --------------------------------------------------------------------------------------------
            public BBDocument(InDesign.Document idDocValue, Job jobValue,
                    BreakingChanges breakingChanges) : base(idDocValue, jobValue, breakingChanges)
            {
            }
        #endregion

        #region Not Possible for Basic Bibles!! ... act as stubs
        // ------------------------------------------------------------------------------------
        public override void MoveNote(IDTextFrame tf, InDesign.InsertionPoint idSel, OperationOptions options)
        {
            // Bible documents cannot have notes...
            throw new NotSupportedException();
        }

        // ------------------------------------------------------------------------------------
        public override void ThreadNoteFrames(IDTextFrame tf, ThreadingActionType threadingAction, OperationOptions options)
        {
            // Bible documents cannot have notes...
            throw new NotSupportedException();
        }
        #endregion

        #region White-space reporting methods
        // ------------------------------------------------------------------------------------
        protected override void WhiteSpaceReport(WhiteSpaceData data)
        {
            // Bible documents cannot have notes...
            throw new NotSupportedException();
        }
        #endregion

        #region Main Methods
        // ------------------------------------------------------------------------------------
        public override bool Append(string docName, OperationOptions options)
        {
            // Setting the canonical name first means progress captions and later error messages
            // refer to this book.
            DocCanonName = docName;
            CancelUtilities.CheckCancel();

            ProgressFormSetMax(3, docName + ": Initializing", docName + ": " + Localizer.Str("Initializing"));

            string infile = Path.Combine(Job.ImportDirectory, docName);

            // Verify that all the files are present
            if (!CheckForFile(infile + "_intro.txt"))
                return false;
            // All three files (intro, main text, header) are checked before anything is placed. A
            // missing one logs a localized error and stops the append with the document unchanged.
            if (!CheckForFile(infile + ".txt"))
                return false;
            if (!CheckForFile(infile + "_header.txt"))
                return false;
            ProgressFormSetValue(3, false);
            CancelUtilities.CheckCancel();

            // This local function logs the missing path in English and in the localized form, then
            // reports failure so the caller can stop.
            bool CheckForFile(string fullName)
            {
                if (!File.Exists(fullName))
                {
                    var englishError = $"File is missing: {fullName}";
                    LogError(englishError,
                        string.Format(Localizer.Str(@"File is missing: {0}"), fullName), null, null, options);
                    return false;
                }

                return true;
            }

            // We're going to do a reload in order to capture everything added...
            int pgCount = IDDoc.Pages.Count;

            // As well as the styles it comes with, the file will import some extra stuff
            // we don't actually want. Unfortunately, Scripture documents can be rather large.
            // For speed, probably should only import the styles, which seems to be possible
            // according to this link: 
            //     https://forums.adobe.com/thread/1159471
            //
            // However, there seems to be a problem with importing only paratext 
            // styles, given how hard I've looked for answers, so we'll
            // just import the entire thing

            // Solution?
            // Set the conflict policy so that the publication's own style definitions are kept
            // while the incoming material is placed.
            InDesign.idStyleConflict oldstyleConf = PAGlobal.IDApp.TaggedTextImportPreferences.StyleConflict;
            // Incoming tagged text keeps the document's existing style definitions wherever names
            // clash. The previous policy is saved first so it can be put back afterwards. If
            // PlaceFiles fails, the method returns before that restore, so the document-definition
            // policy stays in effect.
            PAGlobal.IDApp.TaggedTextImportPreferences.StyleConflict =
                InDesign.idStyleConflict.idPublicationDefinition;

            // Place the new material into the existing Scripture and reload
            if (!PlaceFiles(infile + "_intro.txt", infile + ".txt", true, options))  // reload=true
                return false;

            // Restore settings
            PAGlobal.IDApp.TaggedTextImportPreferences.StyleConflict = oldstyleConf;

            // Sets up the frames for pages that are not first in the document, and the last page
            if (IDDoc.Pages.IDItem(pgCount).Id != IDDoc.Pages.IDLast().Id)
                SetupCreatedPages(infile + "_header.txt", options, pgCount + 1);

            // Got to the first of the text we just added
            IDUtilities.MySetActivePage(IDDoc.Pages.IDItem(pgCount));

            // The new material starts on the page that was last before placing. That page is made
            // active so adjustment can begin there.
            return true;
        }

        // ------------------------------------------------------------------------------------
        protected override bool AdjustPages(InDesign.Page startPage, OperationOptions options)
        {
            bool retVal;
            Tuple<InDesign.Page, bool> page;

            // If we are adjusting only one page, call that simple method which is bullet-proof
            var colBalanceSuccessForCurrentPage = true;
            InDesign.Page pg = startPage;
            // The helper for the starting page is built first. Both the one-page path and the loop
            // read it before they call DoAdjustPage.
            bbPage = BBPage.Create(this, pg, options); 

            // A cancel left over from an earlier run is cleared so it does not abort this
            // adjustment straight away.
            PublishingAssistant.Utilities.CancelUtilities.ProgressCancel = false;
            CancelUtilities.CheckCancel();

            // Do first page
            if (options.OnePageOnly)
            {
                ProgressFormSetMax(2, DocCanonName + ": Adjusting note frames",
                    DocCanonName + ": " + Localizer.Str("Adjusting note frames"));
                // The one-page path uses a fixed two-step progress bar.
                ProgressFormSetValue(1, false);

                if (options.ResetPagesFirst)
                    bbPage.ResetPageToDefaults();

                // Adjust the intro frame if necessary
                AdjustIntroFrameIfNecessary(pg, options.ResetPagesFirst, options);

                var helper = bbPage;
                // DoAdjustPage may delete an empty page and step back to the previous one. It can
                // replace both pg and the helper, so both go by ref and are copied back
                // afterwards.
                page = DoAdjustPage(ref pg, ref helper, ref colBalanceSuccessForCurrentPage, options);
                bbPage = helper;

                if (page.Item1 != null)
                {
                    // A non-null page means an illustration move sent the work to a different
                    // page. If it is earlier than this one, adjustment restarts from there by
                    // recursion. Otherwise this page counts as done.
                    if (PageValue(page.Item1) < PageValue(pg))
                    {
                        IDUtilities.MySetActivePage(page.Item1);
                        return AdjustPages(page.Item1, options);
                    }
                    retVal = true;
                }
                else
                {
                    // With no page redirect, the success flag of the page adjustment is the
                    // result.
                    retVal = page.Item2;
                }

                // The gutter rule is redrawn after every adjustment because column heights may
                // have changed.
                bbPage.AdjustGutterRule(false);
            }
            else
            {
                // The maximum is the page count plus three. The value is each page's offset from
                // the first page, so the bar can advance past the original page count if pages are
                // added.
                ProgressFormSetMax(IDDoc.Pages.Count + 3, DocCanonName + ": Adjusting note frames",
                    DocCanonName + ": " + Localizer.Str("Adjusting note frames"));
                ProgressFormSetValue(PageValue(pg) - PageValue(IDDoc.Pages.IDFirst()), false);

                // Keep calling DoAdjustPage() until we hit the last page of the document
                do
                {
                    if (options.ResetPagesFirst)
                        bbPage.ResetPageToDefaults();

                    // Adjust the intro frame if necessary
                    AdjustIntroFrameIfNecessary(pg, options.ResetPagesFirst, options);

                    var helper = bbPage;
                    page = DoAdjustPage(ref pg, ref helper, ref colBalanceSuccessForCurrentPage, options);
                    bbPage = helper;

                    // In a full run, a page redirect from an illustration move ends the whole pass
                    // through a quiet cancel, not a recursive restart. If the target page is
                    // earlier, it is shown first so the user sees where to resume.
                    if (page.Item1 != null)
                    {
                        if (PageValue(page.Item1) < PageValue(pg))
                            IDUtilities.MySetActivePage(page.Item1);
                        throw new QuietPACancel("The user moved an illustration.");
                    }

                    // When auto-balance is on, a failed column balance counts as a failure for
                    // this page even if the adjustment itself succeeded.
                    if (PAGlobal.AppSettings.AutoColumnBalance && !colBalanceSuccessForCurrentPage)
                        retVal = false;
                    else
                        retVal = page.Item2;

                    bbPage.AdjustGutterRule(false);

                    CancelUtilities.CheckCancel();

                    // Do the next page... or break out if there are no more pages
                    if (pg.Id == IDDoc.Pages.IDLast().Id || (!retVal && !options.ContinueAfterErrors))
                        break;
                    if (options.ContinueAfterErrors && !retVal)
                    {
                        var englishError = $"Page \"{pg.Name}\" did not adjust properly.";
                        const string helpTopic = null;
                        LogError(englishError,
                            string.Format(Localizer.Str(@"Page ""{0}"" did not adjust properly."), pg.Name), helpTopic, null, 
                            options);
                    }
                    // The page count may have changed inside DoAdjustPage, so the next page is
                    // looked up from the live document.
                    pg = IDDoc.Pages.IDNext(pg);
                    IDUtilities.MySetActivePage(pg);

                    // Whenever we move to a new page, we need to get the new page element
                    bbPage = BBPage.Create(this, pg, options);

                    CancelUtilities.CheckCancel();

                    ProgressFormSetValue(PageValue(pg) - PageValue(IDDoc.Pages.IDFirst()), false);
                } while (bbPage != null);

                // Only reached without a break when the next page could not be set up
                if (bbPage == null)
                {
                    options.LogError(IDDoc.Name, pg, "It is not possible to adjust the remaining pages in this document.",
                        Localizer.Str("It is not possible to adjust the remaining pages in this document."));
                    retVal = false;
                }
            }

            CancelUtilities.CheckCancel();

            // Do some cleanup if we finished the document successfully
            if (retVal && pg.Id == IDDoc.Pages.IDLast().Id)
            {
                // The page may have been left without a helper, so a new one is built before it is
                // used.
                if (bbPage == null)
                {
                    bbPage = BBPage.Create(this, pg, options);
                    CancelUtilities.CheckCancel();
                }

                // A last page with no text needs no balancing. It returns success straight away
                // and skips the balance warning and the beep.
                if (string.IsNullOrWhiteSpace(bbPage.Contents))
                    return true;

                bbPage.CreateColBalanceFrame(options);

                if (PAGlobal.AppSettings.AutoColumnBalance)
                {
                    // First, try balance with no changes to the page or inter-column...
                    colBalanceSuccessForCurrentPage = bbPage.BalanceColumns(false, true, options);

                    if (!colBalanceSuccessForCurrentPage)
                    {
                        bbPage.ResetPageParasToDefaults(true);

                        // ... Next try balance without adjusting the page (allowing shrink/tracking/shorten)
                        colBalanceSuccessForCurrentPage = bbPage.BalanceColumns(true, true, options);

                        // If that balance didn't work, try again nuking and re-adding balance frame.
                        if (!colBalanceSuccessForCurrentPage)
                        {
                            bbPage.DeleteColBalanceFrame();
                            bbPage.CreateColBalanceFrame(options);
                            colBalanceSuccessForCurrentPage = bbPage.BalanceColumns(false, true, options);
                            if (!colBalanceSuccessForCurrentPage)
                                colBalanceSuccessForCurrentPage = bbPage.BalanceColumns(true, true, options);
                        }
                    }
                }

                // Marginal verses are anchored again because balancing may have moved verse starts
                // between columns.
                MarginAnchoredObjects.AnchorMarginalVersesForPage(bbPage.BodyFrames, IDDoc, 
                            Preferences, ScrText.Settings, PageTypeClass.BasicBible, pg, null);

                // If the columns are successfully balanced, we still need to validate that illustrations, etc.
                // were not changed in the course of the balance operations. Nothing follows the last page
                // now, so body text that balancing pushed past its frames is reported, not allowed.
                if (colBalanceSuccessForCurrentPage)
                       retVal = bbPage.ValidateNotes(false, true, options);
    
                bbPage.AdjustGutterRule(false);
            }

            // One more level of checking: the balance pass for the page hasn't been done successfully.
            // We still may be able to balance them if column adjustments are allowed. If this
            // has failed, to have the user investigate it.
            if (!colBalanceSuccessForCurrentPage)
                IDUtilities.TellUserColsAreNotBalanced(IDDoc, pg, options);

            // Provide an audio cue if we've not exited because of a cancel, but because
            // adjust pages failed in one way or another.
            if (!retVal)
                UI.Beep();

            // A non-short-circuit AND is used here. Both values are already computed, so neither
            // check is skipped.
            return retVal & colBalanceSuccessForCurrentPage;
        }

        // ------------------------------------------------------------------------------------
        protected override void Create(string docName, OperationOptions options)
        {
            DocCanonName = docName;
            CancelUtilities.CheckCancel();

            ProgressFormSetMax(3, docName + ": Initializing", docName + ": " + Localizer.Str("Initializing"));

            string infile = Path.Combine(Job.ImportDirectory, docName);
            // Styles are loaded before any text is placed, so the imported text picks up the
            // document's styles.
            LoadStyles(infile, options);
            CancelUtilities.CheckCancel();

            // Place the new material into the existing Scripture
            PlaceFiles(infile + "_intro.txt", infile + ".txt", false, options);  // reload=false

            // Setup the various special frames we need
            if (Preferences.MarginalAnchoredVerses)
            {
                // Marginal-verse styles must exist before the verses in the text are hidden.
                // Anchoring happens later, during page adjustment.
                MarginAnchoredObjects.SetupAllAnchoredMarginalVersesStyles(Preferences, IDDoc);
                MarginAnchoredObjects.HideVersesInDocument(Preferences, IDDoc, PageTypeClass.BasicBible);
            }
            CancelUtilities.CheckCancel();

            // Frames are set up from page 1 because every page in a new document needs them.
            SetupCreatedPages(infile + "_header.txt", options);
        }

        // ------------------------------------------------------------------------------------
        public override void AddPage(bool adjAfterInsert, OperationOptions options)
        {
            // The adjustAfterInsert flag is not used. The page is always added through the
            // overload that takes options.
            AddPage(options, null, null);
        }

        // ------------------------------------------------------------------------------------
        public override void SaveCaptionEdits()
        {
            // Only graphics whose labels match a gathered inline illustration are processed. If no
            // illustrations are found, nothing is scanned.
            Dictionary<string, IllustrationInfo> illustrationInfoList = this.GatherInlineIllustrationsInDoc();

            if (illustrationInfoList.Count > 0)
            {
                for (int ctr = 1; ctr <= IDDoc.AllGraphics.Count; ctr++)
                {
                    object idGraphic = IDDoc.AllGraphics.IDItem(ctr);
                    try
                    {
                        // The check covers only known image types whose label starts with "fig",
                        // ignoring case.
                        if (IllustrationUtilities.IsKnownImageType(idGraphic) && IDO.Label(idGraphic).StartsWith("fig", StringComparison.OrdinalIgnoreCase))
                        {
                            string graphicId = IDO.Label(idGraphic);
                            object parent = IDO.Parent(idGraphic);

                            // The loop walks up parent objects until it reaches a group, stopping
                            // at the application object. A graphic with no enclosing group is
                            // skipped because its caption frame lives in that group.
                            while (!(parent is InDesign.Group))
                                if (!(parent is InDesign.Application))
                                    parent = IDO.Parent(parent);
                                else
                                    break;

                            if (!(parent is InDesign.Group))
                                continue;

                            // The caption is taken to be the first text frame in the group.
                            IDTextFrame tfCaption = IDO.TextFrames(parent).IDFirst();

                            if (!illustrationInfoList.ContainsKey(graphicId))
                                continue;

                            var illustrationInfo = illustrationInfoList[graphicId];
                            // Line and paragraph breaks are turned into "//" before the caption is
                            // saved.
                            string inFrameCaption = tfCaption.IDContents().Replace("\n", "//").Replace("\r", "//");
                            SaveCaptionEdits(inFrameCaption, illustrationInfo);
                        }
                    }
                    catch (Exception e)
                    {
                        // Each graphic is wrapped in its own try block, so one bad graphic is
                        // reported and the scan goes on to the next.
                        Paratext.Data.ProblemReporter.ErrorReporter.Default.ReportException(e);
                    }
                }
            }
        }

        // ------------------------------------------------------------------------------------
        public override void ShowLibraryManager()
        {
            throw new NotSupportedException("Invalid library request for a basic Bible.");
        }
        #endregion

        #region Private and Helper methods
        // ------------------------------------------------------------------------------------
        // Prep the pages for editing: label the body frames
        // ------------------------------------------------------------------------------------
        private void SetupCreatedPages(string headerFileName, OperationOptions options, int startPage=1)
        {
            // When SetupCreatedPages starts after page 1, the bar still shows the full page count,
            // so it begins partway along.
            ProgressFormSetMax(IDDoc.Pages.Count, DocCanonName + ": Adding Header/Note frames to each page",
                DocCanonName + ": " + Localizer.Str("Adding Header/Note frames to each page"));

            // Give the new pages instructions on how to label the body's text frames
            for (int pgCount = startPage; pgCount <= IDDoc.Pages.Count; pgCount++)
            {
                // Each page gets labelled body frames, a note frame, a header and a footer. The
                // optional text-variable frame is created through the active page helper.
                ProgressFormSetValue(pgCount, false);
                CancelUtilities.CheckCancel();

                InDesign.Page pg = IDDoc.Pages.IDItem(pgCount);

                // Give any existing or new body frames their proper label
                LabelBodyFrames(pg);

                // Create the note frame
                CreateNoteFrame(pg);

                // Create the header
                PAPage.CreateHeaderFrame(pg, this.IDDoc, this.Preferences, 
                    this.Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders), headerFileName);
                PAPage.CreateFooterFrame(pg, this.IDDoc, this.Preferences,
                    this.Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders));

                if (this.Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
                    ActivePage.CreateTextVariableTextFrame(pg, IDDoc, Preferences, this.Job, options);
            }

            ProgressFormSetValue(IDDoc.Pages.Count, true);
            CancelUtilities.CheckCancel();

            // The settings from the first body frame on the first set-up page are applied to the
            // document through SetupOMA. If that frame is missing, this step is skipped.
            InDesign.Page firstPage = IDDoc.Pages.IDItem(startPage);
            var firstBody = IDUtilities.GetFrameByLabel("body1", firstPage, true);

            if (firstBody != null)
                IDUtilities.SetupOMA(firstBody, Preferences, IDDoc);

            IDUtilities.MySetActivePage(firstPage);
        }

        // ------------------------------------------------------------------------------------
        void FlowIntroOntoNextPage(InDesign.Page pg, IDTextFrame tfIntro, OperationOptions options)
        {
            // Find or Create the page for that frame
            InDesign.Page pgNext;
            // If the page holding the intro is the last page, a new page is added to take the
            // overflow. Otherwise the next existing page is used.
            if (pg.Id == IDDoc.Pages.IDLast().Id)
                pgNext = AddPage(options);
            else
                pgNext = IDDoc.Pages.IDNext(pg);

            // Move intro frame to new page and tighten two pages
            var newIntroFrame = AddIntroFrameToPage(pgNext, tfIntro);
            // The continued frame is tight-fitted only if the original intro frame no longer
            // overflows, which means all remaining intro text fits on the next page.
            SetupIntroFrame(pgNext, newIntroFrame, tfIntro);
            if (!tfIntro.Overflows)
                TightFitIntroFrame(pgNext, newIntroFrame);
        }

        // ------------------------------------------------------------------------------------
        // ------------------------------------------------------------------------------------
        private Tuple<InDesign.Page, bool> DoAdjustPage(ref InDesign.Page pg, ref BBPage paPage,
                                ref bool colBalanceSuccess, OperationOptions options)
        {
            // We start each page assuming that we want to validate things on the page.
            // However, illustration overflows imply that is not a surety...
            options.DoNotValidateIllustrations = false;

            // In BBDocument, our stopIndex is always the END of the text in the frame,
            // because any mention of an illustration there will move it to the next page.
            int stopIndex = GetLastFrameCharacterIndex(paPage);

            // Insert Illustrations
            if (AdjustmentProps.ImportIllustrations)
            {
                var page = paPage.InsertIllustrations(options);
                // A redirect page, or an illustration insert that failed, ends this page's
                // adjustment at once and is passed back to the caller.
                if (page.Item1 != null || !page.Item2)
                    return page;
            }

            //// Fit Overlaps 
            // DO NOT DO THIS HERE FOR A BIBLE DOCUMENT, BECAUSE ANYTHING OVERLAPPED MUST BE MOVED TO THE NEXT PAGE

            // Adjust the page: shrink/tracking/pad/shorten/balance(if subclass wants it)
            bool dummy1 = false;
            bool adjSuccess = paPage.AdjustPage(false, ref dummy1, options: options);
            // Overflow after adjusting needs a page after this one so the text has somewhere to
            // flow.
            if (paPage.Overflows())
                AddPage(options);

            if (!adjSuccess)
            {
                // there is nothing really to adjust on the page
                if (paPage.PageIsEmpty() && !paPage.Overflows())
                    adjSuccess = true;
            }
            else if (pg.Id != IDDoc.Pages.IDLast().Id)
            {
                // Do not allow empty pages to continue hanging around in basic Bible documents...
                if (!paPage.Overflows())
                {
                    // Empty pages are trimmed from the end of the document backwards. Trimming
                    // stops at the current page, at a non-empty page, or at a page that cannot be
                    // set up.
                    foreach (InDesign.Page page in IDDoc.Pages.IDToEnumerableReversed())
                    {
                        BBPage p = BBPage.Create(this, page, options);
                        if (page.Id == pg.Id || p == null || !p.PageIsEmpty())
                            break;

                        page.Delete();
                    }
                }

                //// ADJUST INTRO FRAME -- Bible Documents, in this position do NOT tighten the intro frame;
                //// instead they expect the FlowFrame to either fix or flow it appropriately.

                // Handle marginal verses -- check again that we are not on the last page
                if (pg.Id != IDDoc.Pages.IDLast().Id)
                {
                    // If col balance not already ok, then try to balance it with auto-shrink/tracking/shorten
                    // enabled.
                    colBalanceSuccess = paPage.ValidateColumnBalance(false, options);
                    if (!colBalanceSuccess)
                        colBalanceSuccess = paPage.BalanceColumns(!dummy1 && PAGlobal.AppSettings.PreferShrinkFirst && !options.DoNotShrink, true, options);

                    // If balance was achieved, validate images (illustrations enabled)
                    if (colBalanceSuccess)
                    {
                        // If we were moving illustrations around and now one is gone, we need to flow more text
                        // onto the page.
                        if (AdjustmentProps.ImportIllustrations && stopIndex < GetLastFrameCharacterIndex(paPage))
                        {
                            var retVal2 = paPage.ValidateImages(false, options);
                            if (!retVal2)
                                return DoAdjustPage(ref pg, ref paPage, ref colBalanceSuccess, options);
                        }

                        // Validate notes -- If there is a typo or similar in a note, this is where it gets caught.
                        adjSuccess = paPage.ValidateNotes(true, true, options);
                    }
                }
            }

            // Anchor Margin Verses
            if (adjSuccess)
                MarginAnchoredObjects.AnchorMarginalVersesForPage(paPage.BodyFrames, IDDoc, Preferences, ScrText.Settings,
                    PageTypeClass.BasicBible, pg, null);

            // Deal with the page's header
            if (options.HandleHeaders)
                UpdateHeaders(pg, true, options.SetOnePageOnly(true), paPage);

            // Deal with deleting empty pages or adding ones
            if (paPage.PageIsEmpty())
            {
                // Delete this empty page (this event can happen in various situations)
                // Should not actually delete the first page, even if it is empty
                if (pg.Id != IDDoc.Pages.IDFirst().Id)
                {
                    // An empty page other than the first is deleted, and pg and the helper move to
                    // the previous page. The short pause lets the application settle before the
                    // delete.
                    InDesign.Page idPageToDelete = pg;
                    pg = IDDoc.Pages.IDPrevious(pg);
                    IDSleep(125);
                    idPageToDelete.Delete();
                    paPage = BBPage.Create(this, pg, options);
                    CancelUtilities.CheckCancel();
                }
            }
            else if(paPage.Overflows())
                AddPage(options);

            // A null page means no redirect was needed. The bool carries the page's success.
            return new Tuple<InDesign.Page, bool>(null, adjSuccess);
        }

        // ------------------------------------------------------------------------------------
        // Used to determine whether we need more pages after overlap handling (so that we
        // add the right amount of pages)
        // ------------------------------------------------------------------------------------
        private static int GetLastFrameCharacterIndex(BBPage bbPage)
        {
            // If there is no body frame with text, then there is nothing to adjust
            var lastNonemptyBodyFrame = bbPage.BodyFrames.LastOrDefault(f => f.Characters.Count > 0);
            // -1 means no body frame holds text. Any real index compares as greater than -1.
            if (lastNonemptyBodyFrame == null)
                return -1;

            return lastNonemptyBodyFrame.Characters.IDLast().Index;
        }

        // ------------------------------------------------------------------------------------
        private void AdjustIntroFrameIfNecessary(InDesign.Page pg, bool forceFit, OperationOptions options)
        {
            // When FixIntroductionFrameSize is on, only the last frame of a threaded intro is
            // loose-fitted. If it still overflows, the text flows onto the next page and nothing
            // else happens.
            if (this.BreakingChanges[BreakingChangesEnum.FixIntroductionFrameSize])
            {
                if ((bbPage.IntroFrame != null) && (bbPage.IntroFrame.IDNextTextFrame() == null))
                {
                    LooseFitIntroFrame(pg, bbPage.IntroFrame);
                    if (bbPage.IntroFrameHasOverflowed())
                    {
                        FlowIntroOntoNextPage(pg, bbPage.IntroFrame, options);
                        return;
                    }
                }
            }
            else
            {
                if (bbPage.IntroFrame != null)
                {
                    // In the older behaviour, an intro frame is tight-fitted when forced or when
                    // it overflows. If it still overflows after fitting, the intro continues on
                    // the next page.
                    if (forceFit || bbPage.IntroFrameHasOverflowed())
                    {
                        TightFitIntroFrame(pg, bbPage.IntroFrame);
                        if (bbPage.IntroFrameHasOverflowed())
                            FlowIntroOntoNextPage(pg, bbPage.IntroFrame, options);
                        else if (!Preferences.VerticalJustify && bbPage.IntroFrame.IDContents() != "")
                        {
                            // Without vertical justify, the frame bottom snaps to the baseline
                            // grid. If that snapping causes overflow, the frame is tight-fitted
                            // again and re-snapped using the other rounding setting.
                            IDUtilities.WaitForFrameToSettle(bbPage.IntroFrame);
                            IDUtilities.SetFrameBottomToClosestBaselineGrid(bbPage.IntroFrame, pg, false, false, 
                                false, Preferences);
                            if (bbPage.IntroFrame.Overflows)
                            {
                                TightFitIntroFrame(pg, bbPage.IntroFrame);
                                IDUtilities.WaitForFrameToSettle(bbPage.IntroFrame);
                                IDUtilities.SetFrameBottomToClosestBaselineGrid(bbPage.IntroFrame, pg, true,
                                    false, false, Preferences);
                            }
                        }
                    }
                }
            }
        }
        #endregion
    }
}
