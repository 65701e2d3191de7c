/*
 * Wraps one InDesign page of a BBV document and keeps it laid out and checked. InitFrames finds
 * the page's labeled body, note, header, footer and text-variable frames, its "fig" images and its
 * "gutter" rules, and creates any missing frame unless changes are forbidden. The other methods
 * rely on the fields InitFrames fills. Notes whose callers sit in the body frames are rebuilt into
 * the note frame from a temporary place file. AdjustPage then removes notes from the end, shrinks
 * or expands paragraphs, or enlarges the note frame's wrap until every remaining caller stays on
 * the page with its note. The validators check images, notes, overflow, headers, footers, spread
 * side and column balance, turning the note frame yellow on failure; the image code places
 * pictures, captions and gutter rules.
 */
using System;
using PublishingAssistant.DocumentNotes;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using InDesign;
using PublishingAssistant.Utilities;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using System.Text.RegularExpressions;
using Group = InDesign.Group;
using System.Text;
using System.Windows;
using System.IO;
using NetLoc;
using System.Runtime.InteropServices;


namespace PublishingAssistant.Documents
{
    /// <summary>
    /// Page type for BBV documents; the body frames, images, gutter rules and header, footer and
    /// text-variable frames it fills come from the PAPage base, while the note frame and the list
    /// of referenced notes are held here.
    /// </summary>
    class BBVPage : PAPage
	{
        /// <summary>
        /// Notes whose callers lie in this page's body frames, in the order GatherNotesOnPage
        /// returns them. PlaceNotes sets it, InitFrames clears it, and removing a note keeps only
        /// the entries that come before it.
        /// </summary>
        private List<NoteInfo> m_NotesReferencedInBodyFrames = new List<NoteInfo>();
        /// <summary>
        /// Path of the tagged-text file CreateAndPlaceCaptionFile writes next to the active
        /// document before placing a caption; every caption reuses the same path.
        /// </summary>
        private string m_FigCaptionPlaceFile = "";
        /// <summary>
        /// The frame labeled "note", or the one BBVDocument creates when none is found; every
        /// note-placing and sizing method in this class works on it.
        /// </summary>
        private IDTextFrame m_NoteFrame;
        /// <summary>
        /// Cache of note texts keyed by note id. ExternalNotes fills it on first use, and it is
        /// passed by reference to CreateNotePlaceFile, which can also fill it.
        /// </summary>
        private Dictionary<string, string> m_ExternalNotes;

        protected override IDTextFrame NoteFrame
        {
            get { return m_NoteFrame; }
        }

        /// <summary>
        /// Cast of the base document; it throws InvalidCastException if the page was built with a
        /// document that is not a BBVDocument.
        /// </summary>
        private BBVDocument parentBBVDocument
        {
            get { return (BBVDocument)paDocument; }
        }

        #region Construction

        public BBVPage(PADocument parentDocument, InDesign.Page pg) : base(parentDocument, pg) {}

        /// <summary>
        /// Returns null when InitFrames reports a logged problem; when errors are not allowed to
        /// continue, InitFrames throws instead and no page is returned.
        /// </summary>
        public static BBVPage Create(PADocument parentDocument, InDesign.Page pg, OperationOptions options)
		{
			BBVPage newPage = new BBVPage(parentDocument, pg);
			if (newPage.InitFrames(options))
			{
				return newPage;
			}
			else
			{
				return null;
			}
		}

        /// <summary>
		/// Creates the page even if its frames could not be initialized
		/// </summary>
		public static BBVPage SafeCreate(PADocument parentDocument, InDesign.Page pg, OperationOptions options)
		{
			// The result of InitFrames is ignored, so the page may come back with a null note
			// frame or an empty body frame list if initialization stopped early.
			BBVPage newPage = new BBVPage(parentDocument, pg);
			newPage.InitFrames(options);
			return newPage;
		}

        /// <summary>
        /// Rebuilds every frame list from the page items, then repairs or reports missing frames.
        /// Returns false after logging a problem and throws InvalidPADataException when
        /// ContinueAfterErrors is off for a missing color or missing body frames.
        /// </summary>
        private bool InitFrames(OperationOptions options)
        {
            // colorYellow is the fill SetNoteFrameErrorStatus uses to flag a bad note frame, so
            // the page is refused before any frame is read when that swatch is absent.
            if (colorYellow == null)
            {
                // The first string is kept untranslated and the second goes through the localizer;
                // both substitute the same swatch name.
                var errorMessage = string.Format("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again.", "Note Error");
                var details = string.Format(Localizer.Str("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again."), "Note Error");
                if (options.ContinueAfterErrors)
                {
                    LogError(errorMessage, details, Localizer.Str("Document Problem"), options);
                    return false;
                }
                else
                    throw new InvalidPADataException(errorMessage, details);
            }

            // Everything is reset first, so calling InitFrames again rebuilds the lists instead of
            // appending duplicates.
            bodyFrames = new List<IDTextFrame>();
            images = new List<dynamic>();
            m_NoteFrame = null;
            headerFrame = null;
            footerFrame = null;
            textVariableFrame = null;
            m_NotesReferencedInBodyFrames = new List<NoteInfo>();
            gutterRules = new List<GraphicLine>();

            // Items are visited in reverse order. A single-valued frame such as the note frame
            // keeps the last match seen, which is the first matching item in AllPageItems order,
            // and body frames are added in reversed order, which the swap below corrects for two
            // frames.
            foreach (dynamic item in page.AllPageItems.IDToList().ListReverse())
            {
                if (item is InDesign.TextFrame)
                {
                    var tf = new IDTextFrame(item, false);     // Will usually be called before pass1stage is set
                    // Label prefixes are matched without regard to case, so "Body1" and "body2"
                    // are both body frames; frames with other labels are ignored.
                    if (tf.Label.StartsWith("body", StringComparison.InvariantCultureIgnoreCase))
                    {
                        bodyFrames.Add(tf);
                    }
                    else if (tf.Label.StartsWith("note", StringComparison.InvariantCultureIgnoreCase))
                    {
                        m_NoteFrame = tf;
                    }
                    else if (tf.Label.StartsWith("header", StringComparison.InvariantCultureIgnoreCase))
                    {
                        headerFrame = tf;
                    }
                    else if (tf.Label.StartsWith("footer", StringComparison.InvariantCultureIgnoreCase))
                    {
                        footerFrame = tf;
                    }
                    else if (tf.Label.StartsWith("textVariable", StringComparison.InvariantCultureIgnoreCase))
                    {
                        textVariableFrame = tf;
                    }
                }
            }

            // Only graphics of a known image type whose label starts with "fig", ignoring case,
            // count as images. Elsewhere the illustration group is reached as the parent of the
            // image's parent.
            foreach (object item in page.AllGraphics.IDToList().ListReverse())
            {
                if (IllustrationUtilities.IsKnownImageType(item) && IDO.Label(item).StartsWith("fig", StringComparison.OrdinalIgnoreCase))
                {
                    images.Add(item);
                }
            }

            foreach (GraphicLine graphicLine in page.GraphicLines.IDToEnumerable())
            {
                // Unlike the frame labels, the gutter label must match exactly and is
                // case-sensitive.
                if (IDO.Label(graphicLine) == "gutter")
                {
                    gutterRules.Add(graphicLine);
                }
            }

            foreach (Group group in page.Groups.IDToList())
            {
                // Passing null applies the illustration object styles to every group on the page,
                // not only to those holding a listed image.
                ApplyObjectStylesForIllustration(group, null);
            }

            // Orders two body frames by the fifth character of their labels, the one after "body".
            // For example, "body2" before "body1" compares '2' > '1', so the first frame moves to
            // the end. This requires labels at least five characters long.
            if (bodyFrames.Count > 1 && bodyFrames[0].Label[4] > bodyFrames[1].Label[4])
            {
                IDTextFrame temp = bodyFrames[0];
                bodyFrames.RemoveAt(0);
                bodyFrames.Add(temp);
            }

            // Missing frames are checked in the order note, header, footer, text variable. Under
            // NoChanges the first missing one is logged and stops validation; otherwise
            // BBVDocument creates the frame.
            if (m_NoteFrame == null)
            {
                if (options.NoChanges)
                {
                    LogError(string.Format("The note frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
                             string.Format(Localizer.Str("The note frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name),
                             Localizer.Str("Page Problem"), options);
                    return false;
                }
                m_NoteFrame = parentBBVDocument.CreateNoteFrame(page);
            }
            if (headerFrame == null)
            {
                if (options.NoChanges)
                {
                    LogError(string.Format("The header frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
                             string.Format(Localizer.Str("The header frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name),
                             Localizer.Str("Page Problem"), options);
                    return false;
                }
                headerFrame = parentBBVDocument.CreateHeaderFrame(page, "");
            }
            if (footerFrame == null)
            {
                if (options.NoChanges)
                {
                    LogError(string.Format("The footer frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
                             string.Format(Localizer.Str("The footer frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name),
                             Localizer.Str("Page Problem"), options);
                    return false;
                }
                footerFrame = parentBBVDocument.CreateFooterFrame(page);
            }
            // The text-variable frame is required only when that development option is switched
            // on; without it a missing frame is neither reported nor created.
            if (textVariableFrame == null && Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
            {
                if (options.NoChanges)
                {
                    LogError(string.Format("The textVariable frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
                             string.Format(Localizer.Str("The textVariable frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name),
                             Localizer.Str("Page Problem"), options);
                    return false;
                }
                textVariableFrame = CreateTextVariableTextFrame(page, Document, DocumentPreferences, Job, options);
            }
            // This runs after the frames above are created. Under NoChanges a missing note frame
            // is therefore reported before an empty body frame list. Here the error goes through
            // options.LogError with the document name, not through LogError.
            if (bodyFrames.Count < 1)
            {
                var details = string.Format("There are no body frames on page {0}. You may need to create this document again.", page.Name);
                var detailsLoc = string.Format(Localizer.Str("There are no body frames on page {0}. You may need to create this document again."), page.Name);
                if (options.ContinueAfterErrors)
                {
                    options.LogError(Document.Name, page, details, detailsLoc);
                    return false;
                }
                else
                    throw new InvalidPADataException(details, detailsLoc);
            }
			return true;
        }

        #endregion

        #region Column balance

        /// <summary>
        /// Returns true at once for front-matter documents and for pages where a body frame has no
        /// text yet is not empty. Balancing runs only when AutoColumnBalance is on and the page is
        /// not the document's last page or it overflows. Notes are validated only after the columns
        /// report balance.
        /// </summary>
        public bool BalanceColumns(bool tryShrinkFirst, bool suppressError, OperationOptions options)
        {
            var colsAreBalanced = true;
            if (PageIsEmptyExceptForTables() || PAUtilities.DocIsFrontMatter(Document.Name))
            {
                return true;
            }

            if (PAGlobal.AppSettings.AutoColumnBalance)
            {
                if ((page.Id != Document.Pages.IDLast().Id) || Overflows())
                {
                    // When the note frame does not span the page, each body frame is balanced by
                    // itself. Both calls run before their results are combined, so the second
                    // column is still processed if the first fails.
                    if (PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences))
                    {
                        bool col1Balanced = BalanceOneColWithoutChangingNotes(tryShrinkFirst, bodyFrames[0]);
                        colsAreBalanced = BalanceOneColWithoutChangingNotes(tryShrinkFirst, bodyFrames[1]);
                        colsAreBalanced = col1Balanced & colsAreBalanced;
                    }
                    else
                    {
                        colsAreBalanced = BalanceColsWithoutChangingNotes(tryShrinkFirst);
                    }
                    // The page settles before the notes are validated, so the check sees the
                    // layout after balancing.
                    WaitForPageToSettle();
                    if (colsAreBalanced)
                    {
                        colsAreBalanced = ValidateNotes(true, true, options);
                    }
                    else if (!suppressError)
                    {
                        IDUtilities.TellUserColsAreNotBalanced(Document, page, options);
                    }
                }
            }
            return colsAreBalanced;
        }

        private bool BalanceOneColWithoutChangingNotes(bool byShrinking, IDTextFrame idCol)
        {
            PAColumn colSave = null;
            return BalanceOneColWithoutChangingNotes(byShrinking, idCol, ref colSave);
        }

        private bool BalanceOneColWithoutChangingNotes(bool byShrinking, IDTextFrame idCol, ref PAColumn colSave)
        {
            return true;
        }

        public bool BalanceColsWithoutChangingNotes(bool byShrinking, bool oneBlankLineOK = false)
        {
            return true;
        }

        public bool BalanceColsWithoutChangingNotes(bool byShrinking, bool oneBlankLineOK, ref PAColumn col1, ref PAColumn col2,
            ref PAColumn col1Save, ref PAColumn col2Save, ref bool shrinkAnd1LineWillSucceed, ref bool expandAnd1LineWillSucceed)
        {
            return true;
        }

        private void ReinitColsIfNecessary(ref PAColumn col1, ref PAColumn col2)
        {
            int foundIndex;
            int paraIndex;
            bool reinitCol1 = false;
            bool reinitCol2 = false;
            bool col1FirstStillThere = col1.FirstParagraphStillInColumn();
            bool col1LastStillThere = col1.LastParagraphStillInColumn();

            if (DocumentPreferences.NumberOfColumns == 1)
            {
                reinitCol1 = !col1FirstStillThere | !col1LastStillThere;
            }
            else
            {
                bool col2FirstStillThere = col2.FirstParagraphStillInColumn();
                bool col2LastStillThere = col2.LastParagraphStillInColumn();
                if (!col1FirstStillThere)
                {
                    reinitCol1 = true;
                }
                if (!col1LastStillThere)
                {
                    reinitCol1 = true;
                    reinitCol2 = true;
                }
                if (!col2FirstStillThere)
                {
                    reinitCol1 = true;
                    reinitCol2 = true;
                }
                if (!col2LastStillThere)
                {
                    reinitCol2 = true;
                }
            }

            PAColumn oldCol1 = col1;
            PAColumn oldCol2 = col2;
            if (reinitCol2)
            {
                col2 = new PAColumn(bodyFrames[1], AdjustmentProps, DocumentPreferences.IsCJKJob);
                for (paraIndex = 0; paraIndex <= col2.ParagraphCount() - 1; paraIndex++)
                {
                    foundIndex = oldCol2.ParagraphExistsInColumn(col2.ParasInColumn()[paraIndex]);
                    if (foundIndex >= 0)
                    {
                        col2.ReplaceParagraph(oldCol2.ParasInColumn()[foundIndex]);
                    }
                    else
                    {
                        foundIndex = oldCol1.ParagraphExistsInColumn(col2.ParasInColumn()[paraIndex]);
                        if (foundIndex >= 0)
                        {
                            col2.ReplaceParagraph(oldCol1.ParasInColumn()[foundIndex]);
                        }
                    }
                }
            }
            if (reinitCol1)
            {
                col1 = new PAColumn(bodyFrames[0], AdjustmentProps, DocumentPreferences.IsCJKJob);
                for (paraIndex = 0; paraIndex <= col1.ParagraphCount() - 1; paraIndex++)
                {
                    foundIndex = oldCol1.ParagraphExistsInColumn(col1.ParasInColumn()[paraIndex]);
                    if (foundIndex >= 0)
                    {
                        col1.ReplaceParagraph(oldCol1.ParasInColumn()[foundIndex]);
                    }
                    else
                    {
                        foundIndex = oldCol2.ParagraphExistsInColumn(col1.ParasInColumn()[paraIndex]);
                        if (foundIndex >= 0)
                        {
                            col1.ReplaceParagraph(oldCol2.ParasInColumn()[foundIndex]);
                        }
                    }
                }
            }
        }

        #endregion

        #region PAPage members

        /// <summary>
        /// Empties and collapses the note frame, restores the page paragraphs' default settings and
        /// marks the gutter rule for recalculation. AdjustPage uses it to undo a failed shrink
        /// attempt.
        /// </summary>
        public void ResetPageToDefaults()
        {
            ResetNoteFrame();
            ResetPageParasToDefaults(true);
            needToRecalculateGutterRule = true;
        }

        private void ResetNoteFrame()
        {
            // Clearing the story, collapsing to the minimal height and removing the yellow fill
            // together leave the frame as an empty, unflagged placeholder.
            m_NoteFrame.ParentStory.Contents = "";
            ResizeNoteFrame(0);
            SetNoteFrameErrorStatus(false);
        }

        /// <summary>
        /// Renumbers per-page notes when settings ask for it, then refills the note frame from the
        /// footnotes and cross references now in the body frames. Returns false only when a
        /// renumbering fails, and then leaves the note frame untouched.
        /// </summary>
        public override bool PlaceNotes(bool resetValidationStatus)
        {
            // When asked to reset validation status, a fill that differs from the object style's
            // fill, such as the error yellow, goes back to the style's fill.
            if (resetValidationStatus && (m_NoteFrame.IDFillColorName() != m_NoteFrame.AppliedObjectStyle.IDFillColorName()))
            {
                m_NoteFrame.FillColor = m_NoteFrame.AppliedObjectStyle.FillColor;
            }

            // When cross references share the footnote sequence, "f" and "x" notes are renumbered
            // together as one "f" series. Otherwise each kind is renumbered alone, and only when
            // its own option is set to Page.
            if (DocumentPreferences.FNoteRenumberingOptions == NoteRenumberingOptions.Page &&
                DocumentPreferences.XRefUseFNoteSequence)
            {
                if (!RenumberNotes("f", ExternalNotes(), Project, GatherNotesOnPage(new[] { "f", "x" }), DocumentPreferences, ""))
                {
                    return false;
                }
            }
            else
            {
                if (DocumentPreferences.FNoteRenumberingOptions == NoteRenumberingOptions.Page &&
                    !RenumberNotes("f", ExternalNotes(), Project, GatherNotesOnPage(new[] { "f" }), DocumentPreferences, ""))
                {
                    return false;
                }
                if (DocumentPreferences.XRefRenumberingOptions == NoteRenumberingOptions.Page &&
                    !RenumberNotes("x", ExternalNotes(), Project, GatherNotesOnPage(new[] { "x" }), DocumentPreferences, ""))
                {
                    return false;
                }
            }

            // Notes are gathered again after renumbering rather than reusing the lists above, so
            // the stored list reflects the page as it stands now.
            m_NotesReferencedInBodyFrames = GatherNotesOnPage(new[] { "f", "x" });
            CreateAndPlaceNotes(m_NotesReferencedInBodyFrames);
            needToRecalculateGutterRule = true;
            return true;
        }

        private Dictionary<string, string> ExternalNotes()
        {
            // Notes are loaded from the document's file only once per page object; later calls
            // return the cached dictionary.
            return m_ExternalNotes ?? (m_ExternalNotes =
                GetExternalNotes(paDocument.DocFileName, DGCols.DGPrimary));
        }

		/// <summary>
		/// Rearranges the page until every note caller stays on the page with its note, or until
		/// the options are used up. Returns true if the final validation passes. noteWasPushed
		/// reports whether expanding paragraphs moved a caller off the page.
		/// </summary>
		public bool AdjustPage(bool appendedParas, ref bool noteWasPushed, OperationOptions options)
		{
			bool ranIntoImageProblem = false;
			// This check runs before noteWasPushed is cleared, so with inline notes the caller's
			// value is left as it was.
			if (DocumentPreferences.CJKInlineNotes)
			{   // No page adjustments should be made if notes are inline
				return true;
			}
			noteWasPushed = false;

            // An empty note frame is collapsed and moved into its rest position before validation,
            // so it takes no room from the body text.
            if (m_NoteFrame.IDContents() == "")
            {
                ResizeNoteFrame(0);
                PositionNoteFrameAtBottom();
            }

            CancelUtilities.CheckCancel();
            // A page that already validates needs no changes. Only the error status is cleared and
            // the note gutter rule is refreshed.
            if (ValidateNotes(true, false, options))  // PA-765
            {
                SetNoteFrameErrorStatus(false);
                AdjustNoteGutterRule();
                return true;
            }
            CancelUtilities.CheckCancel();

			// Refills the frame with every referenced note at its largest size, as the starting
			// point for removing notes from the end.
			FillAndSizeNoteFrame();

            CancelUtilities.CheckCancel();
            // With no referenced notes, the frame is emptied and collapsed, and
            // ranIntoImageProblem makes the code skip the note-moving steps and go straight to the
            // final validation.
            if (!m_NotesReferencedInBodyFrames.Any())
			{
				ResizeNoteFrame(0);
                m_NoteFrame.ParentStory.Contents = "";
				ranIntoImageProblem = true;
			}
			if (!ranIntoImageProblem)
			{
                CancelUtilities.CheckCancel();
                // Removes notes from the end until the last remaining caller is on the page. The
                // note returned is the one whose caller flowed back onto the page when space was
                // freed, so it must be pushed to the next page.
                NoteInfo noteToPush = RemoveNotesFromNoteFrameUntilLastCallerOnPage(options);
                CancelUtilities.CheckCancel();

                // In shrink-first mode, paragraphs are first shrunk to pull callers back; the
                // method stops here only if refilling the note frame fails.
                if (!options.DoNotShrink && PAGlobal.AppSettings.PreferShrinkFirst)
                {
                    if (noteToPush != null && !TryShrinkingToAdjustNotes(ref noteToPush, options))
                    {
                        return false;
                    }
                }
                CancelUtilities.CheckCancel();
                // The text is expanded until the returned caller leaves the page. noteWasPushed is
                // true when at least one change was made.
                if (noteToPush != null)
                {
                    bool pageNeverChanged;
					ExpandParasUntilCallerPushed(noteToPush.NoteText.StartOffset, appendedParas, out pageNeverChanged);
					noteWasPushed = !pageNeverChanged;
				}
                
                CancelUtilities.CheckCancel();
                // Illustrations are left out of this check, so only notes and overflow decide
                // whether the rearrangement worked.
                if (!ValidateNotes(true, false, options.SetDoNotValidateIllustrations(true)))
                {   // Couldn't find a satisfactory page arrangement
                    if (!options.DoNotShrink && PAGlobal.AppSettings.PreferShrinkFirst)
                    {   // Restore the state we were in before we started trying to adjust this page.
                        // The page is restored and adjusted again, this time without shrinking, so
                        // the second pass takes the non-shrink branch here.
                        ResetPageToDefaults();
                        // Invoke Adjustpage one last time
                        AdjustPage(appendedParas, ref noteWasPushed, options.SetDoNotShrink(true));
                    }
                    else
                    {
                        // The fallback puts every referenced note back and sizes the frame,
                        // leaving the callers where they are. The final validation below then
                        // flags the frame if the page still fails.
                        if (!PlaceNotes(false))
                        {
                            return false;
                        }
                        SetMaxNoteFrameHeight();
                    }
				}
            }

            CancelUtilities.CheckCancel();
            bool retVal;
            if (ValidateNotes(true, true, options))  // final call so that user sees results of algorithm
            {
                retVal = true;
                SetNoteFrameErrorStatus(false);
                CancelUtilities.CheckCancel();
            }
            else
            {
                retVal = false;
            }
            // The note gutter rule is refreshed whether or not validation passed, so it matches
            // the frame's final size.
            AdjustNoteGutterRule();
            return retVal;
        }

        /// <summary>
        /// True when a caption overflows. The caption frame is the first text frame in the group
        /// two parents above the image. A caption holding only the U+2007 placeholder written for
        /// empty captions does not count.
        /// </summary>
        public override bool ImageCaptionOverflows()
		{
			foreach (object image in images)
			{
				IDTextFrame tf = IDO.TextFrames(IDO.Parent(IDO.Parent(image))).IDFirst();
				if (tf.Overflows && tf.ParentStory.IDContents() != "\u2007")
				{
					return true;
				}
			}
			return false;
		}

        public override bool OverflowsWithoutNextLink()
		{
			// Overflow is reported only when the last body frame links to no later frame, so text
			// that flows on to a linked frame is not flagged.
			if (Overflows() && bodyFrames.Last().NextTextFrame == null)
			{
				return true;
			}
            return false;
		}

		/// <summary>
		/// Checks that the header sits on the side that matches the page's hand; pages with top
		/// headers always pass. Twice the header's midpoint along indices 1 and 3 is compared with
		/// the first body frame's extent on that axis. For example, with the body frame from 0 to
		/// 30, a header from 24 to 30 gives 54 &gt; 30, which is valid only on a right-hand page.
		/// </summary>
		public override bool ValidateSpreadLocation(OperationOptions options)
		{
			if (DocumentPreferences.TopHeaders)
			{
				return true;
			}
			double[] headerGb = headerFrame.IDGeometricBounds();
            double[] firstBodyFrameGb = BodyFrames.First().IDGeometricBounds();
			var result = ((headerGb[3] + headerGb[1]) > (firstBodyFrameGb[3] - firstBodyFrameGb[1])) == ((int)page.Side == (int)idPageSideOptions.idRightHand);

            if (!result)
            {
                LogError(string.Format("It looks like page \"{0}\" needs to be reflected.", page.Name),
                         string.Format(Localizer.Str("It looks like page \"{0}\" needs to be reflected."), page.Name),
                         Localizer.Str("Page Problem"),
                         options);
            }
            return result;
		}

		/// <summary>
		/// Runs three checks in order: images, when illustrations are imported and not suppressed;
		/// then the note frame; then overflow. The first failure returns false. With showStatus,
		/// the note frame is colored to match the note check's result.
		/// </summary>
		public override bool ValidateNotes(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options)
		{
			double[] indexes = new double[4];
            bool result;
			// An image failure returns at once, before the note frame's error fill is updated.
			if (AdjustmentProps.ImportIllustrations && !options.DoNotValidateIllustrations)
			{
				result = ValidateImages(showStatus, options);
				if (!result)
                {
                    return false;
                }
            }
			if (DocumentPreferences.CJKInlineNotes)
			{   // we don't bother checking the notes in the note frame- there are none
				result = true;
			}
			else
			{
				result = ValidateNotesLocal(showStatus, options);
				if (showStatus)
				{
					if (!result)
					{
						SetNoteFrameErrorStatus(true);
						// A failed frame holding no notes would be invisible, so it is given fresh
						// bounds near the margin where the yellow error fill can be seen.
						if (GatherNotesInNoteFrame(m_NoteFrame).Count == 0)
						{
							// if there are no notes, move it so the user can see the error
							indexes[0] = m_NoteFrame.IDGeometricBound(0);
							indexes[2] = m_NoteFrame.IDGeometricBound(2);
							if (page.Id == Document.Pages.IDFirst().Id)
							{
								// On the document's first page the frame is placed relative to the
								// footer frame; on other pages it starts one BodyLeading past the
								// left margin.
								indexes[1] = footerFrame.IDGeometricBound(3) - DocumentPreferences.BodyLeading;
							}
							else
							{
                                indexes[1] = page.IDBound(1) + page.MarginPreferences.IDLeft() + DocumentPreferences.BodyLeading;
							}
                            indexes[3] = page.IDBound(1) + page.MarginPreferences.IDLeft();
                            m_NoteFrame.GeometricBounds = indexes;
						}
					}
					else
					{
						SetNoteFrameErrorStatus(false);
					}
				}
			}
			if (result)
			{
				result = ValidateOverflows(allowLastPageBodyOverflows, showStatus, options);
			}
			return result;
		}

		public override bool ValidateColumnBalance(bool showStatus, OperationOptions options)
		{
			// The non-short-circuit & evaluates both sides, but only an unbalanced result with
			// showStatus tells the user.
			bool result = ColumnsAreBalanced();
            if (!result & showStatus)
			{
                IDUtilities.TellUserColsAreNotBalanced(Document, page, options);
			}
			return result;
		}
		
        /// <summary>
        /// Asks the gatherer for header and footer strings built from the body frames, then
        /// overrides them on the first page of documents without top headers.
        /// </summary>
        protected override void PageHeaderFooterStrings(out string headerString, out string footerString, OperationOptions options)
        {
            headerString = paDocument.Gatherer.CalculateHeaderFooterDataForFrames(
                true, page, bodyFrames, null, DocumentPreferences, options);
            footerString = paDocument.Gatherer.CalculateHeaderFooterDataForFrames(
                false, page, bodyFrames, null, DocumentPreferences, options);
            // First-page rules: special page numbering puts a centered page number in the header;
            // otherwise NoHeaders clears the header. Any setting except NormalHeaders clears the
            // footer, so special numbering with NoHeaders keeps the centered number but loses the
            // footer.
            if (page.Id == Document.Pages.IDFirst().Id && !DocumentPreferences.TopHeaders)        // First page of document
            {
                if (DocumentPreferences.NeedSpecialFirstPageFooterPageNumbers)
                {
                    headerString = paDocument.Gatherer.CalculateCenteredPageNumberForFrames(page.Name);
                }
                else if (paDocument.Preferences.FirstPageHeaders == FirstPageHeadersOptions.NoHeaders)
                {
                    headerString = "";
                }

                if (paDocument.Preferences.FirstPageHeaders != FirstPageHeadersOptions.NormalHeaders)
                {
                    footerString = "";
                }
            }
        }

        public override bool ValidateHeaderFooter(out LocalizedString details, OperationOptions options)
		{
			// A header or footer can't be validated if there is none.
            if (headerFrame == null || footerFrame == null)
            {
                // Both message forms start with a space, and false is returned without checking
                // any mapping.
                details = new LocalizedString(
                            " " + string.Format("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
                            " " + string.Format(Localizer.Str("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name));
                return false;
            }
			
            string headerString;
			string footerString;
            PageHeaderFooterStrings(out headerString, out footerString, options);

            // Both checks write the same out variable, and && skips the footer when the header
            // fails. details therefore describes whichever check ran last.
            return IDUtilities.CheckMappedHeaderFooter(page, headerFrame, Job, headerString, true, out details) &&
			       IDUtilities.CheckMappedHeaderFooter(page, footerFrame, Job, footerString, false, out details);
			
		}
		#endregion



        #region Images

        /// <summary>
        /// Checks both ways between the figure fields in this page's text and the images placed on
        /// it, stopping at the first unresolved problem. Without showStatus, any referenced
        /// illustration not on the page fails at once. Unreferenced images fail only when the user
        /// is asked and declines.
        /// </summary>
        private bool ValidateImages(bool showStatus, OperationOptions options)
		{
			object image;
			bool result = true;
		    // The figure field table is rebuilt on every call, so the second loop sees the
		    // references as they stand now.
		    figFields = GatherFigFieldsInIntroAndBodyFrames();

			foreach (IllustrationInfo thisIllustrationInfo in figFields.Values)
			{
				if (!ImageExistsOnPage(thisIllustrationInfo.FullLinkID))
				{
					object imageGroup = ImageInDocument(thisIllustrationInfo.FullLinkID);

					// The found object's parent becomes the image, and the image's parent is
					// expected to be the illustration group.
					image = imageGroup != null? IDO.Parent(imageGroup) : null;
					result = false;
					if (showStatus)
					{
						// When the illustration exists elsewhere in a group, the user is asked
						// about it; a null group is reported as a missing illustration instead.
						Group grp = image == null? null : IDO.Parent(image) as Group;
                        if (grp != null)
                        { 
							string details        = string.Format(Localizer.Str("Page \"{0}\" has a tag for illustration file \"{1}\" whose caption says \"{2}\". This illustration is currently located on page \"{3}\". Is this OK?"),
                                                                page.Name, thisIllustrationInfo.ParatextFileName, thisIllustrationInfo.Caption + " " + thisIllustrationInfo.Reference + ")", grp.ParentPage.Name);
							string detailsNonLoc  = string.Format("Page \"{0}\" has a tag for illustration file \"{1}\" whose caption says \"{2}\". This illustration is currently located on page \"{3}\". Is this OK?",
                                                                page.Name, thisIllustrationInfo.ParatextFileName, thisIllustrationInfo.Caption + " " + thisIllustrationInfo.Reference + ")", grp.ParentPage.Name);
							string errorMessage   = Localizer.Str("Illustration may be wrongly placed!");

							bool problemIsFixed;
							problemIsFixed = AskUserAboutIllustration(detailsNonLoc, details, errorMessage,
												false, image, page.DocumentOffset, grp.ParentPage.DocumentOffset, options);
							// Only a fix confirmed through AskUserAboutIllustration clears the
							// failure; a logged missing illustration leaves result false.
							if (problemIsFixed)
							{
								result = true;
							}
						}
						else
						{
							string details    = string.Format(Localizer.Str("Missing illustration (\"{0}\") on page {1}."), thisIllustrationInfo.ParatextFileName, page.Name);
							string detailsNL  = string.Format("Missing illustration (\"{0}\") on page {1}.", thisIllustrationInfo.ParatextFileName, page.Name);

							LogError(detailsNL, details, Localizer.Str("Publishing Assistant"), options);
						}
					}
					if (!result)
					{
						return false;
					}
				}
			}
			// Illustrations on this page that are not referenced on it
            foreach (object image2 in images)
            {
                // An image counts as referenced when its label is a key in the figure field table.
                // result carries over from the first loop as true, so without showStatus an
                // unreferenced image never fails.
                if (!figFields.ContainsKey(IDO.Label(image2)))
				{
                    if (showStatus)
                    {
                        image = IDO.Parent(image2);
                        Group grp = (Group)IDO.Parent(image);
                        string details = string.Format(Localizer.Str("There is an illustration on page \"{0}\" whose caption says \"{1}\". This illustration is not referenced in the text on this page and is probably referenced on the next page. Is this OK?"),
                            page.Name, grp.TextFrames.IDFirst().IDContents());
                        string detailsNonLoc = string.Format("There is an illustration on page \"{0}\" whose caption says \"{1}\". This illustration is not referenced in the text on this page and is probably referenced on the next page. Is this OK?",
                            page.Name, grp.TextFrames.IDFirst().IDContents());
                        string errorMessage = Localizer.Str("Illustration may be wrongly placed!");
                        result = AskUserAboutIllustration(detailsNonLoc, details, errorMessage, false, image, page.DocumentOffset + 1, page.DocumentOffset, options);
                    }
				}
                if (!result)
                {
                    return false;
                }
			}
			return true;
		}

        /// <summary>
        /// Builds the vertical rule segments between the two body columns. Single-column documents,
        /// documents without column gutter rules and pages with no visible body text get an empty
        /// list. Segments are split around illustrations that cross the gutter, and any segment
        /// shorter than BodyLeading is dropped.
        /// </summary>
        protected override List<double[]> CalculateGutterRules()
        {
            double? col2Top = null;
            double col1Bottom = 0;
            double col2Bottom = 0;
            List<double[]> rules = new List<double[]>();

            if (DocumentPreferences.NumberOfColumns == 1 || !DocumentPreferences.ColumnGutterRule)
            {
                return rules;
            }
            if (!BodyFrames.Any(textFrame => TextIsVisible(textFrame.Characters)))
            {
                return rules;
            }

            for (int col = 0; col <= 1; col++)
            {
                // Column one supplies only its last baseline; column two supplies its first
                // visible baseline and its last baseline. A column with no lines leaves its values
                // at their defaults.
                if (bodyFrames[col].Lines.Count > 0)
                {
                    if (col == 0)
                    {
                        col1Bottom = GetBaseline(bodyFrames[col].GetLastLineInTf());
                    }
                    else
                    {
                        // If column two has no visible line, GetFirstLine returns null and
                        // GetBaseline gives 0, so col2Top is still set.
                        col2Top = GetBaseline(GetFirstLine(bodyFrames[col]));
                        col2Bottom = GetBaseline(bodyFrames[col].GetLastLineInTf());
                    }
                }
            }
            // When column two has lines and ends before column one, its smaller last baseline
            // replaces col1Bottom, so rules are cut at the shorter column.
            if (col2Top != null && col2Bottom < col1Bottom)
            {
                col1Bottom = col2Bottom;
            }

            rules = CalculateGutterRuleHorizontal(-1);
            // The first rule from the base calculation defines the gutter area, so at least one
            // rule is required here.
            double[] firstRule = rules.First();
            double[] ruleArea = new double[4];
            // Indices 0 and 2 are converted to picas and widened by 1/48 pica (a quarter point) on
            // each side, so illustrations that only touch the gutter still count as crossing it.
            ruleArea[2] = UnitUtilities.ConvertUnits(firstRule[2], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document) + 1.0 / 48;
            ruleArea[1] = UnitUtilities.ConvertUnits(firstRule[1], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document);
            ruleArea[3] = UnitUtilities.ConvertUnits(firstRule[3], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document);
            ruleArea[0] = UnitUtilities.ConvertUnits(firstRule[0], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document) - 1.0 / 48;

            if (images.Any())
            {
                // Images are sorted by index 0 of their bounds before the rules are split, so the
                // illustrations are processed in that order.
                SortFigsVertically();
                foreach (object image in images)
                {
                    Group illustration = (Group)IDO.Parent(IDO.Parent(image));
                    double[] illustrationGb = illustration.IDGeometricBounds();
                    double[] illustrationArea = new double[4];
                    illustrationArea[2] = UnitUtilities.ConvertUnits(illustrationGb[2], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document);
                    illustrationArea[1] = UnitUtilities.ConvertUnits(illustrationGb[1], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document);
                    illustrationArea[3] = UnitUtilities.ConvertUnits(illustrationGb[3], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document);
                    illustrationArea[0] = UnitUtilities.ConvertUnits(illustrationGb[0], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document);
                    if (GeometryUtilities.GbIntersection(ruleArea, illustrationArea) != null)
                    {
                        CalculateRulesForIllustration(illustration, rules);
                    }
                }
            }

            // Without the GutterRuleOffsets breaking change, DescenderHeight is subtracted as
            // well. For example, col1Bottom 40, bottom offset 0.5 and descender 0.2 give a start
            // of 39.5 with the change and 39.3 without it.
            double ruleStart = col1Bottom - DocumentPreferences.ColumnGutterRuleBottomOffset;
            if (!breakingChanges[BreakingChangesEnum.GutterRuleOffsets])
            {
                ruleStart = col1Bottom - DocumentPreferences.DescenderHeight - DocumentPreferences.ColumnGutterRuleBottomOffset;
            }
            // Iterating over an array copy lets short rules be removed from the list during the
            // loop.
            foreach (double[] rule in rules.ToArray())
            {
                if (rule[1] < ruleStart)
                {
                    rule[1] = ruleStart;
                }
                if (rule[3] - rule[1] < DocumentPreferences.BodyLeading)
                {
                    rules.Remove(rule);
                }
            }
            return rules;
        }

        /// <summary>
        /// Sorts images by index 0 of their bounds, smallest first. After each swap it moves the
        /// lower item up one place and restarts. For example, values 30, 10, 20 become 10, 30, 20
        /// and then 10, 20, 30.
        /// </summary>
        private void SortFigsVertically()
        {
            if (images.Count < 2)
            {
                return;
            }
            bool swapped;
            do
            {
                swapped = false;
                for (int index = 0; index <= images.Count - 2; index++)
                {
                    object upper = images[index];
                    object lower = images[index + 1];
                    if (IDO.GeometricBounds(lower)[0] < IDO.GeometricBounds(upper)[0])
                    {
                        images.RemoveAt(index + 1);
                        images.Insert(index, lower);
                        swapped = true;
                        break;
                    }
                }
            } while (swapped);
        }

        /// <summary>
        /// Splits each rule around one illustration, including its text wrap offsets. The original
        /// rule is moved to start past the illustration and dropped if it is then shorter than
        /// BodyLeading. A copy ending before the illustration is added only if it is longer than
        /// BodyLeading.
        /// </summary>
        private void CalculateRulesForIllustration(object illustration, List<double[]> gutterRules)
        {
            double[] illustrationGb = IDO.GeometricBounds(illustration);
            // Iterating over a snapshot lets rules be removed and copies be added without
            // reprocessing the copies for this illustration.
            foreach (double[] rule in gutterRules.ToList())
            {
                double[] ruleCopy = (double[])rule.Clone();
                rule[1] = illustrationGb[3] - IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(illustration).TextWrapOffset)[3];
                if (rule[3] - rule[1] < DocumentPreferences.BodyLeading)
                {
                    gutterRules.Remove(rule);
                }
                ruleCopy[3] = IDO.GeometricBounds(illustration)[1] - IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(illustration).TextWrapOffset)[1];
                if (ruleCopy[3] - ruleCopy[1] > DocumentPreferences.BodyLeading)
                {
                    gutterRules.Add(ruleCopy);
                }
            }
        }

		/// <summary>
		/// Sets colBottom to the object that ends this column: its last line, or an illustration in
		/// the column that starts within one BodyLeading of the current end and ends below it. If
		/// the column has no lines and no illustration qualifies, colBottom keeps the value passed
		/// in.
		/// </summary>
		private void DetermineColDepth(IDTextFrame col, ref object colBottom)
		{
			Line line = null;

            if (col.Lines.Count > 0)
            {
                line = col.GetLastLineInTf();
                colBottom = line;
            }
            double result;
            if (line == null)
                result = col.IDGeometricBound(0);
            else
                result = GetBaseline(colBottom);

            bool isGutterRule = false;
            double col1BottomAsDouble = result;     //Store the original values of col1bottom in terms of a double and an object
            object originalColBottom = colBottom;        //so we can check to see if there is a vertically larger illustration in the gutter column
            if (page.Groups.Count > 0)
            {
                bool didWeChangeCol1Bottom = false;
                // With two or more groups, each change triggers another pass over all groups; a
                // single group is scanned once. The loop ends because each change raises result
                // strictly, and there are finitely many groups.
                while (!didWeChangeCol1Bottom)
                {
                    didWeChangeCol1Bottom = true;
                    for (int index = 1; index <= page.Groups.Count; index++)
                    {
                        Group illustration = page.Groups.IDItem(index);
                        if (IDUtilities.IsIllustrationInColumn(illustration, col) && (GetBaseline(illustration) > result) &&
                            (result + DocumentPreferences.BodyLeading >= 
                            (illustration.IDGeometricBound(1) + IDUtilities.MyTextWrapOffset(illustration.TextWrapPreferences.TextWrapOffset)[1])))
                        {
                            colBottom = illustration;
                            result = GetBaseline(illustration);
                            didWeChangeCol1Bottom = (page.Groups.Count < 2);
                            // If the original last baseline lay inside the illustration's span,
                            // the illustration is treated as sitting in the gutter column and is
                            // not taken as this column's bottom.
                            if (col1BottomAsDouble > illustration.IDGeometricBound(1) && col1BottomAsDouble < result)
                            {
                                isGutterRule = true; 
                                //If the original background was in the middle of the illustration then the illustration must be in the gutter column
                                //PA-861
                            }
                        }
                    }
                }
            }
            if (isGutterRule)       //If we found out that the larger illustrartion was in the gutteer column
            {
                colBottom = originalColBottom;  //Set the column bottom back to the original value
            }
        }

        /// <summary>
        /// For each textframe and illustration, determine at what point the lines in the column are not overlapping the illustration.
        /// Set the col2Bottom to the Baseline of the line just above and closest to that point. Do the same for col1Bottom.
        /// </summary>
        private void DetermineColDepths(ref object col1Bottom, ref object col2Bottom)
        {
            DetermineColDepth(bodyFrames.First(), ref col1Bottom);
            if (DocumentPreferences.NumberOfColumns == 1)
            {
                // A single-column page has no second column, so both ends refer to the same
                // object.
                col2Bottom = col1Bottom;
                return;
            }
            DetermineColDepth(bodyFrames[1], ref col2Bottom);
        }

        /// <summary>
        /// Returns the first line of the frame that has visible characters, skipping lines of
        /// hidden text; returns null if none is found.
        /// </summary>
        private Line GetFirstLine(IDTextFrame tf)
        {
            foreach (Line line in tf.Lines.IDToList())
            {
                if (TextIsVisible(line.Characters))
                    return line;
            }
            return null;
        }

        /// <summary>
        /// Refills the note frame with every referenced note and sizes it, collapsing it first
        /// unless noResize is set. A placement failure is passed on through the cancellation flag
        /// and check; whenever the method returns, it returns true.
        /// </summary>
        private bool FillAndSizeNoteFrame(bool noResize = false)
        {
            if (!noResize)
                ResizeNoteFrame(0);
            if (!PlaceNotes(false))
            {
                CancelUtilities.ProgressCancel = true;
                CancelUtilities.CheckCancel();
            }
            SetMaxNoteFrameHeight();
            return true;
        }

		/// <summary>
		/// Switches the note frame between the yellow error fill and the "None" swatch. The current
		/// fill name is checked first, so an unchanged frame is not rewritten.
		/// </summary>
		private void SetNoteFrameErrorStatus(bool showError)
		{
			if (showError)
			{
				if (m_NoteFrame.IDFillColorName() != colorYellow.Name)
				{
					m_NoteFrame.FillColor = colorYellow;
				}
			}
			else
			{
				if (m_NoteFrame.IDFillColorName() != "None")
				{
					m_NoteFrame.FillColor = Document.Swatches["None"];
				}
			}
		}

        /// <summary>
        /// A page is empty only when every body frame is empty and no images were collected.
        /// </summary>
        public bool PageIsEmpty()
        {
            for (int i = 0; i <= bodyFrames.Count - 1; i++)
            {
                if (!bodyFrames[i].TextFrameIsEmpty())
                {
                    return false;
                }
            }
            return !images.Any();
        }

        /// <summary>
        /// Sizes the note frame to its content and moves it to its rest position. Its text wrap and
        /// the illustration styles are removed during the fit so they cannot distort it, and both
        /// are restored afterward from the "NoteFrame" and illustration object styles. The
        /// noteFrame parameter is not used; the method always works on m_NoteFrame.
        /// </summary>
        public override void SetMaxNoteFrameHeight(IDTextFrame noteFrame = null)
        {
            IDUtilities.MySetTextWrapType(m_NoteFrame, "idNone");
            Group illustration;
            foreach (object image in images)
            {
                illustration = (Group)IDO.Parent(IDO.Parent(image));
                RemoveObjectStylesFromIllustration(illustration);
            }

            // Index 3 is reset from the page bounds and right margin before fitting, so the fit
            // starts from a fixed extent rather than the frame's previous size.
            m_NoteFrame.GeometricBounds = new object[] {
                m_NoteFrame.IDGeometricBound(0),
                m_NoteFrame.IDGeometricBound(1),
                m_NoteFrame.IDGeometricBound(2),
                page.IDBound(3) - page.IDBound(1) - page.MarginPreferences.IDRight()
            };
            SetNoteFrameInsets();
            // Insets are set before the no-break fix, which estimates capacity from the frame's
            // current size.
            FixPotentialNoBreakProblemInNoteframe();

            // An empty frame is collapsed, a two-column page-wide frame uses FitNoteFrame's
            // search, and any other frame is fitted to its content three times.
            if (m_NoteFrame.ParentStory.IDContents().Length == 0)
            {
                ResizeNoteFrame(0);
            }
            else if (DocumentPreferences.NoteFrameStyle == NoteFrameStylesEnum.Nf2ColPageWide)
            {
                FitNoteFrame();
            }
            else
            {
                m_NoteFrame.Fit(idFitOptions.idFrameToContent);
                m_NoteFrame.Fit(idFitOptions.idFrameToContent);
                m_NoteFrame.Fit(idFitOptions.idFrameToContent);
            }
            if (m_NoteFrame.IDContents().Length != 0)
            {
                LimitFrameToPage(m_NoteFrame);
            }
            IDUtilities.ApplyObjectStyleToObject(Document, m_NoteFrame, m_NoteFrame.AppliedObjectStyle, false, false);

            foreach (object image in images)
            {
                illustration = (Group)IDO.Parent(IDO.Parent(image));
                ApplyObjectStylesForIllustration(illustration, null);
                IDUtilities.MySetTextWrapType(illustration, "idBoundingBoxTextWrap");
            }
            PositionNoteFrameAtBottom();
            IDUtilities.MySetTextWrapType(m_NoteFrame, IDUtilities.MyGetTextWrapType(Document.ObjectStyles.IDItem("NoteFrame")));
            m_NoteFrame.TextWrapPreferences.TextWrapOffset = Document.ObjectStyles.IDItem("NoteFrame").TextWrapPreferences.TextWrapOffset;
        }

        /// <summary>
        /// Walks the text style ranges from the one after this frame's last range to the story's
        /// end. In each range whose end is not in overflow, it turns semicolon plus no-break space
        /// into "; " and clears NoBreak. Returns true if the frame then holds more lines than
        /// before.
        /// </summary>
        private static bool FixLineCausingNoBreakProblem(IDTextFrame tf)
        {
            Regex noBreakSemicolon = new Regex(@";\u00a0");
            int originalLineCount = tf.Lines.Count;
            TextStyleRanges ranges = tf.ParentStory.TextStyleRanges;
            TextStyleRange range = ranges.IDNext(tf.TextStyleRanges.IDLast());
            while (range != null)
            {
                if (!IDUtilities.InOverflow(range.InsertionPoints.IDLast()))
                {
                    range.Contents = noBreakSemicolon.Replace(range.IDContents(), "; ");
                    if (range.NoBreak)
                    {
                        range.NoBreak = false;
                    }
                }
                // Stops after the story's last range, which ends the loop even if IDNext would go
                // past it.
                if (range.Index == ranges.IDLast().Index)
                {
                    break;
                }
                range = ranges.IDNext(range);
            }
            return tf.Lines.Count > originalLineCount;
        }

        /// <summary>
        /// Splits the note frame's story into notes at each HiddenNote metadata marker, taking the
        /// marker's data as the note id. Each note's text runs from its marker to the next marker,
        /// and the last note runs to the story's end. For example, markers at a, b and c give texts
        /// a–b, b–c and c–end. The markers are read from m_NoteFrame while the text comes from tf,
        /// so callers pass the note frame.
        /// </summary>
        private List<NoteFrameNote> GatherNotesInNoteFrame(IDTextFrame tf)
        {
            List<TextMetadata> noteMetadata = TextMetadataUtilities.ExtractTextMetadata(m_NoteFrame.ParentStory, "HiddenNote", breakingChanges);
            List<NoteFrameNote> notes = new List<NoteFrameNote>();
            for (int index = 0; index <= noteMetadata.Count - 1; index++)
            {
                NoteFrameNote note = new NoteFrameNote();
                TextMetadata metadata = noteMetadata[index];
                note.NoteID = metadata.Data;
                InsertionPoint noteEnd;
                if (index == noteMetadata.Count - 1)
                {
                    noteEnd = tf.ParentStory.InsertionPoints.IDLast();
                }
                else
                {
                    noteEnd = noteMetadata[index + 1].StartOffset;
                }
                note.NoteText = tf.ParentStory.Texts.IDItemByRange(noteMetadata[index].StartOffset, noteEnd).First();
                notes.Add(note);
            }
            return notes;
        }

        /// <summary>
        /// Moves the note frame's index 1 to the margin for this page side, less 3 points when the
        /// frame is empty or 0.1 pica otherwise. The extent between indices 1 and 3 is kept; for
        /// example, an extent of 5 stays 5 after the move.
        /// </summary>
        private void PositionNoteFrameAtBottom()
        {
            double[] gb = m_NoteFrame.IDGeometricBounds();
            if ((int)page.Side == (int)idPageSideOptions.idRightHand)
            {
                gb[1] = page.MarginPreferences.IDLeft();
            }
            else
            {
                gb[1] = page.MarginPreferences.IDRight();
            }
            if (string.IsNullOrWhiteSpace(m_NoteFrame.ParentStory.IDContents()))
            {
                gb[1] = gb[1] - UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, Document);
            }
            else
            {
                gb[1] = gb[1] - UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document);
            }
            gb[3] = gb[1] + (m_NoteFrame.IDGeometricBound(3) - m_NoteFrame.IDGeometricBound(1));
            m_NoteFrame.GeometricBounds = gb;
        }

        /// <summary>
        /// Sets the note frame's extent along indices 1 to 3 to numLines × NoteLeading. For 0, it
        /// instead zeroes the insets and any bounding-box wrap offsets and leaves a 3-point sliver,
        /// so the frame takes no space from the body.
        /// </summary>
        private void ResizeNoteFrame(int numLines)
        {
            double[] gb = m_NoteFrame.IDGeometricBounds();
            if (numLines == 0)
            {
                if (IDUtilities.MyGetTextWrapType(m_NoteFrame) == IDUtilities.MyTextWrapTypes("idBoundingBoxTextWrap"))
                {
                    double[] offsets = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset);
                    // The zeroed offset array keeps the length the reader returned: 2 when it
                    // returned one value, otherwise 4.
                    if (offsets.Length == 1)
                    {
                        offsets = new double[2];
                    }
                    else
                    {
                        offsets = new double[4];
                    }
                    m_NoteFrame.TextWrapPreferences.TextWrapOffset = offsets;
                }
                m_NoteFrame.TextFramePreferences.InsetSpacing = new object[] { "0", "0", "0", "0" };
                gb[3] = gb[1] + UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1, Document);
            }
            else
            {
                gb[3] = gb[1] + numLines * DocumentPreferences.NoteLeading;
            }
            m_NoteFrame.GeometricBounds = gb;
        }

        private double LastPossibleBaselineAboveLocation(double location)
        {
            double[] gb = bodyFrames[0].IDGeometricBounds();
            int lineCount = Convert.ToInt32(Math.Truncate((gb[3] - location) / DocumentPreferences.BodyLeading));
            return gb[3] - lineCount * DocumentPreferences.BodyLeading;
        }

        private void AddAPageIfMissingCallerIsPastEndOfDoc(NoteInfo note, OperationOptions options)
        {
            // When the caller has flowed past the last frame, a page is added so it gets a parent
            // frame. The page then settles so the layout places it.
            if (note.NoteText.StartOffset.MyParentTextFrame() == null)
            {
                // Only the document's last page needs a new page; for other pages the text can
                // flow to the following page already, so the page is just activated and left to
                // settle.
                if (page.Id == Document.Pages.IDLast().Id)
                {
                    parentBBVDocument.AddPage(options, bodyFrames.Last());
                }
                IDUtilities.MySetActivePage(page);
                WaitForPageToSettle();
            }
        }

        private bool NoteCallerOnPage(NoteInfo note)
        {
            // A caller still in overflow is on no page.
            return !note.NoteText.StartOffset.InOverflow() && note.NoteText.StartOffset.MyParentPage().Id == page.Id;
        }

        /// <summary>
        /// The notes are removed from last to first.
        /// </summary>
        /// <returns>the removed note whose caller came onto this page, or null</returns>
        private NoteInfo RemoveNotesFromNoteFrameUntilLastCallerOnPage(OperationOptions options)
        {
            // Works from the last referenced note back. If the note's caller is already on the
            // page, nothing needs pushing and null is returned. Otherwise the note is removed, and
            // if freeing that space brings its caller onto the page, that note is returned.
            foreach (NoteInfo note in m_NotesReferencedInBodyFrames.ListReverse())
            {
                CancelUtilities.CheckCancel();
                WaitForPageToSettle();
                AddAPageIfMissingCallerIsPastEndOfDoc(note, options);
                if (NoteCallerOnPage(note))
                    break;

                NoteFrameNote call = GatherNotesInNoteFrame(m_NoteFrame).FirstOrDefault(x => x.NoteID == note.NoteID);
                RemoveNoteFromNoteFrame(call);
                // With one or no referenced notes, any removal leaves nothing, so the story is
                // cleared outright.
                if (m_NotesReferencedInBodyFrames.Count <= 1)
                {
                    m_NoteFrame.ParentStory.Contents = "";
                }
                if (m_NoteFrame.IDContents().Length == 0)
                {
                    ResizeNoteFrame(0);
                }
                else if (DocumentPreferences.NoteFrameStyle == NoteFrameStylesEnum.Nf2ColPageWide)
                {
                    FitNoteFrame();
                }
                else
                {
                    m_NoteFrame.Fit(idFitOptions.idFrameToContent);
                }
                // After resizing, the frame is moved to its rest position and kept on the page,
                // and the page settles, so the caller test below sees the new layout.
                PositionNoteFrameAtBottom();
                LimitFrameToPage(m_NoteFrame);
                WaitForPageToSettle();
                if (NoteCallerOnPage(note))
                {
                    return note;
                }
            }
            return null;
        }

		private void RemoveNoteFromNoteFrame(NoteFrameNote note)
		{
            // Keeps the referenced notes before the first one with the given id and rebuilds the
            // frame from them. Removing f2 from f1, f2, f3 therefore leaves only f1. This equals
            // removing one note because callers work from the last note back.
            List<NoteInfo> validCallers = m_NotesReferencedInBodyFrames.TakeWhile(x => x.NoteID != note.NoteID).ToList();
            
            CreateAndPlaceNotes(validCallers);
		}

        private void CreateAndPlaceNotes(List<NoteInfo> noteList)
        {
            // The notes are written to a temporary tagged-text file and placed into the cleared
            // story. The file is deleted in finally, even if placing fails.
            string placeFile = CreateNotePlaceFile(noteList, DocumentPreferences, DGCols.DGPrimary, ref m_ExternalNotes);

            m_NoteFrame.ParentStory.Contents = "";
            try
            {
                m_NoteFrame.MyTextFramePlace(placeFile);
            }
            catch (COMException e)
            {
                // A COMException whose ErrorCode is 2 is swallowed and any other is rethrown; in
                // both cases the file is deleted in finally.
                if (e.ErrorCode != 2)
                    throw;
            }
            finally
            {
                File.Delete(placeFile);
            }
        }

        /// <summary>
        /// Expands paragraphs step by step until the caller at notePoint lands on another page. If
        /// expansion runs out first, it tries enlarging the note frame's wrap instead. Paragraphs
        /// whose changes did not succeed go back to their initial values at the end. The do-while
        /// expands at least once, even if the caller has already left the page.
        /// </summary>
        private void ExpandParasUntilCallerPushed(InsertionPoint notePoint, bool onlyAppendedParas, out bool pageNeverChanged)
        {
            PageParas pp = new PageParas(page, AdjustmentProps, onlyAppendedParas, DocumentPreferences, breakingChanges);
            pageNeverChanged = true;
            bool expandFailed = false;
            do
            {
                CancelUtilities.CheckCancel();
                if (!pp.Expand(false, 90, false))
                {
                    expandFailed = true;
                    break;
                }
                pageNeverChanged = false;
            } while (IDUtilities.MyParentPage(notePoint).Id == page.Id);

            if (expandFailed)
            {
                CancelUtilities.CheckCancel();
                if (TryEnlargingNoteFrameToPushCaller(notePoint))
                {
                    pageNeverChanged = false;
                }
            }
            pp.ResetUnsuccessfulToInitialValues();
        }

        /// <summary>
        /// Makes at most two attempts, each lowering wrap offset index 3 by one BodyLeading and
        /// letting the page settle. With leading 12 and an offset of 0, it tries -12 and then -24.
        /// If the caller is still on the page, index 3 goes back to 0 and the other indices keep
        /// their last values.
        /// </summary>
        private bool TryEnlargingNoteFrameToPushCaller(InsertionPoint notePoint)
        {
            double[] offsets = null;
            bool callerPushed = false;
            double originalOffset = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)[3];
            for (int attempt = 1; attempt <= 2; attempt++)
            {
                offsets = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset);
                offsets[3] = offsets[3] - DocumentPreferences.BodyLeading;
                m_NoteFrame.TextWrapPreferences.TextWrapOffset = offsets;
                WaitForPageToSettle();
                if (IDUtilities.MyParentPage(notePoint).Id != page.Id)
                {
                    callerPushed = true;
                    break;
                }
            }
            if (!callerPushed)
            {
                offsets[3] = originalOffset;
                m_NoteFrame.TextWrapPreferences.TextWrapOffset = offsets;
            }
            return callerPushed;
        }

        /// <summary>
        /// Accepts the current size only if the frame does not overflow and its line count matches
        /// the lines its height allows. For two columns with height 50, leading 10 and a rule, the
        /// expected count is 5×2+1 = 11, and 10 is also accepted. For one column, the rule
        /// paragraph's height comes off first: with a height of 50 and a rule height of 8,
        /// floor(4.2)+1 gives exactly 5 lines.
        /// </summary>
        private bool NoteFrameFitIsOK()
        {
            if (m_NoteFrame.Overflows)
            {
                return false;
            }
            int expectedLines;
            int ruleLines = DocumentPreferences.NoteRule ? 1 : 0;
            double frameHeight = m_NoteFrame.IDGeometricBound(3) - m_NoteFrame.IDGeometricBound(1) - m_NoteFrame.TextFramePreferences.IDInsetSpacing()[1];
            if (m_NoteFrame.TextFramePreferences.TextColumnCount != 1)
            {
                expectedLines = (int)Math.Truncate(frameHeight / DocumentPreferences.NoteLeading) * m_NoteFrame.TextFramePreferences.TextColumnCount + ruleLines;
                return m_NoteFrame.Lines.Count == expectedLines || m_NoteFrame.Lines.Count == expectedLines - 1;
            }
            ParagraphStyle ruleStyle = Document.ParagraphStyles.IDItem("note frame rule");
            double ruleHeight;
            if (ruleLines == 1)
            {
                ruleHeight = ruleStyle.IDSpaceBefore() + ruleStyle.IDSpaceAfter() + ruleStyle.IDActualLeading();
            }
            else
            {
                ruleHeight = 0;
            }
            expectedLines = (int)Math.Truncate((frameHeight - ruleHeight) / DocumentPreferences.NoteLeading) + ruleLines;
            return m_NoteFrame.Lines.Count == expectedLines;
        }

        private void FitNoteFrame()
        {
            // A frame that already fits is left alone, which avoids the repeated resize and settle
            // cycles below.
            if (NoteFrameFitIsOK())
            {
                return;
            }
            double[] gb = m_NoteFrame.IDGeometricBounds();
            // The frame is shrunk until it overflows, then grown by note leadings until it fits,
            // then trimmed one point at a time and given back the last point. This lands on the
            // smallest height that does not overflow. The first loop halves the height on each
            // step.
            while (!m_NoteFrame.Overflows)
            {
                // Each step halves the extent between indices 1 and 3; for example, 40 becomes 20
                // and then 10.
                gb[3] = gb[3] - (gb[3] - gb[1]) / 2;
                m_NoteFrame.GeometricBounds = gb;
                WaitForPageToSettle();
            }
            while (m_NoteFrame.Overflows)
            {
                gb[3] = gb[3] + DocumentPreferences.NoteLeading;
                m_NoteFrame.GeometricBounds = gb;
                WaitForPageToSettle();
            }
            while (!m_NoteFrame.Overflows)
            {
                gb[3] = gb[3] - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1, Document);
                m_NoteFrame.GeometricBounds = gb;
                WaitForPageToSettle();
            }
            gb[3] = gb[3] + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1, Document);
            m_NoteFrame.GeometricBounds = gb;
            WaitForPageToSettle();
        }

        /// <summary>
        /// Sets only the bottom inset so the last line's descent fits. Frames whose object style
        /// sets general options keep the style's insets, and frames with no lines are left alone.
        /// </summary>
        private void SetNoteFrameInsets()
        {
            if (m_NoteFrame.AppliedObjectStyle.EnableTextFrameGeneralOptions)
            {
                return;
            }
            if (m_NoteFrame.Lines.Count == 0)
            {
                return;
            }
            // With vertical justification or a blank story, all insets are zero.
            if (DocumentPreferences.VerticalJustify || string.IsNullOrWhiteSpace(m_NoteFrame.ParentStory.IDContents()))
            {
                m_NoteFrame.TextFramePreferences.InsetSpacing = new object[] { "0", "0", "0", "0" };
                return;
            }
            double descent = m_NoteFrame.ParentStory.Characters.IDLast().IDDescent();
            double ascent = m_NoteFrame.ParentStory.Characters.IDLast().IDAscent();
            // The bottom inset is NoteLeading scaled by the last character's descent-to-ascent
            // ratio; for example, leading 10, descent 2 and ascent 8 give 2.5. The invariant
            // culture keeps the decimal point as '.' in every locale.
            string bottomInset = (DocumentPreferences.NoteLeading * (descent / ascent)).ToString(CultureInfo.InvariantCulture);
            m_NoteFrame.TextFramePreferences.InsetSpacing = new object[] { "0", "0", bottomInset, "0" };
        }

        private string GetNoteText(NoteInfo note)
        {
            if (m_ExternalNotes == null)
            {
                m_ExternalNotes = GetExternalNotes(StringUtilities.Left(note.NoteID, 5), DGCols.DGPrimary);
            }
            if (!m_ExternalNotes.ContainsKey(note.NoteID))
            {
                string details = string.Format("No text could be found for note id \"{0}\" on page \"{1}\". You could try (1) creating this document again or (2) looking at the HiddenNote conditional text on this page.",
                    note.NoteID.Substring(6), page.Name);
                string detailsLoc = string.Format(Localizer.Str("No text could be found for note id \"{0}\" on page \"{1}\". You could try (1) creating this document again or (2) looking at the HiddenNote conditional text on this page."),
                    note.NoteID.Substring(6), page.Name);
                throw new InvalidPADataException(details, detailsLoc);
            }
            return m_ExternalNotes[note.NoteID].Replace("\\<ParaStyle:fp\\>", "\r\n\\<ParaStyle:fp\\>");
        }

        private static void ConvertNoteLine(string line, Dictionary<string, string> notes)
        {
            Regex noteRegex = new Regex("<CharStyle:noteId>(.*?)<CharStyle:>(.*)$", RegexOptions.None);
            Regex tagRegex = new Regex(@"<(c|p)[A-Z]\w*?:[^>]*>", RegexOptions.Compiled);
            while (true)
            {
                int start = line.IndexOf("<charstyle:noteid", StringComparison.OrdinalIgnoreCase);
                if (start == -1)
                {
                    break;
                }
                int next = line.IndexOf("<charstyle:noteid", start + 1, StringComparison.OrdinalIgnoreCase);
                string noteLine;
                if (next == -1)
                {
                    noteLine = line.Substring(start);
                    line = "";
                }
                else
                {
                    noteLine = line.Substring(start, next - start);
                    line = line.Substring(next);
                }
                MatchCollection matches = noteRegex.Matches(noteLine);
                string noteId = matches[0].Groups[1].Value;
                noteId = tagRegex.Replace(noteId, "");
                string noteText = matches[0].Groups[2].Value;
                noteText = tagRegex.Replace(noteText, "");
                notes.Add(noteId, noteId + "|" + TaggedTextUtilities.AddEscapeChars(noteText));
            }
        }

        /// <summary>
        /// Shrinks paragraphs until more footnotes and cross references sit on the page than at the
        /// start, meaning a caller was pulled back. Returns true when that happens. When shrinking
        /// fails, it returns whether the count still grew, and marks the last paragraph as
        /// successful if it did.
        /// </summary>
        private bool TryPullingACallerBack(ref PageParas pp)
		{
			SpannedPara sp = null;

			bool result;
			List<NoteInfo> origNotes = GatherNotesOnPage(new[] { "f", "x" });
			bool spanFirstPara = ParaContainsNotes(bodyFrames[0].Paragraphs.IDFirst());
			// The first paragraph is treated as spanning frames when its first and last lines
			// belong to frames whose first lines differ; only then is a SpannedPara created for
			// it.
			if (bodyFrames[0].Paragraphs.IDFirst().Lines.IDFirst().MyParentTextFrame().Lines.IDFirst().IDContents() !=
				bodyFrames[0].Paragraphs.IDFirst().Lines.IDLast().MyParentTextFrame().Lines.IDFirst().IDContents())
			{
				sp = new SpannedPara(pp.ParasOnPage.First(), Document, breakingChanges, DocumentPreferences, true);
			}
			List<NoteInfo> notesOnPageNow;
			do
			{
				if (!pp.Shrink(spanFirstPara, false, false))
				{
					notesOnPageNow = GatherNotesOnPage(new[] { "f", "x" });
					result = (origNotes.Count < notesOnPageNow.Count);
					if (result)
					{
                        pp.ParasOnPage.Last().SuccessHappened = true;
					}
					return result;
				}

                // pp is passed by reference, so a rebuilt PageParas replaces the caller's, and the
                // caller later resets that new object.
                if (pp.LastParaIsDiff())
                {
                    pp.ResetUnsuccessfulToInitialValues();
                    pp = new PageParas(page, AdjustmentProps, false, DocumentPreferences, breakingChanges);
                }
				// Once the spanned paragraph's previous page or column has changed, it is restored
				// and spanning is allowed for later shrinks.
				if (sp != null && !spanFirstPara && sp.PrevPgColHasChanged())
				{	//we've have tried the spanned para prior to the shrink, allow it to be spanned for testing
					sp.ResetToInitialValues();
					spanFirstPara = true;
                }

                notesOnPageNow = GatherNotesOnPage(new[] { "f", "x" });
			} while (origNotes.Count >= notesOnPageNow.Count);
			result = true;
			
			return result;
		}

		private bool ParaContainsNotes(Paragraph p)
		{
            // Empty paragraphs are rejected before the metadata scan; otherwise a paragraph
            // contains notes when it holds any HiddenNote metadata.
            if (p.IDContents().Length == 0)
                return false;

            return TextMetadataUtilities.ExtractTextMetadata(p, "HiddenNote", breakingChanges).Count > 0;
		}

		/// <summary>
		/// Shrink-first loop: refill the frame at its current size, pull a caller back, then remove
		/// notes from the end again. It repeats while a note still needs pushing and the last pull
		/// succeeded. It returns false only if refilling fails; otherwise it resets unsuccessful
		/// paragraphs and returns true.
		/// </summary>
		private bool TryShrinkingToAdjustNotes(ref NoteInfo noteToPush, OperationOptions options)
		{
			PageParas pp = new PageParas(page, AdjustmentProps, false, DocumentPreferences, breakingChanges);
			var retVal = true;

            while (noteToPush != null && retVal)
            {
				if (!FillAndSizeNoteFrame(true))
					return false;
				retVal = TryPullingACallerBack(ref pp);
                noteToPush = RemoveNotesFromNoteFrameUntilLastCallerOnPage(options);
            }
			pp.ResetUnsuccessfulToInitialValues();
            return true;
        }

        //See if we've been bitten by a "no break after semicolon (;)" option
        private void FixPotentialNoBreakProblemInNoteframe()
		{
			while (m_NoteFrame.Overflows)
			{
                double geometricHeight = m_NoteFrame.IDGeometricBound(3) - m_NoteFrame.IDGeometricBound(1);
                double firstLineStart;
                if (m_NoteFrame.Lines.Count > 0)
                {
                    firstLineStart = m_NoteFrame.Lines.IDItem(1).IDHorizontalOffset() - m_NoteFrame.IDGeometricBound(3) + m_NoteFrame.Lines.IDItem(1).IDAppliedParagraphStyle().IDSpaceAfter();
                }
                else
                {
                    firstLineStart = 0;
                }
                int numberOfNotesInNoteframe;
                if (DocumentPreferences.NoteFrameStyle == NoteFrameStylesEnum.Nf2ColPageWide)
                {
                    numberOfNotesInNoteframe = (int)Math.Truncate((geometricHeight - firstLineStart) / DocumentPreferences.NoteLeading) + 1
                                                                         + (int)Math.Truncate(geometricHeight / DocumentPreferences.NoteLeading);
                }
                else
                {
                    numberOfNotesInNoteframe = (int)Math.Truncate((geometricHeight - firstLineStart) / DocumentPreferences.NoteLeading) + 1;
                }
                if ((numberOfNotesInNoteframe <= m_NoteFrame.Lines.Count) || !FixLineCausingNoBreakProblem(m_NoteFrame))
                    break;
			}
		}

        /// <summary>
		/// Sometimes the note frame will grow past the page. Limit this from happening.
		/// </summary>
		private void LimitFrameToPage(IDTextFrame tf)
		{
			// The edge is the side margin for this page's hand, less 0.101 pica.
			double edge;
            if ((int)page.Side == (int)idPageSideOptions.idLeftHand)
            {
                edge = page.MarginPreferences.IDRight() - UnitUtilities.ConvertUnits(0.101, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document);
            }
            else
            {
                edge = page.MarginPreferences.IDLeft() - UnitUtilities.ConvertUnits(0.101, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document);
            }
	
			// The frame is reset when index 3 passes the page bound less the right margin by more
			// than 0.00001 pica, or when index 1 lies more than 0.25 pica before the edge and is
			// not within DescenderHeight of it.
			if ((tf.IDGeometricBound(3) > page.IDBound(3) - page.MarginPreferences.IDRight() && !MathUtilities.DoubleEquals(tf.IDGeometricBound(3), page.IDBound(3) - page.MarginPreferences.IDRight(), UnitUtilities.ConvertUnits(0.00001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document)))
				|| ((tf.IDGeometricBound(1) < edge - UnitUtilities.ConvertUnits(0.25, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document)) && !MathUtilities.DoubleEquals(tf.IDGeometricBound(1), edge, DocumentPreferences.DescenderHeight)))
			{
				tf.GeometricBounds = new object[] {
					page.IDBound(3) - page.MarginPreferences.IDLeft(), tf.IDGeometricBound(0),
					page.IDBound(1) + page.MarginPreferences.IDLeft() + UnitUtilities.ConvertUnits(0.101, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document),
					tf.IDGeometricBound(2)
                };
			}
        }

        private static void MakeSureNoRectangleOffsets(Group grp)
        {
            for (int index = 1; index <= grp.AllPageItems.Count; index++)
            {
                object pageItem = grp.AllPageItems.IDItem(index);
                if (IDO.AppliedObjectStyle(pageItem).Name == "ImageRectangle")
                {
                    Rectangle rect = (InDesign.Rectangle)pageItem;
                    double[] o0 = IDUtilities.MyTextWrapOffset(rect.TextWrapPreferences.TextWrapOffset);
                    if (o0[2] != 0) //the right offset is non-zero
                    {
                        o0[2] = 0;
                        rect.TextWrapPreferences.TextWrapOffset = o0;
                    }
                }
            }
        }

        private void SetImageGroupStyle(Group grp, string styName)
        {
            IDUtilities.ApplyObjectStyleToObject(Document, grp, styName);
            MakeSureNoRectangleOffsets(grp);
        }

        #endregion

        #region BBVPage Members

        /// <summary>
        /// Decides balance by comparing column ends with the note frame, within a tolerance of 1.5
        /// BodyLeading plus DescenderHeight; with leading 12 and descender 3 that is 21. Two empty
        /// columns count as balanced, and only one empty column counts as unbalanced. Otherwise the
        /// two ends must be within 0.9 BodyLeading, and the shorter column must reach the note
        /// frame's wrap edge.
        /// </summary>
        private bool ColumnsAreBalanced()
		{
            object col1Bottom = null;
            object col2Bottom = null;

            CancelUtilities.CheckCancel();
            double closeness = DocumentPreferences.BodyLeading * 1.5 + DocumentPreferences.DescenderHeight;
            object shapeToFitTo = m_NoteFrame;
            DetermineColDepths(ref col1Bottom, ref col2Bottom);

            // A single column needs no partner; its end only has to reach index 3 plus wrap offset
            // index 3 of the note frame, within the tolerance.
            if (DocumentPreferences.NumberOfColumns == 1)
                return MathUtilities.DoubleEquals(GetBaseline(col1Bottom), IDO.GeometricBounds(shapeToFitTo)[3] + IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(shapeToFitTo).TextWrapOffset)[3], closeness);
            if (col1Bottom == null && col2Bottom == null)
                return true;
            if (col1Bottom == null || col2Bottom == null)
                return false;

            if (MathUtilities.DoubleEquals(GetBaseline(col1Bottom), GetBaseline(col2Bottom), DocumentPreferences.BodyLeading * 0.9))
            {
                // Of the two ends, the one with the smaller baseline is taken as the column that
                // has not filled to the note frame.
                object unfilledCol = GetBaseline(col1Bottom) > GetBaseline(col2Bottom)? col2Bottom : col1Bottom;
                return MathUtilities.DoubleEquals(GetBaseline(unfilledCol), IDO.GeometricBounds(shapeToFitTo)[3] - IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(shapeToFitTo).TextWrapOffset)[3], closeness);
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Returns a position for a column end. For a line, it uses the first character whose
        /// character style is not "hiddenchapter" or "notetext" and does not start with 'v',
        /// compared in lower case. If no such character gives a non-zero offset, the line's own
        /// offset is used. For a group it returns index 2 of its bounds, and for anything else it
        /// records a trace and returns 0.
        /// </summary>
        private double GetBaseline(object o)
		{
            double result = 0;
            if (o is InDesign.Line)
            {
                InDesign.Line line = o as InDesign.Line;
                foreach (Character character in line.Characters.IDToList())
                {
                    string appliedCharStyleName = character.IDAppliedCharacterStyle().Name.ToLowerInvariant();
                    if (appliedCharStyleName != "hiddenchapter" && appliedCharStyleName != "notetext"
                        && appliedCharStyleName[0] != 'v')
                    {
                        result = character.IDHorizontalOffset();
                        break;
                    }
                }
                if (result == 0) //maybe they're all hidden characters
                    result = line.IDHorizontalOffset();
            }
            else if (o is InDesign.Group)
            {
                result = (o as InDesign.Group).IDGeometricBound(2);
            }
            else
            {
                PtxUtils.ErrorUtils.FirstTimeTraceFail("clsBBVPage 2226");
            }
            return result;
		}

        /// <summary>
        /// Builds the caption text as the caption plus " (reference)". Caption "A" with reference
        /// "B" gives "A (B)", and an empty caption with reference "B" gives " (B)". The text has
        /// escapes removed and passes through the FinalChanges and then the CaptionChanges table
        /// before it is placed.
        /// </summary>
        private void CreateAndPlaceCaptionFile(IDTextFrame tf, IllustrationInfo illustrationInfo)
		{
			string captionText = "";
            m_FigCaptionPlaceFile = PAGlobal.IDApp.ActiveDocument.FilePath + "\\temp.txt";
			if (illustrationInfo.Caption.Length > 0)
			{
				captionText = illustrationInfo.Caption;
			}
			if (illustrationInfo.Reference.Length > 0)
			{
				captionText = captionText + " (" + illustrationInfo.Reference + ")";
			}
			// remove escape characters
            captionText = TaggedTextUtilities.RemoveEscapeChars(captionText, true);
            captionText = ChangesTables.MapText(captionText, "FinalChanges", Job, "Caption");
            captionText = ChangesTables.MapText(captionText, "CaptionChanges", Job, "Caption");     // PA-558

			var isEmpty = captionText.Length == 0;
			if (!isEmpty)
			{
				// The file is written as UTF-16 (Encoding.Unicode) with a <UNICODE-WIN> header and
				// the caption paragraph style tag, which the tagged-text import reads.
				File.WriteAllText(m_FigCaptionPlaceFile, "<UNICODE-WIN>\r\n<ParaStyle:caption>" + captionText, System.Text.Encoding.Unicode);
				try
				{
                    tf.MyTextFramePlace(m_FigCaptionPlaceFile);
				}
                catch (COMException e)
                {
                    if (e.ErrorCode != 2)
                        throw;
                }
			    // A placed caption still gets the empty-caption style when captions are hidden, so
			    // its frame stays while the text is hidden.
			    if (DocumentPreferences.HideCaptions)
				{
                    CaptionUtilities.SetupHiddenCaptionObjectStyle(Document);
                    IDUtilities.ApplyObjectStyleToObject(Document, tf, "ImageEmptyCaption");
				}
				else
				{
                    IDUtilities.ApplyObjectStyleToObject(Document, tf, "ImageCaption");
				}
			}
			else
			{
				// An empty caption gets the U+2007 figure space, so the frame has content to fit,
				// and ImageCaptionOverflows ignores it.
				tf.Contents = "\x2007";
                CaptionUtilities.SetupEmptyCaptionObjectStyle(Document);
                IDUtilities.ApplyObjectStyleToObject(Document, tf, "ImageEmptyCaption");
                tf.Fit(idFitOptions.idFrameToContent);
			}
		}
		
		/// <summary>
		/// True when any body frame has an empty contents string yet TextFrameIsEmpty does not
		/// report it empty. BalanceColumns skips such pages.
		/// </summary>
		private bool PageIsEmptyExceptForTables()
		{
			for (int i = 0; i <= bodyFrames.Count - 1; i++)
			{
				IDTextFrame tf = bodyFrames[i];
                if (tf.IDContents().Length == 0 && !tf.TextFrameIsEmpty())
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Rebuilds the 0.5-weight rule between the note columns. It runs only for two-column notes
		/// with NoteGutterRule set, and no rule is left when the frame is empty.
		/// </summary>
		public override void AdjustNoteGutterRule()
		{//If 2-column notes with gutter, get ref of gutterrule, and adjust location/ depth if required
			if (m_NoteFrame.TextFramePreferences.TextColumnCount != 2 || ! DocumentPreferences.NoteGutterRule)
			{	// There is no note with a gutter, nothing to do
				return;
			}
			for (int iGr = 1; iGr <= page.GraphicLines.Count; iGr++)
			{
				GraphicLine gr = page.GraphicLines.IDItem(iGr);
				if (gr.Label == "notegutter")
				{
					gr.Delete();
				}
			}
			if (m_NoteFrame.IDContents() == "")
			{   // There are no notes, end here
				return;
			}

			//Create and position the note gutter rule
			GraphicLine gutterRule = page.GraphicLines.Add(Type.Missing, idLocationOptions.idUnknown, Type.Missing);
			gutterRule.Label = "notegutter";
            gutterRule.StrokeWeight = 0.5;
			double[] gb      = gutterRule.IDGeometricBounds();
			double[] notegb  = m_NoteFrame.IDGeometricBounds();

			gb[3] = notegb[3];
			gb[2] = notegb[2];

			// Place the rule in the middle of the note frame
			double pageSideMargin = ((int)page.Side == (int)idPageSideOptions.idLeftHand)? page.MarginPreferences.IDRight() : page.MarginPreferences.IDLeft();
			// The rule lies halfway across the frame's extent from the side margin. With a margin
			// of 3 and an extent of 30 it sits at 18, and indices 1 and 3 are equal, so it has no
			// length along that axis.
			gb[1] = pageSideMargin + (notegb[3] - notegb[1]) / 2;
			gb[3] = gb[1];

			gutterRule.GeometricBounds = gb;
		}
        #endregion

        private bool SingleColNoteframeIsInThisCol(IDTextFrame col)
        {
            return MathUtilities.PrettyDarnClose(m_NoteFrame.IDGeometricBounds()[0], col.IDGeometricBound(0));
        }

        /// <summary>
        /// Always false for this page type.
        /// </summary>
        public override bool IntroFrameHasOverflowed()
        {
            return false;
        }

        public override bool TableCellOverflows()
        {
            return IDUtilities.TableCellOverflows(bodyFrames);
        }

        #region Images

        /// <summary>
        /// Places an illustration in a new rectangle that is fitted to the picture and leaves room
        /// for a caption. Returns null without placing anything when the file path is null, and
        /// after deleting the rectangle when placing fails with COM error code 2. On success, the
        /// image is labeled with its link id and added to the page's images.
        /// </summary>
        protected override Rectangle PlaceImage(IllustrationInfo illustrationInfo, ref object image, OperationOptions options)
        {
            image = null;
            if (illustrationInfo.FilePath == null)
			{
				return null;
			}

			Rectangle pageAnchor = page.Rectangles.Add(Type.Missing, idLocationOptions.idUnknown, Type.Missing);
			
			double[] gb = pageAnchor.IDGeometricBounds();
            GeometryUtilities.AdjustGbLeftRightMargins(page, gb, DocumentPreferences.RTL);
			// The rectangle's default extent along indices 1 to 3 is kept as the illustration
			// height before index 3 is capped.
			double illustrationHeight = gb[3] - gb[1];

            // Don't let the PageAnchorPoint go past the end of the bottom of the first illustration if the caller is past it (PA-633)
            foreach (object placedImage in images)
            {
                Group illustration = (Group)IDO.Parent(IDO.Parent(placedImage));
                if (gb[3] >= illustration.IDGeometricBound(1))
                {
                    gb[3] = illustration.IDGeometricBound(1);
                }
            }
            // Column-size images take the fixed column width of the frame holding their tag,
            // halved in single-column documents. Other sizes take BodyFrameBottom minus
            // BodyFrameTop.
            gb[0] = DocumentPreferences.BodyFrameTop;
            double widthInches;
            if (illustrationInfo.Size == IllustrationSize.Col)
            {
                widthInches = illustrationInfo.illustrationTextMetadata.StartOffset.MyParentTextFrame().TextFramePreferences.IDTextColumnFixedWidth();
                if (DocumentPreferences.NumberOfColumns == 1)
                    widthInches /= 2;
            }
            else
            {
                widthInches = DocumentPreferences.BodyFrameBottom - DocumentPreferences.BodyFrameTop;
            }
            gb[2] = gb[0] + widthInches;
            gb[1] = gb[3] - illustrationHeight;
            pageAnchor.GeometricBounds = gb;
            pageAnchor.Label = "";
            if ((int)IDUtilities.IDScriptVersion > 5)
                pageAnchor.Name = illustrationInfo.FullLinkID;
			IDUtilities.ApplyObjectStyleToObject(Document, pageAnchor, "ImageRectangle");

            // The application's PDF crop preference is switched to crop before placing a PDF, and
            // it is left switched afterward.
            if ((illustrationInfo.ParatextFileName.EndsWith("pdf", StringComparison.OrdinalIgnoreCase))
					&& (PAGlobal.IDApp.PDFPlacePreferences.PDFCrop != idPDFCrop.idCropPDF))
			{   // PA-536
				PAGlobal.IDApp.PDFPlacePreferences.PDFCrop = idPDFCrop.idCropPDF;
			}

			try
			{
                image = pageAnchor.PlaceImageFile(illustrationInfo.FilePath);
			}
            catch (COMException e)
            {
                if (e.ErrorCode != 2)
                    throw;
                pageAnchor.Delete();
                return null;
            }

            IDO.SetLabel(image, illustrationInfo.FullLinkID);

			IDO.SetGeometricBounds(image, pageAnchor.IDGeometricBounds());

			double newHorizontalScale = IDO.HorizontalScale(image);
			double newVerticalScale = IDO.VerticalScale(image);
			// Both scales become the smaller one, keeping the image's proportions; for example,
			// 0.8 horizontal with 0.5 vertical becomes 0.5 on both axes.
			if (newHorizontalScale < newVerticalScale)
			{   // keep the image's proportions
				IDO.SetVerticalScale(image, newHorizontalScale);
			}
			else
			{
				IDO.SetHorizontalScale(image, newVerticalScale);
			}
            
            // Apparently the user may have thrown off the item offsets. Try to restore them (PA-509)
            IDUtilities.MySetTextWrapType(image, IDUtilities.MyTextWrapTypes("idBoundingBoxTextWrap"));

            // resize the pageAnchor to fit the new image
			double[] gbOrig = pageAnchor.IDGeometricBounds();
			pageAnchor.Fit(idFitOptions.idFrameToContent);
			gb = pageAnchor.IDGeometricBounds();

			// Keep the pageAnchor at its original edge, leaving space for the caption
			double illustrationToCaptionSpace = DocumentPreferences.ImageToCaptionSpace;
			// Keeps the original index 3 edge and index 0 while taking the fitted size, plus the
			// caption space along indices 1 to 3. With an original index 3 of 50, a fitted extent
			// of 20 and a space of 1, the rectangle spans 29 to 50 and the image 30 to 50.
			gb[1] = gbOrig[3] + gb[1] - gb[3] - illustrationToCaptionSpace;
			gb[3] = gbOrig[3];
			gb[2] = gbOrig[0] + gb[2] - gb[0];
			gb[0] = gbOrig[0];
			pageAnchor.GeometricBounds = gb;
			gb[1] += illustrationToCaptionSpace;
            IDO.SetGeometricBounds(image, gb);

			IDUtilities.ApplyObjectStyleToObject(Document, image, "Image");
			images.Add(image);
			return pageAnchor;
		}

        /// <summary>
        /// Creates the caption frame so that its index 3 meets the rectangle's index 1, with one
        /// BodyLeading of extent and the same index 0 and 2 as the rectangle. After the text is
        /// placed and the frame fitted, it is snapped back to the rectangle's index 0 and 2, which
        /// the fit can change, and labeled with the link id.
        /// </summary>
        internal override IDTextFrame PlaceCaption(IllustrationInfo illustrationInfo, object image, Rectangle rectangle)
        {
            IDTextFrame tf = page.TextFrames.IDAdd(null);
            IDUtilities.SetStoryDirection(tf, DocumentPreferences);
            double[] gb = tf.IDGeometricBounds();
            gb[3] = rectangle.IDGeometricBound(1);
            gb[0] = rectangle.IDGeometricBound(0);
            gb[2] = rectangle.IDGeometricBound(2);
			gb[1] = gb[3] - DocumentPreferences.BodyLeading;
			tf.GeometricBounds = gb;

			EnsureImageCaptionParagraphStyle();
			CreateAndPlaceCaptionFile(tf, illustrationInfo);
            tf.Fit(idFitOptions.idFrameToContent);
            gb = tf.IDGeometricBounds();
			gb[0] = rectangle.IDGeometricBound(0);
			gb[2] = rectangle.IDGeometricBound(2);
			tf.GeometricBounds = gb;

			tf.Label = illustrationInfo.FullLinkID;

            return tf;
        }
        
        #endregion
    }
}
