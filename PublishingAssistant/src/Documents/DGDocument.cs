using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using System.Windows.Forms;

namespace PublishingAssistant.Documents
{
	/// <summary>
	/// Represents an InDesign publishing document.
	/// </summary>
	public class DGDocument : PADocument
	{
		#region Constructors

		public DGDocument(InDesign.Document idDocValue, Job jobValue, BreakingChanges breakingChanges) : base(idDocValue, jobValue, breakingChanges)
		{
			m_JobSecondary = null;

			// When the secondary project cannot be found, the secondary job stays null and
			// construction still succeeds.
			ScrText secondaryScrText = ScrTextCollection.FindById(HexId.FromStr(jobValue.JobSpecs.GetValue("ppDiglotSecondaryProjectGuid")));
			if (secondaryScrText == null)
				return;

			string secondaryJobFileName = (string)jobValue.JobSpecs.GetValue("ppDiglotSecondaryProjectJob");
            m_JobSecondary = new Job(secondaryJobFileName, secondaryScrText);
        }
		#endregion

        /// <summary>
        /// Represents this frame's dictionary of associated external notes.
        /// Key = insert and reference.
        /// Value = localized note string.
        /// </summary>
        Dictionary<string, string> m_ExternalNotesDGPrimary;
        Dictionary<string, string> m_ExternalNotesDGSecondary;

        /// <summary>
        /// Represents the adjusted first baseline offset of this body primary frame. In InDesign points.
        /// </summary>
        private Double m_FirstBaselineOffset_Primary = 0;

        /// <summary>
        /// Represents the adjusted first baseline offset of this body secondary frame. In InDesign points.
        /// </summary>
        private Double m_FirstBaselineOffset_Secondary = 0;

        /// <summary>
        /// This public, read-only property returns the type of this document.
        /// </summary>
        public override PageTypeClass PageType => PageTypeClass.Diglot;

        /// <summary>
        /// Convenience property for accessing primary Doc Preferences.
        /// </summary>
        private PADocPreferences m_DocPrefsDGPrimary => base.Preferences;

        /// <summary>
        /// Convenience property for accessing secondary Doc Preferences.
        /// </summary>
        private PADocPreferences m_DocPrefsDGSecondary => base.Preferences.SecondaryDocPrefs;

        private Job m_JobSecondary;

        private Job m_JobPrimary => base.Job;

        /// <summary>
        /// Convenience typing of <see cref="ActivePage"/> as <see cref="DGPage"/>.
        /// </summary>
        private DGPage m_DGPage
        {
            get => (DGPage)ActivePage;
            set => ActivePage = value;
        }

        public override void MoveNote(IDTextFrame tf, InDesign.InsertionPoint idSel, OperationOptions options)
        {
            throw new NotSupportedException();
        }

        public override void ThreadNoteFrames(IDTextFrame tf, ThreadingActionType threadingAction, OperationOptions options)
        {
            throw new NotSupportedException();
        }

        public override bool Append(string docName, OperationOptions options)
        {
            throw new NotSupportedException();
        }

        public override void ApplyDefaultMasterToAllPages()
        {
            return;
        }

        public override void SaveCaptionEdits()
        {
            throw new NotSupportedException();
        }

        public override void InsertIllustrations(InDesign.Page startPage, OperationOptions options)
        {
            throw new NotSupportedException();
        }

        public override void PlaceLibraryItemsAndNotesOnPages(InDesign.Page startPage, bool validate, bool bothLanguages, OperationOptions options)
        {
            DgPlaceNotesOnPages(startPage, validate, bothLanguages, options);
        }

        public override bool ValidatePages(InDesign.Page startPage, bool validateColumns, OperationOptions options)
        {
            return ValidatePages(startPage, options);
        }

        #region Create Document Methods

        /// <summary>
        /// This protected method adjusts the frames on each page of this document.
        /// The frames are kept as a fixed size but the text is adjusted to keep it visible.
        /// It assures that the contents of each column are matched.
        /// It also validates the header and footer positions and text formatting.
        /// </summary>
        /// <returns><c>true</c> unless there was an error.</returns>
        protected override bool AdjustPages(InDesign.Page startPage, OperationOptions options)
        {
			m_DGPage = DGPage.Create(this, startPage, options);
			if (m_DGPage == null)
				return false;

			// This action runs on a single Diglot page
			bool AdjustOnePage()
			{
				if (options.ResetPagesFirst)
					m_DGPage.ResetPageToDefaults(false);

				// In case the action resulted in an addition of a new page, update startPage.
				int originPageId = m_DGPage.IDPage.Id;

				var result = DoAdjustPage(startPage, m_DGPage, options);

				// Marginal verses are anchored only when adjusting succeeded and the page was not
				// replaced, since anchoring moves the frames and would otherwise act on a page
				// that is no longer current.
				if (result == true && (originPageId == m_DGPage.IDPage.Id))
				{
					// This method might relocate your Diglot frame, so do it after adjusting
					MarginAnchoredObjects.AnchorMarginalVersesForPage(m_DGPage.BodyFrames, IDDoc, Preferences, ScrText.Settings, PageTypeClass.Diglot, startPage);
				}

				return result;
			}

			CancelUtilities.ProgressCancel = false;
            if (options.OnePageOnly)
            {
                ProgressFormSetMax(2, $"{DocFileName}: Adjusting note frames", $"{DocFileName}: {"Adjusting note frames".Loc()}");
                ProgressFormSetValue(1, false);

				bool onePageSuccess = AdjustOnePage();
				if (!onePageSuccess)
					UI.Beep();
				return onePageSuccess;
            }

			// The maximum allows about 10 % extra for pages that are added while adjusting; for
			// example, 40 pages give 44.
			ProgressFormSetMax(Convert.ToInt32(Math.Round(IDDoc.Pages.Count * 1.1)), $"{DocFileName}: Adjusting note frames", $"{DocFileName}: {"Adjusting note frames".Loc()}");
			ProgressFormSetValue(startPage.PageValue() - IDDoc.Pages.IDFirst().PageValue());

			bool success = true;
            do
            {
                ProgressFormSetValue(startPage.PageValue() - IDDoc.Pages.IDFirst().PageValue());

                success = AdjustOnePage();

                CancelUtilities.CheckCancel();
                // The loop ends at the last page or at the first failure unless errors are
                // allowed. With ContinueAfterErrors, success reflects only the last page adjusted.
                if (startPage.Id == IDDoc.Pages.IDLast().Id || !success && !options.ContinueAfterErrors)
                {
                    if (!success)
                        UI.Beep();
                    return success;
                }

                startPage = IDDoc.Pages.IDNext(startPage);
                IDUtilities.MySetActivePage(startPage);
				m_DGPage = DGPage.Create(this, startPage, options);
			}
			while (m_DGPage != null);
            
			return false;
        }


		/// <summary>
		/// This public method is intended to handle menu commands that adjust a single frame.
		/// </summary>
		/// <param name="adjustType">An enumeration member indicating which command to execute.
		/// The paragraph options are not available for diglots.
		/// The page options are not available for diglots.</param>
		/// <param name="oneLineOnly">Ignored.</param>
		/// <returns></returns>
		public override bool AdjustText(AdjustTextTypes adjustType, bool oneLineOnly)
		{
			switch (adjustType)
			{
				case AdjustTextTypes.ShrinkPara:
				case AdjustTextTypes.ExpandPara:
				case AdjustTextTypes.ResetPara:
				case AdjustTextTypes.ShrinkCol:
				case AdjustTextTypes.ExpandCol:
				case AdjustTextTypes.ResetCol:
				case AdjustTextTypes.ResetColHeight:
				{
					InDesign.Page pgActive = IDUtilities.GetSelectedPage(IDDoc);
					if (pgActive == null)
						return false;

					// Shaping is switched to the language of the column holding the selection
					// before the base adjustment runs.
					var dgPage = DGPage.Create(this, pgActive, new OperationOptions());

					DGCols activeCol = dgPage.DetermineActiveColFromSelection();
					SetHarfBuzzActiveColumn(activeCol);

					return base.AdjustText(adjustType, oneLineOnly);
				}

				case AdjustTextTypes.ExpandPage:
					throw new InvalidPADataException("Publishing Assistant cannot expand a diglot page.", "Publishing Assistant cannot expand a diglot page.".Loc());

				case AdjustTextTypes.ShrinkPage:
					throw new InvalidPADataException("Publishing Assistant cannot shrink a diglot page.", "Publishing Assistant cannot shrink a diglot page.".Loc());

				case AdjustTextTypes.ResetPage:
				{
					InDesign.Page pgActive = IDUtilities.GetSelectedPage(IDDoc);
					if (pgActive == null)
						return false;

					var dgPage = DGPage.Create(this, pgActive, new OperationOptions());
					bool ret = true;
					foreach (IDTextFrame tf in dgPage.BodyFrames)
					{
						DGCols activeCol = dgPage.DetermineActiveColumnFromTextFrame(tf);
						SetHarfBuzzActiveColumn(activeCol);

						// Once one column fails, the && short-circuits and later frames are not
						// reset.
						ret = ret && IDUtilities.ResetCol(IDDoc, tf, Preferences.IsCJKJob);
					}
					return ret;
				}

				case AdjustTextTypes.ResetPageColsHeight:
				{
					InDesign.Page pgActive = IDUtilities.GetSelectedPage(IDDoc);
					if (pgActive == null)
						return false;

					var dgPage = DGPage.Create(this, pgActive, new OperationOptions());
					bool ret = true;
					foreach (IDTextFrame tf in dgPage.BodyFrames)
					{
						DGCols activeCol = dgPage.DetermineActiveColumnFromTextFrame(tf);
						SetHarfBuzzActiveColumn(activeCol);

						ret = ret && IDUtilities.ResetColHeight(IDDoc, tf, Preferences.IsCJKJob);
					}
					return ret;
				}
			}

			return base.AdjustText(adjustType, oneLineOnly);
		}

        #endregion

        #region Protected Methods
        /// <summary>
        /// This protected method creates the new PA Diglot document.
        /// It keeps the frames on each page at a fixed size and avoids white space at the
        /// bottom of columns caused by large anchored notes.
        /// It also sets up headers and footers using the localized book names.
        /// </summary>
        /// <param name="docName">The name of this document (excluding extension and path).</param>
        /// <param name="options">Controls the extent and type of error reporting for this operation.</param>
        /// <exception cref="ArgumentException">There is a problem with the provided docName.</exception>
        /// <exception cref="InvalidPADataException">A critical problem was found in the data to be processed.</exception>
        /// <exception cref="InvalidScrDataException">A critical problem was found in the Paratext data.</exception>
        protected override void Create(string docName, OperationOptions options)
        {
            // primary

            DocCanonName = docName;
            ProgressFormSetMax(4, $"{DocFileName}: Initializing", $"{DocFileName}: {"Initializing".Loc()}");
            ProgressFormSetValue(1, true);

            string importFileName = Path.Combine(m_JobPrimary.ImportDirectory, docName);
            string diglotImportFileName = Path.Combine(m_JobPrimary.ImportDiglotDirectory, docName);

            //Make sure all the files we're expecting exist.
            ValidateFile(importFileName + "_intro.txt", false);
            ValidateFile(importFileName + ".txt", false);
            ValidateFile(importFileName + "_header.txt", false);
            // Secondary
            ValidateFile(diglotImportFileName + "_intro.txt", true);
            ValidateFile(diglotImportFileName + ".txt", true);
            ValidateFile(diglotImportFileName + "_header.txt", true);

			// The zero-leading, 0.1 pt "DiglotExtraSpace" style is created once and is never
			// modified when it already exists.
			if (IDDoc.ParagraphStyles.IDItemOrNull("DiglotExtraSpace") == null)
			{
				InDesign.ParagraphStyle paraStyle = IDDoc.ParagraphStyles.Add();
				paraStyle.Leading = 0;
				paraStyle.PointSize = 0.1D;
				paraStyle.RuleAbove = false;
				paraStyle.RuleBelow = false;
				paraStyle.SpaceAfter = 0;
				paraStyle.SpaceBefore = 0;
				paraStyle.KeepWithNext = (short)1;
				paraStyle.Name = "DiglotExtraSpace";
				paraStyle.Composer = "$ID/HL Single";
			}

            ProgressFormSetValue(1, false);

            SetupDocumentPreferences(options);

            LoadAllStyles(importFileName + "_styles.txt");

			IDDoc.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;

            SetupObjectStyles();

            ProgressFormSetValue(2, false);

            CancelUtilities.CheckCancel();

            // The mirrored master layout is used only for the primary-in-outside-column setting;
            // every other layout uses the standard masters.
            if (m_DocPrefsDGPrimary.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
            {
                SetupMasterPagesMirrored();
            }
            else
            {
                SetupMasterPages();           
            }

            ProgressFormSetValue(3, false);

            CancelUtilities.CheckCancel();

            // now place all the files that make up the document
            PlaceFiles(importFileName + "_intro.txt", importFileName + ".txt", diglotImportFileName + "_intro.txt", diglotImportFileName + ".txt");
            // The conditions of the placed texts hide their text (as the document keeps them) before pages are added,
            // so that pages are added for the text shown only.
            IDDoc.SetConditionalTextVisibility(BreakingChanges);

			// Unless the running header comes from the primary text, the diglot header style
			// takes the justification of the default header style
			if (m_DocPrefsDGPrimary.DiglotRunningHeaderSource != DiglotRunningHeaderSources.PrimaryText)
			{
				InDesign.ParagraphStyle defaultHeadStyle = IDDoc.ParagraphStyles.IDItem("head");
				IDDoc.ParagraphStyles.IDItem("head_Diglot").Justification = defaultHeadStyle.Justification;
			}

			// now create pages until the two story streams are exhausted
			SetupCreatedPages(options);

            // last bits of axy-wax
            if (m_DocPrefsDGPrimary.DefaultHeader == "")
                m_DocPrefsDGPrimary.DefaultHeader = m_DocPrefsDGPrimary.BookNameInfos.DefaultHeader;

            if (m_DocPrefsDGSecondary.DefaultHeader == "")
                m_DocPrefsDGSecondary.DefaultHeader = m_DocPrefsDGSecondary.BookNameInfos.DefaultHeader;

			// Get primary body frame on first page.
			InDesign.Page pgFirst = IDDoc.Pages.IDFirst();
			// OMA settings are applied only to the first-page body frames; a missing frame is
			// skipped.
			IDTextFrame tfThePrimaryBodyFrame = IDUtilities.GetFrameByLabel("body", pgFirst, false);
			if (tfThePrimaryBodyFrame != null)
				IDUtilities.SetupOMA(tfThePrimaryBodyFrame, m_DocPrefsDGPrimary, IDDoc);

			// Set OMA for the secondary frame on the first page as well.
			IDTextFrame tfTheSecondaryBodyFrame = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pgFirst);
			if (tfTheSecondaryBodyFrame != null)
				IDUtilities.SetupOMA(tfTheSecondaryBodyFrame, m_DocPrefsDGSecondary, IDDoc);

			if (Preferences.MarginalAnchoredVerses)
			{
				MarginAnchoredObjects.SetupAllAnchoredMarginalVersesStyles(Preferences, IDDoc);
				MarginAnchoredObjects.HideVersesInDocument(Preferences, IDDoc, PageTypeClass.Diglot);
			}

			IDUtilities.MySetActivePage(pgFirst);
        }

        /// <summary>
        /// Makes sure that the tagged text being imported is compatible with the code in this DLL.
        /// </summary>
        /// <param name="fileName">The name of the file to validate, including path and extension.</param>
        /// <param name="secondary">If <c>true</c>, this file could be from a secondary project.</param>
        private static void ValidateFile(string fileName, bool secondary)
        {
            string localizedMessage;

            if (!File.Exists(fileName))
            {
                string englishMessage = string.Format("File is missing: {0}", fileName);
                localizedMessage = string.Format("File is missing: {0}".Loc(), fileName);

                throw new InvalidPADataException(englishMessage, localizedMessage);
            }

            string s = File.ReadAllText(fileName, Encoding.Unicode);
            // A file counts as valid only if it is read as Unicode and contains both the Windows
            // Unicode tag and the default paragraph style definition.
            if (s.Contains("<UNICODE-WIN>") && s.Contains("<DefineParaStyle:default"))
                return;

            if (secondary)
            {
                string englishMessage = string.Format("{0} is not a valid PA tagged text file. Try creating your secondary project again.", fileName);
                localizedMessage = string.Format("{0} is not a valid PA tagged text file. Try creating your secondary project again.".Loc(), fileName);

                throw new InvalidPADataException(englishMessage, localizedMessage);
            }

            {
                string englishMessage = string.Format("{0} is not a valid PA tagged text file.", fileName);
                localizedMessage = string.Format("{0} is not a valid PA tagged text file.".Loc(), fileName);

                throw new InvalidPADataException(englishMessage, localizedMessage);
            }
        }

        /// <summary>
        /// This public method adds a page to a diglot.
        /// </summary>
        /// <param name="adjAfterInsert"></param>
        /// <param name="options"></param>
        public override void AddPage(bool adjAfterInsert, OperationOptions options)
        {
            // The adjAfterInsert flag is not used. The diglot page is added after the last page,
            // its frames threaded on from those of the page before.
            AddPage((IDTextFrame)null, (IDTextFrame)null, options);
        }

		public void AddPage(IDTextFrame previousBodyFrame, IDTextFrame previousDGSecondaryFrame, OperationOptions options)
		{
			AddPage(options, ref previousBodyFrame, ref previousDGSecondaryFrame);
		}

		/// <summary>
		/// This protected method adds an additional page to a diglot
		/// then adds overrides and custom bodies and a primary frame and a secondary frame and sets up left/right side notes.
		/// </summary>
		/// <param name="options">Controls the extent and type of error reporting for this operation.</param>
		private void AddPage(OperationOptions options, ref IDTextFrame previousBodyFrame, ref IDTextFrame previousDGSecondaryFrame)
        {
            InDesign.Page pgTemplate = null;
			IDTextFrame tfPrevPrimaryBodyFrame = null;
            double[] newPrimaryBodyBounds = null;
			IDTextFrame tfPrevSecondaryDigFrame = null;
            double[] newSecondaryFrameBounds = null;
            string prevMasterName = "";
            InDesign.Page pgPriorFacingMasterpage = null;
			InDesign.MasterSpread idLastMaster = IDDoc.Pages.IDLast().IDAppliedMaster();

            if (idLastMaster == null)
                throw new InvalidPADataException("The last page in this document does not have an applied master spread. You need to delete that page before more pages can be added.",
                    "The last page in this document does not have an applied master spread. You need to delete that page before more pages can be added.".Loc());

            // add a page to the bookfile -- nothing will be on it

            if (Book != null)
                Book.AutomaticPagination = false;

			if (m_DocPrefsDGPrimary.RequiresIDME && m_DocPrefsDGPrimary.RTLPageBinding)
			{
				//We need to save the size of the previous page's body and note frames.
				tfPrevPrimaryBodyFrame = IDUtilities.GetFrameByLabel("header", IDDoc.Pages.IDLast(), true);
				tfPrevSecondaryDigFrame = IDUtilities.GetFrameByLabel("body", IDDoc.Pages.IDLast(), false);

                if (tfPrevPrimaryBodyFrame == null || tfPrevSecondaryDigFrame == null)
                {
                    string englishMessage = $"The last page (page \"{IDDoc.Pages.IDLast().Name}\") appears to be laid out incorrectly. Maybe you should delete it.";
                    string localizedMessage = string.Format("The last page (page \"{0}\") appears to be laid out incorrectly. Maybe you should delete it.".Loc(), IDDoc.Pages.IDLast().Name);
                    throw new InvalidPADataException(englishMessage, localizedMessage);
                }

                newPrimaryBodyBounds = tfPrevPrimaryBodyFrame.IDGeometricBounds();
                newSecondaryFrameBounds = tfPrevSecondaryDigFrame.IDGeometricBounds();
                pgPriorFacingMasterpage = IDUtilities.MyParentPage(tfPrevSecondaryDigFrame);
                prevMasterName = pgPriorFacingMasterpage.Name;
			}

            // The page is appended only after the previous page's bounds are captured; the
            // comparisons below rely on those values from before the add.
            InDesign.Page newPage = IDDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd, Type.Missing);

			if (m_DocPrefsDGPrimary.RequiresIDME && m_DocPrefsDGPrimary.RTLPageBinding)
			{
				// Only when the frame's parent page differs from the saved page is the previous
				// page's left bound added to both horizontal edges. This shifts the frame by a
				// page width; for example, a frame at 20..120 on a page whose left bound is 432
				// becomes 452..552.
				if (IDUtilities.MyParentPage(tfPrevPrimaryBodyFrame).Name != prevMasterName)
				{
					//Adjust the body on the new page to account for space on both sides
					newPrimaryBodyBounds[1] = newPrimaryBodyBounds[1] + pgPriorFacingMasterpage.IDBound(InDesign.IdBounds.IdLeft);
					newPrimaryBodyBounds[3] = newPrimaryBodyBounds[3] + pgPriorFacingMasterpage.IDBound(InDesign.IdBounds.IdLeft);
				}

				if (IDUtilities.MyParentPage(tfPrevSecondaryDigFrame).Name != prevMasterName)
				{
					//Adjust the body on the new page to account for space on both sides
					newSecondaryFrameBounds[1] = newSecondaryFrameBounds[1] + pgPriorFacingMasterpage.IDBound(InDesign.IdBounds.IdLeft);
					newSecondaryFrameBounds[3] = newSecondaryFrameBounds[3] + pgPriorFacingMasterpage.IDBound(InDesign.IdBounds.IdLeft);
				}

				// Bounds are written back only when an edge actually changed, which avoids an
				// interop write when nothing moved.
				if ((newPrimaryBodyBounds[1] != tfPrevPrimaryBodyFrame.IDGeometricBound(InDesign.IdBounds.IdLeft)) ||
						(newPrimaryBodyBounds[3] != tfPrevPrimaryBodyFrame.IDGeometricBound(InDesign.IdBounds.IdRight)))
				{
					tfPrevPrimaryBodyFrame.GeometricBounds = newPrimaryBodyBounds;
				}

				if ((newSecondaryFrameBounds[1] != tfPrevSecondaryDigFrame.IDGeometricBound(InDesign.IdBounds.IdLeft)) ||
						(newSecondaryFrameBounds[3] != tfPrevSecondaryDigFrame.IDGeometricBound(InDesign.IdBounds.IdRight)))
				{
					tfPrevSecondaryDigFrame.GeometricBounds = newSecondaryFrameBounds;
				}
			}	

			// now go find the master page (the one with the generic body frame)
			idLastMaster = newPage.IDAppliedMaster();
            // A master spread has two pages, so the loop looks for the one whose side matches the
            // new page. If neither matches, pgTemplate is left as the second master page.
            for (int i = 1; i <= 2; i++)
            {
                pgTemplate = idLastMaster.Pages.IDItem(i);
                if (pgTemplate.Side == newPage.Side)
                    break;
            }

			// override all the page items on the new page
			for (int i = 1; i <= pgTemplate.AllPageItems.Count; i++)
            {
				object idPgItem = pgTemplate.AllPageItems.IDItem(i);

				try
				{
					// The override must come before the bug-fix call, which receives both the
					// master item and its override.
					object idOverride = IDO.Override(idPgItem, newPage);
					IDBugFixUtilities.FixOverrideMasterPageItemBug(idPgItem, idOverride, newPage);
				}
				catch (COMException e)
				{
					// Overriding every master item is attempted blindly. These two COM error codes
					// are tolerated, so one item that cannot be overridden does not abort the new
					// page; any other COM error is rethrown.
					if (e.ErrorCode != 5122 && e.ErrorCode != 30614)
						throw;
				}
			}

			IDTextFrame priBodyTF = IDUtilities.GetFrameByLabel("body", newPage);
			if (priBodyTF == null)
			{
				throw new InvalidPADataException("It appears that a body frame has been deleted from the master spread. You may need to create the document again.",
					"It appears that a body frame has been deleted from the master spread. You may need to create the document again.".Loc());
			}

			// this is the minimum for headers/footers as well
			// may be adjusted later
			m_FirstBaselineOffset_Primary = priBodyTF.TextFramePreferences.IDMinimumFirstBaselineOffset();

			IDUtilities.SetStoryDirection(priBodyTF, m_DocPrefsDGPrimary);

			// When the caller passes no previous frame, the body frame on the page before the new
			// one is used. If that is missing, the new page is deleted before throwing, so no
			// unlinked page is left behind.
			if (previousBodyFrame == null)
			{
				previousBodyFrame = IDUtilities.GetFrameByLabel("body", IDDoc.Pages.IDPrevious(newPage), false);
				if (previousBodyFrame == null)
				{
					string prevPageName = IDDoc.Pages.IDPrevious(newPage).Name;
					newPage.Delete();
					throw new InvalidPADataException($"Publishing Assistant could not find the body frame on page {prevPageName}. " +
						$"You should delete that page and add it again.", string.Format(
						("Publishing Assistant could not find the body frame on page {0}. " +
						"You should delete that page and add it again.").Loc(), prevPageName));
				}
			}

			// have to avoid what appears to be a bug in InDesign that only links frames on facing pages
			priBodyTF.PreviousTextFrame = previousBodyFrame;

			SetupTextFrameDefaults(priBodyTF, m_FirstBaselineOffset_Primary);
			// The ref parameter is advanced to the new frame so that the next call in a loop links
			// onto this page.
			previousBodyFrame = priBodyTF;

			IDUtilities.ApplyObjectStyleToObject(IDDoc, priBodyTF, "BodyFramePrimary");

			IDTextFrame secBodyTF = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", newPage, true);
			// The secondary frame is fetched with the flag that callers here use for this label.
			// Its minimum baseline offset is recorded before the defaults are applied, because the
			// defaults reuse it.
			m_FirstBaselineOffset_Secondary = secBodyTF.TextFramePreferences.IDMinimumFirstBaselineOffset();

			IDUtilities.SetStoryDirection(secBodyTF, m_DocPrefsDGSecondary);

			// set the defaults for the secondary body frame and link it
			SetupTextFrameDefaults(secBodyTF, m_FirstBaselineOffset_Secondary);

			if (previousDGSecondaryFrame == null)
			{
				previousDGSecondaryFrame = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", IDDoc.Pages.IDPrevious(newPage), true);
			}
			// If the previous page has no secondary frame, the lookup returns null and this
			// assignment receives null.
			secBodyTF.PreviousTextFrame = previousDGSecondaryFrame;

			previousDGSecondaryFrame = secBodyTF;

			IDUtilities.ApplyObjectStyleToObject(IDDoc, secBodyTF, "BodyFrameSecondary");

			// make a running header
			CreateHeaderFrame(newPage);

			// make a running footer
			CreateFooterFrame(newPage);

			// make an autotext frame with page/chapter/book name information
			if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
				ActivePage.CreateTextVariableTextFrame(newPage, IDDoc, Preferences, Job, options);

			// Note frames take their horizontal bounds from the body frames, so they are created
			// after both bodies exist. The gutter rule is drawn last because it measures between
			// the two bodies.
			CreateNoteFrames(newPage);
			CreateGutterRule(newPage, IDDoc, m_DocPrefsDGPrimary);
		}

		private void SetupTextFrameDefaults(IDTextFrame tf, double minimumFirstBaselineOffset)
		{
			IDUtilities.MySetTextWrapType(tf, "idNone");

			InDesign.TextFramePreference tfPrefs = tf.TextFramePreferences;

			tfPrefs.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
			tfPrefs.MinimumFirstBaselineOffset = minimumFirstBaselineOffset;
			tfPrefs.UseFixedColumnWidth = true;

			// With vertical justification the threshold of 0 makes the frame justify whatever gap
			// there is.
			if (m_DocPrefsDGPrimary.VerticalJustify)
			{
				tfPrefs.VerticalJustification = InDesign.idVerticalJustification.idJustifyAlign;
				tfPrefs.VerticalThreshold = 0;
			}
			else
			{
				tfPrefs.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
			}
		}

		/// <summary>
		/// Initiates the placing of footnotes and crossrefs beside the diglot pages.
		/// </summary>
		private void DgPlaceNotesOnPages(InDesign.Page startPage, bool validate, bool bothColumns, OperationOptions options)
        {
			m_DGPage = DGPage.Create(this, startPage, options);

			var activeCol = m_DGPage.DetermineActiveColFromSelection();
			// With no insertion point there is no column to target, so both columns are processed.
			if (activeCol == DGCols.NoIP)
				bothColumns = true;

			// Define the action to be taken on each page.
			Func<InDesign.Page, bool> action = (idPage) =>
			{
				// When both columns are handled, the primary column always goes first and the
				// active column is then forced to secondary, so this lambda changes the captured
				// activeCol for later pages.
				if (bothColumns) // Do the primary column first, even if targeting the secondary.
				{
					// First must set Hz for the primary column, to do that it's necessary to do it for the whole story.
					IDUtilities.SetHarfBuzz(m_DocPrefsDGPrimary.HarfBuzz);
					PlaceNotesInColumn(DGCols.DGPrimary, validate);
					activeCol = DGCols.DGSecondary;
				}

				// Now placing the notes, either for an already targeted column, or just done the primary column, so now the secondary.
				SetHarfBuzzActiveColumn(activeCol);
				PlaceNotesInColumn(activeCol, validate);

				// The gutter rule is adjusted after the notes, since the note frames change the
				// space the rule spans.
				m_DGPage.AdjustGutterRule(true);
				return true;
            };

            // Perform the action for the remaining pages
            PerformPageFunction(startPage, options, "Placing Notes", "Placing Notes".Loc(), true, action);
        }

		private void SetHarfBuzzActiveColumn(DGCols activeCol)
		{
			switch(activeCol)
			{
				case DGCols.DGPrimary:
					IDUtilities.SetHarfBuzz(m_DocPrefsDGPrimary.HarfBuzz);
					return;
				case DGCols.DGSecondary:
					IDUtilities.SetHarfBuzz(m_DocPrefsDGSecondary.HarfBuzz);
					return;
				// An unknown column falls back to the primary setting and records a trace once.
				default:
					IDUtilities.SetHarfBuzz(m_DocPrefsDGPrimary.HarfBuzz);
					ErrorUtils.FirstTimeTraceFail("Unknown column");
					return;
			}
		}


		/// Bottleneck routine that is used to ensure the column is correct before performing common task.
		private void PlaceNotesInColumn(DGCols col, bool validate)
		{
			m_DGPage.SetActiveColumn(col);
			m_DGPage.PlaceNotesActiveCol();

			// A zero-height note frame is expanded to its maximum height after placement.
			if (m_DGPage.ActiveColNoteFrameIsZeroHeight())
			{
				m_DGPage.ActiveColSetMaxNoteFrameHeight();
			}

			if (validate)
				m_DGPage.ValidateNotesActiveCol(true);
		}

		/// <summary>
		/// This protected method adds object styles needed to do Diglots.
		/// </summary>
		protected override void SetupObjectStyles()
		{
			// Each style is created only when missing, so an existing style with the same name
			// keeps its settings.
			var nfs = IDDoc.ObjectStyles.IDItemOrNull("NoteFramePrimary");
			var nfsSecondary = IDDoc.ObjectStyles.IDItemOrNull("NoteFrameSecondary");

			var bfs = IDDoc.ObjectStyles.IDItemOrNull("BodyFramePrimary");
			var bfsSecondary = IDDoc.ObjectStyles.IDItemOrNull("BodyFrameSecondary");

			var idTocFrameOS = IDDoc.ObjectStyles.IDItemOrNull("TocFrame");

			if (nfs == null)
			{
				nfs = IDUtilities.CreateNewObjectStyle("NoteFramePrimary", IDDoc);
				if (m_DocPrefsDGPrimary.IsCJKJob)
				{
					InDesign.NamedGrid noteFrameNamedGrid = IDUtilities.GetNamedGridByName("NoteGridPrimary", IDDoc, true);
					// The factor is points per millimetre (72 / 25.4), so the millimetre value is
					// turned into points; for example, 4 mm becomes about 11.34 pt. The line aki
					// is the gap between the note leading and the font size.
					noteFrameNamedGrid.GridData.LineAki = 2.8346456692913384 * UnitUtilities.ConvertUnits(m_DocPrefsDGPrimary.NoteLeading - m_DocPrefsDGPrimary.DefaultNoteFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, IDDoc);
					noteFrameNamedGrid.GridData.PointSize = 2.8346456692913384 * UnitUtilities.ConvertUnits(m_DocPrefsDGPrimary.DefaultNoteFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, IDDoc);
					IDUtilities.SetupDefaultCJKObjectStyle(nfs, m_DocPrefsDGPrimary, noteFrameNamedGrid, 0);
				}
				else // custom only has custom
				{
					ConfigureNoteStyle(nfs, m_DocPrefsDGPrimary);
				}
			}

			if (nfsSecondary == null)
			{
				nfsSecondary = IDUtilities.CreateNewObjectStyle("NoteFrameSecondary", IDDoc);
				if (m_DocPrefsDGSecondary.IsCJKJob)
				{
					InDesign.NamedGrid noteFrameNamedGridSec = IDUtilities.GetNamedGridByName("NoteGridSecondary", IDDoc, true);
					noteFrameNamedGridSec.GridData.LineAki = 2.8346456692913384 * UnitUtilities.ConvertUnits(m_DocPrefsDGSecondary.NoteLeading - m_DocPrefsDGSecondary.DefaultNoteFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, IDDoc);
					noteFrameNamedGridSec.GridData.PointSize = 2.8346456692913384 * UnitUtilities.ConvertUnits(m_DocPrefsDGSecondary.DefaultNoteFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, IDDoc);
					IDUtilities.SetupDefaultCJKObjectStyle(nfsSecondary, m_DocPrefsDGSecondary, noteFrameNamedGridSec, 0);
				}
				else // custom only has custom
				{
					ConfigureNoteStyle(nfsSecondary, m_DocPrefsDGSecondary);
				}
			}

			if (bfs == null)
			{
				bfs = IDUtilities.CreateNewObjectStyle("BodyFramePrimary", IDDoc);
				if (m_DocPrefsDGPrimary.IsCJKJob)
				{
					InDesign.NamedGrid bodyNamedGrid = IDUtilities.GetNamedGridByName("BodyGridPrimary", IDDoc, true);
					// For body grids the values are already in points, so no conversion is needed;
					// the line aki is leading minus font size, for example 14 − 11 = 3 pt.
					bodyNamedGrid.GridData.LineAki = m_DocPrefsDGPrimary.BodyLeadingInPoints - m_DocPrefsDGPrimary.DefaultFontSizeInPoints;
					bodyNamedGrid.GridData.PointSize = m_DocPrefsDGPrimary.DefaultFontSizeInPoints;
					IDUtilities.SetupDefaultCJKObjectStyle(bfs, m_DocPrefsDGPrimary, bodyNamedGrid, m_DocPrefsDGPrimary.DefaultFontSize);
				}
			}

			if (bfsSecondary == null)
			{
				bfsSecondary = IDUtilities.CreateNewObjectStyle("BodyFrameSecondary", IDDoc);
				if (m_DocPrefsDGSecondary.IsCJKJob)
				{
					InDesign.NamedGrid bodyNamedGrid = IDUtilities.GetNamedGridByName("BodyGridSecondary", IDDoc, true);
					bodyNamedGrid.GridData.LineAki = m_DocPrefsDGSecondary.BodyLeadingInPoints - m_DocPrefsDGSecondary.DefaultFontSizeInPoints;
					bodyNamedGrid.GridData.PointSize = m_DocPrefsDGSecondary.DefaultFontSizeInPoints;
					IDUtilities.SetupDefaultCJKObjectStyle(bfsSecondary, m_DocPrefsDGSecondary, bodyNamedGrid, m_DocPrefsDGSecondary.DefaultFontSize);
				}
			}

			if (idTocFrameOS == null)
			{
				// this needs to be a frame style with no margins or padding
				InDesign.ObjectStyle tocStyle = IDUtilities.CreateNewObjectStyle("TocFrame", IDDoc);

				tocStyle.TextFramePreferences.IgnoreWrap = true;
				tocStyle.EnableTextFrameGeneralOptions = true;
			}
		}

		private void ConfigureNoteStyle(InDesign.ObjectStyle os, PADocPreferences docPreferences)
		{
			// This object style defines:
			// vertical justification of "Bottom"
			// bounding box text wrap
			// inset spacing of zero except at the bottom
			// custom baseline setting matching required note leading

			IDUtilities.MySetTextWrapType(os, "idBoundingBoxTextWrap");
			os.EnableTextWrapAndOthers = true;
			os.TextFramePreferences.TextColumnCount = 1;
			os.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign;
			os.TextFramePreferences.UseFixedColumnWidth = false;
			os.EnableTextFrameGeneralOptions = true;

			double diglotNoteFrameBottom = docPreferences.NoteFrameBottomOffset;

			// The inset is always calculated with the primary preferences, even when the secondary
			// note style is being configured; only the bottom offset comes from the style's own
			// preferences.
			double InsetSpacing = m_DocPrefsDGPrimary.DiglotNoteFrameBottomInsetSpacing(diglotNoteFrameBottom);
			// The inset order is top, left, bottom, right, so only the bottom inset is non-zero.
			os.TextFramePreferences.InsetSpacing = new object[] { 0, 0, InsetSpacing, 0};

			os.EnableTextFrameBaselineOptions = true;
			os.BaselineFrameGridOptions.BaselineFrameGridIncrement = docPreferences.NoteLeading;
			os.BaselineFrameGridOptions.BaselineFrameGridRelativeOption = InDesign.idBaselineFrameGridRelativeOption.idTopOfMargin;

			// This is the distance from the body top to the body bottom less the bottom inset, in
			// ruler units.
			double TopMargin = m_DocPrefsDGPrimary.BodyFrameBottom - m_DocPrefsDGPrimary.BodyFrameTop - InsetSpacing;

			// The starting offset of the baseline grid is the top margin taken modulo the note leading
			os.BaselineFrameGridOptions.StartingOffsetForBaselineFrameGrid = (TopMargin - (Math.Floor(TopMargin / docPreferences.NoteLeading) * docPreferences.NoteLeading));

			os.BaselineFrameGridOptions.UseCustomBaselineFrameGrid = true;
		}
		/// <summary>
		/// This method makes sure that all the frames on the pages (except the initial frames) are linked correctly.
		/// </summary>
		/// <returns><c>true</c> unless there was an error.</returns>
		private bool ValidatePages(InDesign.Page startPage, OperationOptions options)
        {
			bool ok = PerformPageFunction(startPage, options, "Validating note frames", "Validating note frames".Loc(), true, (idPage) =>
			{
				return ValidateOnePage(idPage, options);
			});

			if (!ok)
				UI.Beep();

			return ok;
        }

		private bool ValidateOnePage(InDesign.Page idPage, OperationOptions options)
		{
			bool success = true;

			// Swapped columns are fixed at once if a fix was accepted earlier in this session.
			// When errors are only logged, no dialog appears and the page counts as failed without
			// being fixed.
			if (m_DGPage.ColsAreSwapped())
			{
				if (PAGlobal.FixSwappedDiglotColumns)
				{
					m_DGPage.SwapLRPageColPositions(true, options);
				}
				else
				{
					string localizedMessage = ("This page has swapped its left or right position causing the columns to appear reversed. Would you like Publishing Assistant to fix this problem for you?").Loc();
					DialogResult rcSwappedPgColPositions = DialogResult.No;
					if (options.LogErrors)
					{
						options.LogError(IDDoc.Name, idPage, "This page has swapped its left or right position causing the columns to appear reversed. Would you like Publishing Assistant to fix this problem for you?", localizedMessage);
						success = false;
					}
					else
					{
						rcSwappedPgColPositions = UI.TestableMessageBox("This page has swapped its left or right position causing the columns to appear reversed. Would you like Publishing Assistant to fix this problem for you?", localizedMessage,
							"Publishing Assistant".Loc(), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
					}

					// Cancel stops validation of this page at once, before overflow checks.
					if (rcSwappedPgColPositions == DialogResult.Cancel)
						return false;

					if (rcSwappedPgColPositions == DialogResult.Yes)
					{
						// Accepting once makes every later swapped page fix itself without asking.
						PAGlobal.FixSwappedDiglotColumns = true;
						m_DGPage.SwapLRPageColPositions(true, options);
					}
				}
			}

			if (!ValidateOverflows(m_DGPage, idPage, options))
			{
				success = false;
				if (!options.ContinueAfterErrors)
					return false;
			}

			// The page and gutter rule checks run even after an earlier failure, as long as errors
			// are allowed, and each one clears success on failure.
			success &= m_DGPage.ValidatePage(options.OnePageOnly, true, options);
			success &= m_DGPage.ValidateGutterRule(PAGlobal.AppSettings.UpdateGutterRuleOnValidate, options);

			if (options.OnePageOnly && PAGlobal.AppSettings.UpdateHeaderOnValidate) // (else handled in ValidatePageLoops called from PerformPageFunction)
				m_DGPage.UpdateHeaderFooter(options);

			if (PAGlobal.AppSettings.ValidateHeadersWithPage)
			{
				if (!m_DGPage.ValidateHeaderFooter(out LocalizedString expectedResult, options))
				{
					string englishMessage = $"Header and/or footer information or location is incorrect on page {idPage.Name}." + expectedResult.English;
					string localizedMessage = string.Format("Header and/or footer information or location is incorrect on page {0}.".Loc(), idPage.Name) + expectedResult.Localized;

					LogError(englishMessage, localizedMessage, "Publishing Assistant".Loc(), idPage, options);
					success = false;
					if (!options.ContinueAfterErrors)
						return false;
				}
			}
			return success;
		}

		public override void ShowLibraryManager()
		{
			throw new NotSupportedException($"Invalid library request for a diglot.");
		}


		/// <summary>
		/// This public method returns the appropriate dictionary of external notes. Using the 2
		/// jobs associated with this page (these might be the same job).
		/// </summary>
		/// <param name="docName">The base file name of the document being processed.
		/// Also used as a key in this dictionary to ensure we grab the correct externa notes for this page.</param>
		/// <param name="activeCol">Which column this note dictionary is associated with.</param>
		/// <returns></returns>
		public Dictionary<string, string> GetExternalNotes(string docName, DGCols activeCol)
		{
			string externalNotesPath;
			if (activeCol == DGCols.DGPrimary)
			{
				externalNotesPath = Path.Combine(m_JobPrimary.ImportDirectory, $"{docName}_notes.txt");
				// A cached dictionary is returned only when it holds entries. An empty one is
				// re-read from disk on every call.
				if (m_ExternalNotesDGPrimary?.Any() == true)
					return m_ExternalNotesDGPrimary;
			}
			else
			{
				// The secondary notes come from the primary job's diglot import folder, not from
				// the secondary job.
				externalNotesPath = Path.Combine(m_JobPrimary.ImportDiglotDirectory, $"{docName}_notes.txt");
				if (m_ExternalNotesDGSecondary?.Any() == true)
					return m_ExternalNotesDGSecondary;
			}

			// Lines are split on CRLF only, and blank lines are dropped.
			string[] strArray = File.ReadAllText(externalNotesPath, Encoding.UTF8).Split(new string[1] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);

			if (activeCol == DGCols.DGPrimary)
			{
				m_ExternalNotesDGPrimary = strArray.NoteArrayToDictionary(docName);
			}
			else
			{
				m_ExternalNotesDGSecondary = strArray.NoteArrayToDictionary(docName);
			}

			if (activeCol == DGCols.DGPrimary)
				return m_ExternalNotesDGPrimary;

			return m_ExternalNotesDGSecondary;
		}

		/// <summary>
		/// Makes sure this body frame is the correct size and is properly linked to the other frames on this page.
		/// </summary>
		/// <param name="pg">The page it should exist on.</param>
		private IDTextFrame CreateDiglotPrimaryFrame(InDesign.Page pg, IDTextFrame previousDiglotPrimaryFrame = null)
		{
			IDTextFrame tf = IDUtilities.GetFrameByLabel("body", pg, false);

			// if we don't have a primary diglot frame, we need to overright one
			if (tf == null)
			{
				// Check if the previous page's body frame has an overflow, and move it to the new page.
				if (previousDiglotPrimaryFrame != null && previousDiglotPrimaryFrame.NextTextFrame != null)
				{
					previousDiglotPrimaryFrame.IDNextTextFrame().Move(pg);
					tf = IDUtilities.GetFrameByLabel("body", pg, false);

					// The new frame would be at the previous page's geometry's coordinates, on the new page. So Override it with the 
					// overflow into the frame, then adjust it's geometric bounds to the new page's master default.
					tf.GeometricBounds = IDUtilities.FindMasterPageFrame(pg, "body", m_DocPrefsDGPrimary.RequiresIDME, m_DocPrefsDGPrimary.RTLPageBinding)
																			.GeometricBounds;
				}

				// This is reached when there was no previous frame, no next frame, or when the
				// label lookup after the move still failed.
				if (tf == null) // no overflow to pull over to the new page
				{
					IDTextFrame tfMaster = IDUtilities.FindMasterPageFrame(pg, "body", m_DocPrefsDGPrimary.RequiresIDME, m_DocPrefsDGPrimary.RTLPageBinding);

					// override the master page frame on this page
					tf = tfMaster.IDOverride(pg);
					IDBugFixUtilities.FixOverrideMasterPageItemBug(tfMaster, tf, pg);

					if (previousDiglotPrimaryFrame != null)
						tf.PreviousTextFrame = previousDiglotPrimaryFrame;
				}

				// set up frame defaults
				tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
				// This uses the offset recorded by the last AddPage or by the field's initial
				// value of 0; it is not recalculated here.
				tf.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Primary;
				tf.Label = "body";

				// apply object style
				IDUtilities.ApplyObjectStyleToObject(IDDoc, tf, "BodyFramePrimary");
			}

			return tf;
		}

		/// <summary>
		/// Makes sure this secondary body frame is present and is properly linked to the other frames on this page.
		/// </summary>
		/// <param name="pg">The page it should exist on.</param>
		private IDTextFrame CreateDiglotSecondaryFrame(InDesign.Page pg, IDTextFrame previousDiglotSecondaryFrame = null)
		{
			IDTextFrame tf = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pg, true);

			// if we don't have the secondary frame, we need to add one
			if (tf == null)
			{
				var tfMaster = IDUtilities.FindMasterPageFrame(pg, "body_DiglotSecondaryText", m_DocPrefsDGPrimary.RequiresIDME, m_DocPrefsDGPrimary.RTLPageBinding);
				tf = tfMaster.IDOverride(pg);
				IDBugFixUtilities.FixOverrideMasterPageItemBug(tfMaster, tf, pg);

				// set up frame defaults
				if (!m_DocPrefsDGSecondary.IsCJKJob)
				{
					tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
					tf.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Secondary;
				}

				tf.Label = "body_DiglotSecondaryText";

				// apply object style
				IDUtilities.ApplyObjectStyleToObject(IDDoc, tf, "BodyFrameSecondary");

				// thread and place it
				if (previousDiglotSecondaryFrame != null)
				{
					tf.PreviousTextFrame = previousDiglotSecondaryFrame;
				}
				else if (pg.Id != IDDoc.Pages.IDFirst().Id)
				{
					InDesign.Page prevPg = IDDoc.Pages.IDPrevious(pg);
					IDTextFrame tfPrevSequentialFrame = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", prevPg, true);
					tf.PreviousTextFrame = tfPrevSequentialFrame;
				}
			}

			return tf;
		}

		/// <summary>
		/// Makes sure the running header frame exists.
		/// </summary>
		/// <param name="pg">The page it is expected to exist on.</param>
		private void CreateHeaderFrame(InDesign.Page pg)
		{
			// The header style follows the running-header source: "head_Diglot" for secondary
			// text, "head" otherwise.
			PAPage.CreateHeaderFrame(pg, IDDoc, m_DocPrefsDGPrimary, Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders))
				.ParentStory.AppliedParagraphStyle = IDDoc.ParagraphStyles.IDItem(m_DocPrefsDGPrimary.DiglotRunningHeaderSource == DiglotRunningHeaderSources.SecondaryText ? "head_Diglot" : "head");
		}

        /// <summary>
        /// Make sure the running footer frame is present and has the footer paragraph style applied.
        /// </summary>
        /// <param name="pg"></param>
        private void CreateFooterFrame(InDesign.Page pg)
        {
			IDTextFrame footerFrame = PAPage.CreateFooterFrame(pg, IDDoc, m_DocPrefsDGPrimary, Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders));

			InDesign.ParagraphStyle idFooterStyle;
			// The "foot_Diglot" style must exist when page numbers come from the secondary text;
			// "foot" is looked up without a fallback.
			if (m_DocPrefsDGPrimary.DiglotPgNumSource == DiglotRunningHeaderSources.SecondaryText)
			{
				idFooterStyle = IDDoc.ParagraphStyles.IDItemOrNull("foot_Diglot");
				if (idFooterStyle == null)
				{
					throw new InvalidPADataException("Your document is missing the \"foot\" style. Create it again with a current version of Publishing Assistant.",
						"Your document is missing the \"foot\" style. Create it again with a current version of Publishing Assistant.".Loc());
				}
			}
			else
			{
				idFooterStyle = IDDoc.ParagraphStyles.IDItem("foot");
			}

			footerFrame.ParentStory.AppliedParagraphStyle = idFooterStyle;
		}

        /// <summary>
        /// Makes sure there is two note frames attached to the column frames. Any missing frames are created.
        /// </summary>
        /// <param name="pg">The page where the note frames should exist.</param>
        public void CreateNoteFrames(InDesign.Page pg)
        {
			IDTextFrame tfPrimary = null;
			IDTextFrame tfSecondary = null;
			CreateNoteFrames(pg, ref tfPrimary, ref tfSecondary);
		}

		/// <summary>
		/// Only note frames passed in as null are created; a non-null frame is left exactly as
		/// given.
		/// </summary>
		public void CreateNoteFrames(InDesign.Page pg, ref IDTextFrame tfPrimary, ref IDTextFrame tfSecondary)
		{
			double[] boundaries;

			double priBoundLeft = 0;

			// First test avoids launching a new Illustrator instance during validate when adjusting
			if (
				m_DocPrefsDGPrimary.RequiresIDME && m_DocPrefsDGPrimary.RTLPageBinding /* required only for diglots */
					&& (int)IDUtilities.IDScriptVersion < 6 && pg.Side == InDesign.idPageSideOptions.idRightHand /* maybe can be omitted?*/
			)
			{
				priBoundLeft = pg.IDBound(InDesign.IdBounds.IdLeft);
			}

			if (tfPrimary == null)
			{
				tfPrimary = pg.TextFrames.IDAdd();
				IDUtilities.SetStoryDirection(tfPrimary, m_DocPrefsDGPrimary);

				IDUtilities.ApplyObjectStyleToObject(IDDoc, tfPrimary, "NoteFramePrimary");

				boundaries = tfPrimary.IDGeometricBounds();

				// do the primary note frame first - it always has
				// the body above it
				boundaries[0] = m_DocPrefsDGPrimary.BodyFrameBottom;

				// put the top of this empty frame just above the columns it will eventually sit under
				boundaries[2] = boundaries[0] + IDUtilities.MinimumFrameHeightInRulerUnits(pg);

				// The body frame must already exist on the page; otherwise this lookup yields null
				// and reading its bounds fails.
				IDTextFrame tfPrimaryBody = IDUtilities.GetFrameByLabel("body", pg, false);

				boundaries[1] = priBoundLeft + tfPrimaryBody.IDGeometricBound(InDesign.IdBounds.IdLeft);

				boundaries[3] = priBoundLeft + tfPrimaryBody.IDGeometricBound(InDesign.IdBounds.IdRight);


				if (Preferences.IsCJKJob)
				{
					tfPrimary.ParentStory.StoryPreferences.IDSetFrameType((int)InDesign.idFrameTypeOptions.idTextFrameType);
				}

				tfPrimary.GeometricBounds = boundaries;
				tfPrimary.TextFramePreferences.MinimumFirstBaselineOffset = 0;
				// The page name is appended to the label so that each page's note frames can be
				// told apart from one another.
				tfPrimary.Label = "noteDGPrimary" + pg.Name;

				// send the note frame to the back so that it always flows after the body frame
				// this won't show up until you create an additional page and this page would then flow out to the second page
				tfPrimary.SendToBack();

				// reset OMA to what is in the preferences
				IDUtilities.SetupOMA(tfPrimary, m_DocPrefsDGPrimary, IDDoc);
			}

			if (tfSecondary == null)
			{
				tfSecondary = pg.TextFrames.IDAdd();
				IDUtilities.SetStoryDirection(tfSecondary, m_DocPrefsDGSecondary);

				IDUtilities.ApplyObjectStyleToObject(IDDoc, tfSecondary, "NoteFrameSecondary");

				boundaries = tfSecondary.IDGeometricBounds();

				// the secondary note frame also has
				// the body above it
				boundaries[0] = m_DocPrefsDGPrimary.BodyFrameBottom;

				// put the top of this empty frame just above the columns it will eventually sit under
				boundaries[2] = boundaries[0] + IDUtilities.MinimumFrameHeightInRulerUnits(pg);

				IDTextFrame tfSecondaryBody = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pg, true);

				boundaries[1] = priBoundLeft + tfSecondaryBody.IDGeometricBound(InDesign.IdBounds.IdLeft);

				boundaries[3] = priBoundLeft + tfSecondaryBody.IDGeometricBound(InDesign.IdBounds.IdRight);

				if (m_DocPrefsDGSecondary.IsCJKJob)
				{
					tfSecondary.ParentStory.StoryPreferences.IDSetFrameType((int)InDesign.idFrameTypeOptions.idTextFrameType);
				}

				tfSecondary.GeometricBounds = boundaries;
				tfSecondary.TextFramePreferences.MinimumFirstBaselineOffset = 0;
				tfSecondary.Label = "noteDGSecondary" + pg.Name;

				// send the note frame to the back so that it always flows after the body frame
				// this won't show up until you create an additional page and this page would then flow out to the second page
				tfSecondary.SendToBack();

				// reset OMA to what is in the preferences
				IDUtilities.SetupOMA(tfSecondary, m_DocPrefsDGSecondary, IDDoc);
			}
		}

		/// <summary>
		/// This protected method sets up the master pages of the document. It also creates the initial
		/// body frame on the first page.
		/// </summary>
		protected override void SetupMasterPages()
        {
            int mpPg;   // the master page index
            double[] cp = null; // the column positions
            double priBoundLeft = 0;

            // first test avoids launching a new Illustrator instance during validate when adjusting
            if (
				m_DocPrefsDGPrimary.RequiresIDME && m_DocPrefsDGPrimary.RTLPageBinding /* required only for diglots */
					&& (int)IDUtilities.IDScriptVersion < 6 && IDDoc.Pages.IDFirst().Side == InDesign.idPageSideOptions.idRightHand /* maybe can be omitted?*/
			)
            {
                priBoundLeft = IDDoc.Pages.IDFirst().IDBound(InDesign.IdBounds.IdLeft);
            }

			InDesign.MasterSpread idMasterSpread = IDDoc.MasterSpreads.IDFirst();
            // Both master-building methods assume exactly two master pages, indexed 1 and 2.
            if (idMasterSpread.Pages.Count != 2)
            {
                throw new InvalidPADataException("The first master spread of this document does not have two pages. You could check {0} to see if it has a problem.",
                    string.Format("The first master spread of this document does not have two pages. You could check {0} to see if it has a problem.".Loc(), "ObjectStylesMasterDoc.idml"));
            }

            for (mpPg = 1; mpPg <= 2; ++mpPg)
            {
				InDesign.Page mp = IDDoc.MasterSpreads.IDFirst().Pages.IDItem(mpPg);

                double diglotSecondaryProjectColWidth = 0;

                InitMasterPage(mp, mpPg, ref diglotSecondaryProjectColWidth, ref cp, false);

                // make the primary diglot body frame overlaying the 1st master page
				InDesign.TextFrame tfPDigBody = mp.TextFrames.Add(Type.Missing, InDesign.idLocationOptions.idUnknown);

                // the primary diglot body frame always goes above the notes
                double[] bdsPri = tfPDigBody.IDGeometricBounds();
                bdsPri[0] = mp.MarginPreferences.IDTop();
                bdsPri[2] = mp.IDBound(InDesign.IdBounds.IdBottom) - mp.MarginPreferences.IDBottom();

                if (mp.Side == InDesign.idPageSideOptions.idLeftHand)
                {
                    // On a left-hand page the margin named right is the inside one, next to the
                    // spine, so the primary frame runs from it to the primary width plus the
                    // outside margin.
                    bdsPri[1] = mp.MarginPreferences.IDRight();
                    bdsPri[3] = cp[1] + m_DocPrefsDGPrimary.OutsideMargin;
                }
                else
                {
                    bdsPri[1] = priBoundLeft + mp.MarginPreferences.IDLeft();
                    bdsPri[3] = priBoundLeft + cp[1] + m_DocPrefsDGPrimary.InsideMargin;
                }

                tfPDigBody.Label = "body";
                tfPDigBody.GeometricBounds = bdsPri;

                // set up frame defaults
                tfPDigBody.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
                tfPDigBody.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Primary;

                // make the secondary diglot body frame
				InDesign.TextFrame tfSDigBody = mp.TextFrames.Add(Type.Missing, InDesign.idLocationOptions.idUnknown);

                // the secondary diglot body frame always goes above the notes
                double[] bdsSec = tfSDigBody.IDGeometricBounds();
                bdsSec[0] = mp.MarginPreferences.IDTop();
                bdsSec[2] = mp.IDBound(InDesign.IdBounds.IdBottom) - mp.MarginPreferences.IDBottom();

                if (mp.Side == InDesign.idPageSideOptions.idLeftHand)
                {
                    // On a left-hand page the secondary column is measured back from the page's
                    // right edge by the margin named left.
                    bdsSec[1] = mp.IDBound(InDesign.IdBounds.IdRight) - mp.MarginPreferences.IDLeft() - diglotSecondaryProjectColWidth;
                    bdsSec[3] = mp.IDBound(InDesign.IdBounds.IdRight) - mp.MarginPreferences.IDLeft();
                }
                else
                {
                    // Subtracting the page's left bound from its right bound gives the page width,
                    // so the right-hand edge is taken relative to the page; the binding shift is
                    // then added.
                    bdsSec[1] = priBoundLeft + mp.IDBound(InDesign.IdBounds.IdRight) -
                        mp.IDBound(InDesign.IdBounds.IdLeft) - mp.MarginPreferences.IDRight() - diglotSecondaryProjectColWidth;
                    bdsSec[3] = priBoundLeft + mp.IDBound(InDesign.IdBounds.IdRight) -
                        mp.IDBound(InDesign.IdBounds.IdLeft) - mp.MarginPreferences.IDRight();
                }

                tfSDigBody.Label = "body_DiglotSecondaryText";
                tfSDigBody.GeometricBounds = bdsSec;

                // set up frame defaults
                tfSDigBody.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
                tfSDigBody.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Secondary;
            }

            // set the master spread actually applied to the document
            IDDoc.Pages.IDFirst().AppliedMaster = idMasterSpread;
        }

		private void InitMasterPage(InDesign.Page mp, int mpPgNum, ref double diglotSecondaryProjectColWidth, ref double[] cp, bool mirroredMasters)
		{
			double priColWidth;

			// get rid of all the frames on the master spread in case they changed
			for (int i = mp.TextFrames.Count; i >= 1; i--)
			{
				var tF = mp.TextFrames.IDItem(i);
				if (tF.Label.StartsWith("body", StringComparison.OrdinalIgnoreCase))
					tF.Delete();
			}

			// make sure one column per page
			mp.MarginPreferences.ColumnCount = 1;

			// if we're doing cjk, we require a top to bottom layout
			if (PAGlobal.IDVersion.IDRegion == IDRegions.CJK)
			{
				if (m_DocPrefsDGPrimary.IsCJKJob)
				{
					mp.MarginPreferences.ColumnDirection = m_DocPrefsDGPrimary.CJKLayout;
				}
				else if ((int)IDUtilities.IDScriptVersion > 5)
				{
					// a primary language that is not cjk keeps a horizontal column direction
					mp.MarginPreferences.ColumnDirection = InDesign.idHorizontalOrVertical.idHorizontal;
				}
			}

			// fix the page margins
			mp.MarginPreferences.Bottom = m_DocPrefsDGPrimary.PageHeight - m_DocPrefsDGPrimary.BodyFrameBottom;
			mp.MarginPreferences.Left = m_DocPrefsDGPrimary.InsideMargin;
			mp.MarginPreferences.Right = m_DocPrefsDGPrimary.OutsideMargin;
			mp.MarginPreferences.Top = m_DocPrefsDGPrimary.BodyFrameTop;

			// In the mirrored layout the secondary width is calculated only for master page 1, and
			// the value kept in the ref parameter is reused for page 2. The non-mirrored layout
			// recalculates it for each page.
			if (mirroredMasters == true && mpPgNum == 1 || mirroredMasters == false)
			{
				//Calculate the width of the secondary project column based on the user's wish
				if (m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth.Trim() == "0"
						|| m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth.Trim() == ""
						|| m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth.Contains("%"))
				{
					double d = m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth.ParseDoublePercent();
					if (d == 0)
						d = 50;

					diglotSecondaryProjectColWidth = (mp.IDBound(InDesign.IdBounds.IdRight) -
							mp.IDBound(InDesign.IdBounds.IdLeft) -
							m_DocPrefsDGPrimary.InsideMargin - m_DocPrefsDGPrimary.OutsideMargin - m_DocPrefsDGPrimary.ColumnGutter) *
							(d / 100);
				}
				else
				{
					// Any other value is taken as a length in millimetres and converted to ruler
					// units.
					diglotSecondaryProjectColWidth = m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth.ConvertStringValueToUnits(MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, IDDoc);
				}

				// modulus fit the col width in the CJK case
				if (m_DocPrefsDGSecondary.IsCJKJob)
				{
					// For a CJK secondary, the width is fitted to a whole multiple of the font
					// size so that each line holds whole characters.
					diglotSecondaryProjectColWidth = MathUtilities.ModulusFit(0, diglotSecondaryProjectColWidth, m_DocPrefsDGSecondary.DefaultFontSize, 0.01);
				}
			}

			// now we need to set the column divisions
			cp = mp.MarginPreferences.IDColumnsPositions();

			// primary column width is: the page width - the primary inside margin - the secondary col width - the outside margin - the gutter width
			priColWidth = (mp.IDBound(InDesign.IdBounds.IdRight) - mp.IDBound(InDesign.IdBounds.IdLeft) -
					m_DocPrefsDGPrimary.InsideMargin -
					m_DocPrefsDGPrimary.OutsideMargin -
					diglotSecondaryProjectColWidth -
					m_DocPrefsDGPrimary.ColumnGutter);
			if (m_DocPrefsDGPrimary.IsCJKJob)
			{
				// modulus fit the primary column width in the CJK case
				priColWidth = MathUtilities.ModulusFit(0, priColWidth, m_DocPrefsDGPrimary.DefaultFontSize, 0.0000000001);
			}
			// cp[1] ends up holding the primary column width rather than a position; the frame
			// bounds built from it add a margin to get the edge.
			cp[1] = priColWidth;

			// now set the columns positions
			if (!mirroredMasters)
				mp.MarginPreferences.ColumnsPositions = cp;
		}

		/// <summary>
		/// Sets up the master pages for the layout with the primary text in the outside column.
		/// </summary>
		private void SetupMasterPagesMirrored()
        {
            double[] cp = null; // the column positions

            double diglotSecondaryProjectColWidth = 0;
            double priBoundLeft = 0;
            IDTextFrame priFrame = null;
            IDTextFrame secFrame = null;


            // first test avoids launching a new Illustrator instance during validate when adjusting
            if (
				m_DocPrefsDGPrimary.RequiresIDME && m_DocPrefsDGPrimary.RTLPageBinding /* required only for diglots */
					&& (int)IDUtilities.IDScriptVersion < 6 && IDDoc.Pages.IDFirst().Side == InDesign.idPageSideOptions.idRightHand /* maybe can be omitted?*/
			)
            {
                priBoundLeft = IDDoc.Pages.IDFirst().IDBound(InDesign.IdBounds.IdLeft);
            }
            // now go find the master page (the one with the generic body frame)
            InDesign.MasterSpread idMaster = IDDoc.MasterSpreads.IDFirst();

            for (int i = 1; i <= 2; i++)
            {
                InDesign.Page mp = IDDoc.MasterSpreads.IDFirst().Pages.IDItem(i);

                InitMasterPage(mp, i, ref diglotSecondaryProjectColWidth, ref cp, true);

                //First we create the primary text frames
				IDTextFrame tfPDigBody = mp.TextFrames.IDAdd();

                //Creating the bounds on which the text frame should be placed
                double[] gBoundsPri = tfPDigBody.IDGeometricBounds();


                //Determine the top and bottom and subtract the left and right space values
                gBoundsPri[0] = mp.MarginPreferences.IDTop();
                gBoundsPri[2] = mp.IDBound(InDesign.IdBounds.IdBottom) - mp.MarginPreferences.IDBottom();


                if (mp.Side == InDesign.idPageSideOptions.idLeftHand)
                {
                    gBoundsPri[1] = mp.MarginPreferences.IDRight();
                    gBoundsPri[3] = cp[1] + m_DocPrefsDGPrimary.OutsideMargin;
                }
                else
                {
                    gBoundsPri[3] = priBoundLeft + mp.IDBound(InDesign.IdBounds.IdRight) - mp.IDBound(InDesign.IdBounds.IdLeft)
                        - mp.MarginPreferences.IDRight();
                    // On a right-hand page the mirrored primary frame is anchored to the outside
                    // margin, and its left edge is its right edge less the primary width.
                    gBoundsPri[1] = gBoundsPri[3] - cp[1];
                }


                // Adding label and bounds
                tfPDigBody.Label = "body";
                tfPDigBody.GeometricBounds = gBoundsPri;

                //Setting the frame defaults
                tfPDigBody.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
                tfPDigBody.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Primary;

                if (i == 1)
                {
                    priFrame = tfPDigBody;
                }
                else
                {
                    // The page-2 frames are threaded onto the page-1 frames on the master itself,
                    // so each story runs across the spread.
                    priFrame.NextTextFrame = tfPDigBody;
                }

                //Now the Secondary Frame so on
				IDTextFrame tfSDigBody = mp.TextFrames.IDAdd();
                //Creating the bounds on which the text frame should be placed
                double[] gBoundsSec = tfSDigBody.IDGeometricBounds();

                gBoundsSec[0] = mp.MarginPreferences.IDTop();
                gBoundsSec[2] = mp.IDBound(InDesign.IdBounds.IdBottom) - mp.MarginPreferences.IDBottom();

                // the secondary diglot body frame always goes above the notes
                if (mp.Side == InDesign.idPageSideOptions.idLeftHand)
                {
                    gBoundsSec[1] = mp.IDBound(InDesign.IdBounds.IdRight) - mp.MarginPreferences.IDLeft() - diglotSecondaryProjectColWidth;
                    gBoundsSec[3] = mp.IDBound(InDesign.IdBounds.IdRight) - mp.MarginPreferences.IDLeft();
                }
                else
                {
                    // On a right-hand page the mirrored secondary column sits against the inside
                    // margin, with its width taken from the value calculated for master page 1.
                    gBoundsSec[1] = mp.MarginPreferences.IDLeft() + priBoundLeft;
                    gBoundsSec[3] = gBoundsSec[1] + diglotSecondaryProjectColWidth;
                }

                // Adding label and bounds
                tfSDigBody.Label = "body_DiglotSecondaryText";
                tfSDigBody.GeometricBounds = gBoundsSec;
                //Setting the frame defaults
                tfSDigBody.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
                tfSDigBody.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Secondary;

                if (i == 1)
                {
                    secFrame = tfSDigBody;
                }
                else
                {
                    secFrame.NextTextFrame = tfSDigBody;
                }
            }

            // set the master spread actually applied to the document
            IDDoc.Pages.IDFirst().AppliedMaster = idMaster;
        }

		private bool SetupCreatedPages(OperationOptions options)
		{
			// The story lengths start at 1, not 0, so the later division by them is never a
			// division by zero.
			long stryPriLen = 1;
			long strySecLen = 1;
			var useProgressDeterminate = true;

            // scan the pages and create any frames needed for the body text
            // make sure every text frame is labeled as a "body" type text frame
            // primary or secondary
            // put in header/footer frames, if missing and initialize them with
            // running header/footer markers
            InDesign.Page pg = IDDoc.Pages.IDFirst();
			IDTextFrame tf_DiglotSecondary = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pg, true);
			IDTextFrame tf_DiglotPrimary = IDUtilities.GetFrameByLabel("body", pg, false);

			if (m_DocPrefsDGPrimary.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
			{
				// Counting pages would be slow here, so the progress follows
				// the position within the two stories instead.
				ProgressFormSetMax(1000, DocFileName + ": Adding Header/Note frames to each page", DocFileName + ": " + "Adding Header/Note frames to each page".Loc());
				// In the mirrored layout both first-page body frames must exist, because the story
				// lengths read here are used as divisors for progress.
				stryPriLen = tf_DiglotPrimary.ParentStory.Length;
				strySecLen = tf_DiglotSecondary.ParentStory.Length;
				useProgressDeterminate = false;
			}
			else
			{
				ProgressFormSetMax(IDDoc.Pages.Count, DocFileName + ": Adding Header/Note frames to each page", DocFileName + ": " + "Adding Header/Note frames to each page".Loc());
			}

			// process pages one at a time until we have seen them all
			int pgCount = 1;
			// create all the frames and process so that we can determine the
			// body frame text sizes
			while (true)
            {
                CancelUtilities.CheckCancel();

				// Only the last "body" and the last secondary frame on the page are reported.
				// Unlabelled frames are labelled "body" on the way.
				LabelBodyFrames(pg, out IDTextFrame tfPriBody, out IDTextFrame tfSecBody);

				// if either body frame is missing, we've attempted
				// to process more pages than there are text frames
				// so we can exit the loop
				if (tfPriBody == null && tfSecBody == null)
				{
					// we've go bogus frames on the last page or excess
					// empty pages so we should remove them
					while (pg.Id != IDDoc.Pages.IDLast().Id)
					{
						InDesign.Page pgD = pg;
						pg = IDDoc.Pages.IDNext(pg);
						pgD.Delete();
					}
					pg.Delete();
					break;
				}

				if (tfPriBody == null)
                {
                    tf_DiglotPrimary = CreateDiglotPrimaryFrame(pg, tf_DiglotPrimary);
				}

				if (tfSecBody == null)
                {
                    tf_DiglotSecondary = CreateDiglotSecondaryFrame(pg, tf_DiglotSecondary);
				}
				else
				{
					tf_DiglotSecondary = tfSecBody;
				}

				m_DGPage = DGPage.Create(this, pg, options);

				// might have to get rid of some empty pages at the end if the frames really overflow
				// because it is impossible to do that now
				HandlePotentialInfiniteOverFlow(IDUtilities.GetFrameByLabel("body", pg, false), pg, options);
				HandlePotentialInfiniteOverFlow(tf_DiglotSecondary, pg, options);

				// is this the last page? -- check by id
				if (pg.Id == IDDoc.Pages.IDLast().Id)
				{
					// check whether the last page overflows and
					// if not all the text may be on the page, 
					// so we are done
					if (!m_DGPage.OverflowsWithoutNextLink())
						break;

					// The primary reference is refreshed from the last page before AddPage, so the
					// new page links to the frame that actually holds the overflow.
					tf_DiglotPrimary = IDUtilities.GetFrameByLabel("body", pg, false);

					AddPage(options, ref tf_DiglotPrimary, ref tf_DiglotSecondary);

					// AddPage may change the active page; this restores it to the page being
					// processed.
					IDUtilities.MySetActivePage(pg);
				}

				// process the next page - move to it
				pg = IDDoc.Pages.IDNext(pg);

				if (useProgressDeterminate)
					ProgressFormSetValue(pgCount);
				else
					UpdateProgressBar_ErrorMasked(pg, tf_DiglotSecondary, stryPriLen, strySecLen);

				pgCount++;
			}

            CancelUtilities.CheckCancel();

			return true;
		}

		private void UpdateProgressBar_ErrorMasked(InDesign.Page pg, IDTextFrame tfPreviousDiglotSecondaryFrame, long stryPriLen, long strySecLen)
		{
			IDTextFrame tfPrimaryFrame = IDUtilities.GetFrameByLabel("body", pg, false);
			double percPriStory = 1000;
			// An empty frame counts as fully done (1000). For example, if the last character is at
			// index 250 of 1000 in the primary story and at index 400 in the secondary story,
			// progress is min(250, 400) = 250.
			if (tfPrimaryFrame.Characters.Count > 0)
			{
				long priIdx = tfPrimaryFrame.Characters.IDLast().Index;
				percPriStory = (1000L * priIdx) / (double)stryPriLen;
			}

			double percSecStory = 1000;
			if (tfPreviousDiglotSecondaryFrame.Characters.Count > 0)
			{
				long secIdx = tfPreviousDiglotSecondaryFrame.Characters.IDLast().Index;
				percSecStory = (1000L * secIdx) / (double)strySecLen;
			}

			// The value is at most 1000, so the conversion to Int16 cannot overflow.
			ProgressFormSetValue(Convert.ToInt16(Math.Min(percPriStory, percSecStory)));
		}

		private void HandlePotentialInfiniteOverFlow(IDTextFrame tf, InDesign.Page pg, OperationOptions options)
		{
			// This branch applies only to a frame that is empty yet still overflowing, meaning the
			// text before it never reached it. Any frame holding text is left untouched.
			if (tf.IDContents() == "" && tf.Overflows)
			{
				// this section only dives back to the last frame of the story that has text,
				// stopping at the first page of the document
				while (true)
				{
					// This walks back through the thread to the last frame holding text. It stops
					// at the first page so that the walk cannot run past the start of the
					// document.
					if (tf.IDContents().Length > 0 || IDUtilities.MyParentPage(tf).Id == IDDoc.Pages.IDFirst().Id)
						break;
					tf = tf.IDPreviousTextFrame();
				}

				InDesign.Story iDstory = tf.ParentStory;

				// Finish this because there is no text to dig at the end anyway
				if (string.IsNullOrWhiteSpace(iDstory.IDContents()))
					return;

				// In the case of a story where all frames are overflowed THEN we need to dig the last paragraph
				// But in the normal case, HandlePotentialInfiniteOverFlow() is called while adding a frame, and
				// the page is frameless, so there's no last paragraph, and also no lastline. In this case we also
				// need to dig from the end of the story.
				InDesign.Paragraph iDparagraph = tf.IDContents() == "" ? iDstory.Paragraphs.IDFirst() : tf.Paragraphs.IDLast();


				InDesign.Line lastLine;
				while (true)
				{
					// We only want to dig until there's text in the paragraph... not further
					lastLine = iDparagraph.Lines.IDLast();
					// This stops at the first non-blank paragraph whose last line is in no frame,
					// meaning it is the paragraph that is hidden by overflow. If none exists,
					// IDNext runs past the end of the story.
					if (lastLine.IDParentTextFrames().Count == 0 && !string.IsNullOrWhiteSpace(iDparagraph.IDContents()))
						break;
					iDparagraph = iDstory.Paragraphs.IDNext(iDparagraph);
				}

				do
				{
					// The size drops by 0.5 pt per pass. At 0.75 pt or below, the paragraph is
					// reported as unfittable instead of shrunk further. For example, a 10 pt
					// paragraph can go through 18 reductions, down to 1.0 and then 0.5, before
					// this throws.
					if (!(iDparagraph.IDPointSize() > 0.75))
					{
						string message = string.Format("The following paragraph doesn't fit in the column. Try adjusting the style (\"{0}\") or hyphenation or column widths. The contents of the paragraph are: \"{1}\".",
							iDparagraph.IDAppliedParagraphStyle().Name,
							iDparagraph.IDContents().Trim());


						string localizedMessage2 = string.Format("The following paragraph doesn't fit in the column. Try adjusting the style (\"{0}\") or hyphenation or column widths. The contents of the paragraph are: \"{1}\".".Loc(),
							iDparagraph.IDAppliedParagraphStyle().Name,
							iDparagraph.IDContents().Trim());


						throw new InvalidPADataException(message, localizedMessage2);
					}

					iDparagraph.PointSize = iDparagraph.IDPointSize() - 0.5;
				}
				while (lastLine.IDParentTextFrames().Count <= 0);

				// After a successful shrink the change is logged, but the operation does not fail.
				string englishMessage = "Reduced the pointsize of following paragraph to keep it visible:  " + iDparagraph.IDContents();
				string localizedMessage = "Reduced the pointsize of following paragraph to keep it visible:".Loc() + "\r\n\r\n" + iDparagraph.IDContents();
				LogError(englishMessage, localizedMessage, "Adjust Diglot".Loc(), pg, options);
			}
		}

		private void LabelBodyFrames(InDesign.Page pg, out IDTextFrame priBody, out IDTextFrame secBody)
		{
			priBody = null;
			secBody = null;

			for (int tFI = 1; tFI <= pg.TextFrames.Count; tFI++)
			{
				IDTextFrame tf = pg.TextFrames.IDItem(tFI);

				// Frames without a label are treated as primary body frames.
				if (tf.Label.Length == 0)
				{
					tf.Label = "body";

					//Flow anywhere does not always set this flag properly
					if (tf.TextFramePreferences.UseFixedColumnWidth != true)
						tf.TextFramePreferences.UseFixedColumnWidth = true;
				}

				// this check makes sure even if there are several overflow text frames
				// on this page, only the last one of each type is returned
				if (tf.Label == "body")
				{
					priBody = tf;
					IDUtilities.ApplyObjectStyleToObject(IDDoc, priBody, "BodyFramePrimary");
				}
				else if (tf.Label == "body_DiglotSecondaryText")
				{
					secBody = tf;
					IDUtilities.ApplyObjectStyleToObject(IDDoc, secBody, "BodyFrameSecondary");
				}
			}
		}

		/// <summary>
		/// This protected method places the text files into the two diglot input streams.
		///
		/// The sole body frame on the first page is resized to account for the primary/secondary language mix.
		/// The primary language is presumed to be entirely on the left of each page.
		/// </summary>
		/// <param name="introDGPrimary">A tagged text file containing tagged text for a localizable introduction formatted for the primary language.</param>
		/// <param name="bodyDGPrimary">A tagged text file containing the main local-language bible text formatted for the primary language.</param>
		/// <param name="introDGSecondary">A tagged text file containing tagged text for a localizable introduction formatted for the secondary language.</param>
		/// <param name="bodyDGSecondary">A tagged text file containing the main local-language bible text formatted for the secondary language.</param>
		private void PlaceFiles(string introDGPrimary, string bodyDGPrimary, string introDGSecondary, string bodyDGSecondary)
		{
			IDTextFrame tfPrimaryFrame = null;
			InDesign.Story story;
			IDTextFrame tfSecondaryFrame = null;

			ProgressFormSetMax(2, $"{DocFileName}: Flowing the body text into the document", $"{DocFileName}: {"Flowing the body text into the document".Loc()}");
            ProgressFormSetValue(1);

			// The combined files are deleted and rebuilt on every create, so stale output from an
			// earlier run is never placed. The secondary file sits in the import folder name with
			// "Diglot" appended.
			string sFileCombinedPrimary = $"{m_JobPrimary.ImportDirectory}\\{DocFileName}_combo.txt";
			string sFileCombinedSecondary = $"{m_JobPrimary.ImportDirectory}Diglot\\{DocFileName}_combo.txt";

			// File.Delete does not throw when the file is absent.
			File.Delete(sFileCombinedPrimary);
			File.Delete(sFileCombinedSecondary);

			TaggedTextUtilities.ConcatTaggedTextFiles(introDGPrimary, bodyDGPrimary, sFileCombinedPrimary);
			TaggedTextUtilities.ConcatTaggedTextFiles(introDGSecondary, bodyDGSecondary, sFileCombinedSecondary);

			// this primary body frame always resides on the first page of the document
			InDesign.Page pgFirst = IDDoc.Pages.IDFirst();
			InDesign.Page pgSave = pgFirst;

			if (m_DocPrefsDGPrimary.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
			{
				// we need to override the first page frame
				for (int i = pgFirst.IDMasterPageItems().Count; i >= 1; i--)
				{
					var idPgItem = pgFirst.IDMasterPageItems().IDItem(i);
					if (IDO.Label(idPgItem) == "body")
					{
						// In the mirrored layout the first-page frames come from overriding the
						// master items. The loop counts down because each override removes an item
						// from the master item collection.
						tfPrimaryFrame = new IDTextFrame(IDO.Override(idPgItem, pgFirst), false);
						IDBugFixUtilities.FixOverrideMasterPageItemBug(idPgItem, tfPrimaryFrame, pgFirst);
					}
					else if (IDO.Label(idPgItem) == "body_DiglotSecondaryText")
					{
						tfSecondaryFrame = new IDTextFrame(IDO.Override(idPgItem, pgFirst), false);
						IDBugFixUtilities.FixOverrideMasterPageItemBug(idPgItem, tfSecondaryFrame, pgFirst);
					}
				}

				try
				{
					IDUtilities.SetHarfBuzz(m_DocPrefsDGPrimary.HarfBuzz);
					story = IDUtilities.MyTextFramePlace(tfPrimaryFrame, sFileCombinedPrimary);
				}
				catch (COMException e)
				{
					// COM error code 2 from the place call is turned into a quiet cancel; any
					// other COM error propagates.
					if (e.ErrorCode == 2)
						throw new QuietPACancel("The user cancelled the place operation.");

					throw;
				}

				// On CS4 the ID script thinks the placement is complete when really it is just driving the layout                
				// We trap this by waiting while our body frame says it is overflowing
				if (PAGlobal.IDVersion.IDRelease == IDReleases.CS4)
				{
					// For CS4 only, the loop waits until the primary frame stops overflowing, with
					// no upper bound. It runs only if the place already produced more than one
					// page.
					IDBugFixUtilities.IDSleep(625);
					if (IDDoc.Pages.Count > 1)
					{
						while (tfPrimaryFrame.Overflows == true)
						{
							IDBugFixUtilities.IDSleep(125);
						}
					}
				}

				story.Label = DocFileName + "_body_primary"; // the promised story label

				// make sure the story and pages all have the right directionality
				IDUtilities.SetStoryDirection(tfPrimaryFrame, m_DocPrefsDGPrimary);
				IDUtilities.SetDefaultParaDirection(IDDoc, m_DocPrefsDGPrimary);

				// restore the 1st baseline minimum that was overriden by the cs4 bug work-a-round
				tfSecondaryFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
				tfSecondaryFrame.TextFramePreferences.MinimumFirstBaselineOffset = this.m_FirstBaselineOffset_Secondary;
			}
			else
			{
				// since we can't use methods off of the theFirstPage for the problem areas
				double[] upperLeftInsideCorner = new double[] { pgFirst.MarginPreferences.IDLeft(), pgFirst.MarginPreferences.IDTop() };

				// this could be anywhere on the page
				try
				{
					IDUtilities.SetHarfBuzz(m_DocPrefsDGPrimary.HarfBuzz);
					// In the other layout the text is placed at the margin corner. The first text
					// frame on the page is then taken as the primary frame and the secondary frame
					// is created from the master.
					story = IDUtilities.MyPagePlace(pgFirst, sFileCombinedPrimary, upperLeftInsideCorner);
				}
				catch (COMException e)
				{
					if (e.ErrorCode == 2)
						throw new QuietPACancel("The user cancelled this operation.");

					throw;
				}

				story.Label = DocFileName + "_body_primary";

				// This depends on the newly placed frame being first in the page's text-frame
				// collection.
				tfPrimaryFrame = pgFirst.TextFrames.IDFirst();

				IDUtilities.SetStoryDirection(tfPrimaryFrame, m_DocPrefsDGPrimary);
				IDUtilities.SetDefaultParaDirection(IDDoc, m_DocPrefsDGPrimary);
				tfSecondaryFrame = CreateDiglotSecondaryFrame(pgFirst);
			}

			// make the hidden version of the intro text on the first page in diglot
			IDUtilities.SetupHiddenIntroFrame(pgFirst, introDGPrimary, m_DocPrefsDGPrimary, tfPrimaryFrame.IDGeometricBounds());

            // remember the page count before the secondary text is placed
            int tfDigFrameCnt = IDDoc.Pages.Count;

			// flow the secondary body text into the secondary body frame on the first page
			try
			{
				// The secondary text is placed with the secondary shaping setting, so this must
				// come after the primary place and the hidden intro frame, which rely on the
				// primary setting.
				IDUtilities.SetHarfBuzz(m_DocPrefsDGSecondary.HarfBuzz);
				story = IDUtilities.MyTextFramePlace(tfSecondaryFrame, sFileCombinedSecondary);
			}
			catch (COMException e)
			{
				if (e.ErrorCode == 2)
					throw new QuietPACancel("The user cancelled this operation.");

				throw;
			}

            // seems to be needed for layout to correctly finish
            if (PAGlobal.IDVersion.IDRelease == IDReleases.CS4)
            {
                IDBugFixUtilities.IDSleep(625);
                // The wait runs only if placing the secondary text added pages. Comparing against
                // the count saved before the place keeps pages added for the primary text from
                // triggering it.
                if (IDDoc.Pages.Count > tfDigFrameCnt)
                {
                    // This loop has no timeout. It keeps polling for as long as the secondary
                    // frame reports overflow.
                    while (tfSecondaryFrame.Overflows == true)
                    {
                        IDBugFixUtilities.IDSleep(125);
                    }
                }
            }

            // the story stream in the text frame we just got is given an appropriate name
            story.Label = DocFileName + "_body_secondary";

			CancelUtilities.CheckCancel();

            ProgressFormSetValue(2);

			CancelUtilities.CheckCancel();

			IDUtilities.MySetActivePage(pgSave);

			ProgressFormSetValue(5);
			IDUtilities.MySetActivePage(pgSave);

			CancelUtilities.CheckCancel();
		}

		/// <summary>
		/// This routine returns true if either of the two frames overflow on the passed in page.
		/// If there is any overflow, we cannot proceed because the text will be long lost.
		/// As an aid to the user a message box is shown indicating that an overflow has occurred.
		/// </summary>
		/// <param name="dgPage">The page to check for overflows - it must have at least two columns.</param>
		/// <param name="pg">The page this validation is currently checking.</param>
		/// <returns><c>true</c> if there are no overflows.</returns>
		private bool ValidateOverflows(DGPage dgPage, InDesign.Page pg, OperationOptions options)
        {
            if (dgPage.OverflowsWithoutNextLink())
            {
                LogError("It appears that some of the primary body text on this page does not fit and has not been flowed onto the next page.",
                    "It appears that some of the primary body text on this page does not fit and has not been flowed onto the next page.".Loc(),
                    "Validate Document".Loc(), pg, options);
                return false;
            }
            return true;
        }

		/// <summary>
		/// Draws a vertical rule in the gutter between the two body columns of a page.
		/// </summary>
		/// <param name="pg">The page to draw the rule on.</param>
		/// <param name="iddoc">The document holding the page.</param>
		/// <param name="docPrefs">The document preferences.</param>
		/// <param name="ruleTop">The top of the rule; a negative value means the top margin.</param>
		private static void CreateGutterRule(InDesign.Page pg, InDesign.Document iddoc, PADocPreferences docPrefs, double ruleTop = -1)
		{
			// A negative top, which is the default, means the rule starts at the top margin.
			if (ruleTop < 0)
				ruleTop = pg.MarginPreferences.IDTop();

			if (docPrefs.ColumnGutterRule)
			{
				InDesign.GraphicLine gutterLine = pg.GraphicLines.Add(Type.Missing, InDesign.idLocationOptions.idUnknown, Type.Missing);

				double[] bounds = gutterLine.IDGeometricBounds();
				bounds[0] = ruleTop;
				bounds[2] = pg.IDBound(InDesign.IdBounds.IdBottom) - pg.MarginPreferences.IDBottom();

				double leftEdge;
				double rightEdge;
				// Left-hand pages, and the primary-on-the-left layout on all pages, have the
				// primary body on the left; otherwise the secondary body is on the left.
				if (pg.Side == InDesign.idPageSideOptions.idLeftHand || docPrefs.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInLeftColumn)
				{
					leftEdge = IDUtilities.GetFrameByLabel("body", pg, false).IDGeometricBound(InDesign.IdBounds.IdRight);
					rightEdge = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pg, true).IDGeometricBound(InDesign.IdBounds.IdLeft);
				}
				else
				{
					leftEdge = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pg, true).IDGeometricBound(InDesign.IdBounds.IdRight);
					rightEdge = IDUtilities.GetFrameByLabel("body", pg, false).IDGeometricBound(InDesign.IdBounds.IdLeft);
				}

				// the rule sits in the middle of the gutter
				bounds[1] = leftEdge + (rightEdge - leftEdge) / 2;
				bounds[3] = bounds[1];
				gutterLine.GeometricBounds = bounds;

				// The stroke is set on the object style only when applying "GutterRule" returns
				// true.
				if (IDUtilities.ApplyObjectStyleToObject(iddoc, gutterLine, "GutterRule"))
				{
					iddoc.ObjectStyles.IDItem("GutterRule").StrokeColor = iddoc.Swatches["Black"];
					iddoc.ObjectStyles.IDItem("GutterRule").StrokeWeight = 0.5;
					iddoc.ObjectStyles.IDItem("GutterRule").EnableStroke = true;
				}

				gutterLine.Label = "gutter";
				// The rule is sent behind the other items so that it never covers text.
				gutterLine.SendToBack();
			}
		}

		/// <summary>
		/// This protected method adjusts the size down of all the text to ensure the frame is completely filled.
		/// To do that we need to work our way down one line at a time, in case we end up in a position where there
		/// is a huge white space on the column somewhere and no more adjustment needs to be made.
		/// If the page is empty and the last page of the document, it is deleted.
		/// </summary>
		/// <param name="page">The page to adjust sizes.</param>
		/// <returns><c>false</c> iff there was any error.</returns>
		private bool DoAdjustPage(InDesign.Page page, DGPage dgPage, OperationOptions options)
        {
            bool success = dgPage.AdjustPage(options);
			dgPage.AdjustGutterRule(true);

			if (options.HandleHeaders)
				dgPage.UpdateHeaderFooter(options);

            // remove empty pages at the end of the document (except the initial page)
            // Make sure not to include the last page of the document
            if (success && page.Id != IDDoc.Pages.IDLast().Id && !dgPage.Overflows())
            {
				while (page.Id != IDDoc.Pages.IDLast().Id)
				{
					InDesign.Page newPage = IDDoc.Pages.IDLast();
					var newDGPage = DGPage.Create(this, newPage, options);
					// Deleting stops at the first trailing page that holds content or cannot be
					// wrapped.
					if (newDGPage == null || !newDGPage.PageIsEmpty())
						break;

					newPage.Delete();
				}
            }

            // An empty last page is deleted unless it is the first page; the active diglot page
            // then moves back one page.
            if (dgPage.PageIsEmpty() && page.Id != IDDoc.Pages.IDFirst().Id && page.Id == IDDoc.Pages.IDLast().Id)
            {
                InDesign.Page pgOld = page;
				// save good page to switch to after deletion
				page = IDDoc.Pages.IDPrevious(page);
                pgOld.Delete();
				m_DGPage = DGPage.Create(this, page, options);
				CancelUtilities.CheckCancel();
            }

            return success;
        }

        /// <summary>
        /// Retrieves simple white space data from the two Diglot body frames of a document.
        /// </summary>
        /// <param name="data">The original PA white space input data from which the output data is entirely derived.</param>
        protected override void WhiteSpaceReport(WhiteSpaceData data)
        {
			InDesign.Page thePage = IDDoc.Pages.IDFirst();
			m_DGPage = DGPage.Create(this, thePage, new OperationOptions());

			CancelUtilities.ProgressCancel = false;

			// Starting at the first page, this maximum equals the page count.
			ProgressFormSetMax(IDDoc.Pages.Count - (thePage.PageValue() - IDDoc.Pages.IDFirst().PageValue()), $"{DocFileName}: Generating Diglot White Space Report", $"{DocFileName}: {"Generating Diglot White Space Report".Loc()}");

			while (true)
			{
				// pass the abstracted details over to the static that handles the specifics
				m_DGPage.CalculateWhiteSpace(data);

				CancelUtilities.CheckCancel();
				if (thePage.Id == IDDoc.Pages.IDLast().Id)
					break;

				thePage = IDDoc.Pages.IDNext(thePage);
				m_DGPage = DGPage.Create(this, thePage, new OperationOptions());
				ProgressFormSetValue(thePage.PageValue() - IDDoc.Pages.IDFirst().PageValue());
				CancelUtilities.CheckCancel();
			}
		}

        /// <summary>
        /// This protected method provides common code that performs a specific action on
        /// each page starting with a specified page.
        /// It will stop if the last page is reached.
        /// </summary>
        /// <returns><c>true</c> if the action succeeded on every page it was performed on.</returns>
        private bool PerformPageFunction(InDesign.Page startPage, OperationOptions options, string englishActionName, string localizedActionName, bool withProgressBar, Func<InDesign.Page, bool> action)
		{
            InDesign.Page thePage = startPage;
			m_DGPage = DGPage.Create(this, startPage, options);
			if (m_DGPage == null)
				return false;

			CancelUtilities.ProgressCancel = false;
            if (withProgressBar == true)
            {
                // The maximum is measured in page values from the start page, matching the values
                // set inside the loop.
                ProgressFormSetMax(IDDoc.Pages.IDLast().PageValue() - startPage.PageValue(), $"{DocFileName}: {englishActionName}", $"{DocFileName}: {localizedActionName}");
            }

            if (options.OnePageOnly)
            {
                return action(thePage);
            }

            bool overallSuccess = true;
            while (true)
            {
                CancelUtilities.CheckCancel();

                // A page that cannot be wrapped is skipped without calling the action. It does not
                // clear overallSuccess, and it stops the run only when errors are not allowed.
                if (m_DGPage == null)
                {
                    if (!options.ContinueAfterErrors)
                        return false;
                }
                else if (!action(thePage))
                {
                    // Functor already logged error entry if any.
                    if (!options.ContinueAfterErrors)
                        return false;

                    overallSuccess = false;
                }

                // This always ends at the last page, whatever the action returned, so the walk is
                // bounded by the page count.
                if (thePage.Id == IDDoc.Pages.IDLast().Id)
                {
                    return overallSuccess;
                }

                thePage = IDDoc.Pages.IDNext(thePage);
				// The diglot page is rebuilt for each page before the action runs, because the
				// action reads m_DGPage rather than its argument.
				m_DGPage = DGPage.Create(this, thePage, options);
				IDUtilities.MySetActivePage(thePage);
                if (withProgressBar == true)
                {
                    ProgressFormSetValue(thePage.PageValue() - startPage.PageValue());
                }

                CancelUtilities.CheckCancel();
            }
        }

        #endregion // Protected Methods
    }
}
