using System.Linq;
using System.Text.RegularExpressions;

using InDesign;

using Paratext.Data;

using PtxUtils;

using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Extensions;
using PublishingAssistant.Headers;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using SIL.Scripture;

namespace PublishingAssistant.Documents
{
	/// <summary>
	/// One page of a two-column diglot: a primary and a secondary body frame, each with its own
	/// note frame, aligned by chapter or verse paragraph according to the document preferences.
	/// Most work runs on the "active" column, chosen with SetActiveColumn; the m_*_Active fields
	/// and the Active* properties all follow that choice.
	/// </summary>
	public class DGPage : PAPage
	{
		#region Fields
		/// <summary>
		/// The active-column fields are only meaningful after SetActiveColumn has been called;
		/// until then they are null, and Active* properties fall through to the secondary lists.
		/// </summary>
		private DGCols m_ActiveCol;
		private IDTextFrame m_BodyFrame_Active;
		private IDTextFrame m_NoteFrame_Active;
		private ScrText m_ScrActive;

		private IDTextFrame m_BodyFrame_Primary;
		private IDTextFrame m_BodyFrame_Secondary;
		private IDTextFrame m_NoteFrame_Primary;
		private IDTextFrame m_NoteFrame_Secondary;
		#endregion // Fields

		#region Properties

		private PADocPreferences DocPreferencesActive { get; set; }

		private PADocPreferences DocPreferencesPrimary { get { return DocumentPreferences; } }

		private PADocPreferences DocPreferencesSecondary { get { return DocumentPreferences.SecondaryDocPrefs; } }

		private ScrText m_ScrPrimary { get { return paDocument.ScrText; } }

		private ScrText m_ScrSecondary { get { return DocPreferencesSecondary.ScrText; } }

		private DGDocument parentDGDocument { get { return (DGDocument)paDocument; } }

		public override System.Collections.Generic.List<IDTextFrame> BodyFrames { get { return new System.Collections.Generic.List<IDTextFrame>()
			{
				m_BodyFrame_Primary, m_BodyFrame_Secondary
		}; } }

		#endregion // Properties

		/// <summary>
		/// Finds the frames on the page by label, deletes degenerate frames, and checks that the
		/// body frames exist and, on the last page, are not threaded onward. Returns false when the
		/// page cannot be used and the options ask to continue rather than throw.
		/// </summary>
		private bool InitFrames(OperationOptions options)
		{
			// The yellow swatch is used to flag notes frames in error, so nothing can be validated
			// without it.
			if (colorYellow == null)
			{
				var engStr = string.Format("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again.", "Note Error");
				var details = string.Format(NetLoc.Localizer.Str("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again."), "Note Error");
				if (options.ContinueAfterErrors)
				{
					LogError(engStr, details, NetLoc.Localizer.Str("Document Problem"), options);
					return false;
				}
				throw new InvalidPADataException(engStr, details);
			}
			// Reset per-page frame references and note lists so that a second call does not keep
			// frames found on an earlier scan.
			m_NoteFrame_Primary = null;
			headerFrame = null;
			footerFrame = null;
			textVariableFrame = null;
			m_InlineNotes_Primary = new System.Collections.Generic.List<NoteInfo>();
			m_NotesInNoteFrame_Primary = new System.Collections.Generic.List<NoteInfo>();
			gutterRules = new System.Collections.Generic.List<GraphicLine>();

			// Iterates backwards because frames may be deleted during the loop; counting down
			// keeps the remaining indices valid.
			for (var i = page.AllPageItems.Count; i >= 1; i--)
			{
				if (page.AllPageItems.IDItem(i) is TextFrame)
				{
					IDTextFrame tf = new IDTextFrame(page.AllPageItems.IDItem(i), false);
					double[] bounds;
					try
					{
						bounds = tf.IDGeometricBounds();
					}
					catch (System.Runtime.InteropServices.COMException ex)
					{
						// A COM error 30614 while reading bounds is treated as a broken frame: it
						// is deleted and skipped, and any other COM error is rethrown.
						if (ex.ErrorCode == 30614)
						{
							tf.Delete();
							continue; // to the next iteration of the for loop
						}
						throw;
					}
					// Zero-height, zero-width or inverted frames are deleted. Bounds are [top,
					// left, bottom, right], so this compares bottom with top and right with left.
					if (bounds[2] < bounds[0] || bounds[3] < bounds[1] || bounds[2].PrettyDarnClose(bounds[0]) || bounds[3].PrettyDarnClose(bounds[1]))
					{
						tf.Delete();
						continue; //to the next iteration of the for loop
					}
					// Order matters: "body_diglotsecondarytext" also starts with "body", so it
					// must be tested before the plain "body" prefix or the secondary frame would
					// be taken as the primary.
					if (tf.Label.StartsWith("body_diglotsecondarytext", System.StringComparison.OrdinalIgnoreCase))
						m_BodyFrame_Secondary = tf;
					else if (tf.Label.StartsWith("body", System.StringComparison.OrdinalIgnoreCase))
						m_BodyFrame_Primary = tf;
					else if (tf.Label.StartsWith("notedgsecondary", System.StringComparison.OrdinalIgnoreCase))
						m_NoteFrame_Secondary = tf;
					else if (tf.Label.StartsWith("notedgprimary", System.StringComparison.OrdinalIgnoreCase))
						m_NoteFrame_Primary = tf;
					else if (tf.Label.StartsWith("headerref", System.StringComparison.OrdinalIgnoreCase))
						headerFrame = tf;
					else if (tf.Label.StartsWith("footer", System.StringComparison.OrdinalIgnoreCase))
						footerFrame = tf;
					else if (tf.Label.StartsWith("textVariable", System.StringComparison.OrdinalIgnoreCase))
						textVariableFrame = tf;
				}
			}

			foreach (GraphicLine gl in page.GraphicLines.IDToEnumerable())
			{
				if (gl.Label == "gutter")
					gutterRules.Add(gl);
			}

			if (m_BodyFrame_Primary == null)
			{
				var engStr = string.Format("The primary body frame is missing from page {0}. You may need to create this document again.", page.Name);
				var details = string.Format(NetLoc.Localizer.Str("The primary body frame is missing from page {0}. You may need to create this document again."), page.Name);
				throw new InvalidPADataException(engStr, details);
			}
			if (m_BodyFrame_Secondary == null)
			{
				var engStr = string.Format("The secondary body frame is missing from page {0}. You may need to create this document again.", page.Name);
				var details = string.Format(NetLoc.Localizer.Str("The secondary body frame is missing from page {0}. You may need to create this document again."), page.Name);
				throw new InvalidPADataException(engStr, details);
			}

			// With NoChanges set, a missing note frame cannot be created, so validation stops
			// here; otherwise the document recreates both frames and fills in the refs.
			if (m_NoteFrame_Primary == null || m_NoteFrame_Secondary == null)
			{
				if (options.NoChanges)
				{
					LogError(string.Format("One of the note frames is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
						string.Format(NetLoc.Localizer.Str("One of the note frames is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name),
						NetLoc.Localizer.Str("Page Problem"), options);
					return false;
				}
				parentDGDocument.CreateNoteFrames(page, ref m_NoteFrame_Primary, ref m_NoteFrame_Secondary);
			}
			// The base initialisation runs only after the note frames are guaranteed to exist.
			if (!base.InitFrames(options))
				return false;

			// The last page's body frames must end their threads; overflow there is handled by
			// adding pages, not by an existing link.
			if (page.Id == Document.Pages.IDLast().Id)
			{
				if (m_BodyFrame_Primary.NextTextFrame != null)
				{
					var otherPage = m_BodyFrame_Primary.IDNextTextFrame().ParentPage.Name;
					LogError(string.Format("The primary body text frame on page \"{0}\" should not be threaded to another frame. It is threaded to a frame on page \"{1}\".", page.Name, otherPage),
						string.Format(NetLoc.Localizer.Str("The primary body text frame on page \"{0}\" should not be threaded to another frame. It is threaded to a frame on page \"{1}\"."), page.Name, otherPage),
						NetLoc.Localizer.Str("Page Problem"), options);
					return false;
				}
				if (m_BodyFrame_Secondary.NextTextFrame != null)
				{
					var otherPage = m_BodyFrame_Secondary.IDNextTextFrame().ParentPage.Name;
					LogError(string.Format("The secondary body text frame on page \"{0}\" should not be threaded to another frame. It is threaded to a frame on page \"{1}\".", page.Name, otherPage),
						string.Format(NetLoc.Localizer.Str("The secondary body text frame on page \"{0}\" should not be threaded to another frame. It is threaded to a frame on page \"{1}\"."), page.Name, otherPage),
						NetLoc.Localizer.Str("Page Problem"), options);
					return false;
				}
			}
			return true;
		}

		#region Fields
		private System.Collections.Generic.List<VersePoint> m_VersePoints_Primary = new System.Collections.Generic.List<VersePoint>();
		private System.Collections.Generic.List<VersePoint> m_VersePoints_Secondary = new System.Collections.Generic.List<VersePoint>();

		private System.Collections.Generic.List<NoteInfo> m_InlineNotes_Primary = new System.Collections.Generic.List<NoteInfo>();   //The notes inline in the primary body frame
		//The notes inline in the secondary body frame. We rely on these being in the same order in which their note callers occur in the frame, so the note callers called nested in another note don't mess up their order
		private System.Collections.Generic.List<NoteInfo> m_InlineNotes_Secondary = new System.Collections.Generic.List<NoteInfo>();
		//The notes in the primary note frame
		private System.Collections.Generic.List<NoteInfo> m_NotesInNoteFrame_Primary = new System.Collections.Generic.List<NoteInfo>();
		//Same as the above but for the secondary column
		private System.Collections.Generic.List<NoteInfo> m_NotesInNoteFrame_Secondary = new System.Collections.Generic.List<NoteInfo>();

		private System.Collections.Generic.Dictionary<string, string> m_ExternalNotes_Primary;
		private System.Collections.Generic.Dictionary<string, string> m_ExternalNotes_Secondary;
		private double m_DefaultNotesLeadingInPointsPrimaryNotes;
		private double m_DefaultNotesLeadingInPointsSecondaryNotes;
		#endregion // Fields

		#region Constructor

		/// <summary>
		/// Constructs the page class from a page in the document.
		/// </summary>
		/// <param name="parentDocument"></param>
		/// <param name="pg"></param>
		protected DGPage(PADocument parentDocument, InDesign.Page pg)
			:base(parentDocument, pg)
		{
		}

		/// <summary>
		/// Returns null when InitFrames reports the page unusable.
		/// </summary>
		public static DGPage Create(PADocument parentDocument, InDesign.Page pg, OperationOptions options)
		{

			DGPage page = new DGPage(parentDocument, pg);
			if (page.InitFrames(options))
			{
				return page;
			}
			else
				return null;
		}

		/// <summary>
		/// Unlike Create, always returns the page even if InitFrames failed, so the frame fields
		/// may be partly unset.
		/// </summary>
		public static DGPage SafeCreate(PADocument parentDocument, InDesign.Page pg, OperationOptions options)
		{
			var page = new DGPage(parentDocument, pg);
			page.InitFrames(options);
			return page;
		}

		#endregion  // Constructors

		#region Methods

		/// <summary>
		/// This calculates the active column from the selection and returns it.
		/// </summary>
		/// <returns></returns>
		public DGCols DetermineActiveColFromSelection()
		{
			DGCols col = DetermineActiveColumnFromTextFrame(IDUtilities.TextFrameFromSelection(Document));
			if (col == DGCols.DGNone)
				throw new InvalidPADataException("It appears that the selection point is in neither a body frame nor a note frame.",
					NetLoc.Localizer.Str("It appears that the selection point is in neither a body frame nor a note frame."));
			return col;
		}

		/// <summary>
		/// Maps a frame to the column it belongs to by frame Id; note frames count as their column.
		/// Returns DGNone for null or any other frame.
		/// </summary>
		public DGCols DetermineActiveColumnFromTextFrame(IDTextFrame tf)
		{
			if (tf != null)
			{
				if (tf.Id == m_BodyFrame_Secondary.Id)
					return DGCols.DGSecondary;
				if (tf.Id == m_BodyFrame_Primary.Id)
					return DGCols.DGPrimary;
				if (tf.Id == m_NoteFrame_Secondary.Id)
					return DGCols.DGSecondary;
				if (tf.Id == m_NoteFrame_Primary.Id)
					return DGCols.DGPrimary;
			}
			return DGCols.DGNone;
		}

		/// <summary>
		/// Each column is reset under its own HarfBuzz setting because the two texts can need
		/// different shaping engines. Passing ignoreExtraSpaceParas keeps the inserted
		/// DiglotExtraSpace paragraphs in place.
		/// </summary>
		public void ResetPageToDefaults(bool ignoreExtraSpaceParas = false)
		{
			IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
			ResetNoteFrame(m_NoteFrame_Primary);
			ResetBodyFrame(m_BodyFrame_Primary, ignoreExtraSpaceParas);
			IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
			ResetNoteFrame(m_NoteFrame_Secondary);
			ResetBodyFrame(m_BodyFrame_Secondary, ignoreExtraSpaceParas);
			ResetPageParasToDefaults();
			DeleteGutterRules();
		}

		private void ResetPageParasToDefaults()
		{
			// Empty columns are skipped; there are no paragraphs to reset.
			if (!string.IsNullOrWhiteSpace(m_BodyFrame_Primary.IDContents()))
			{
				IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
				PAColumn c = new PAColumn(m_BodyFrame_Primary, AdjustmentProps, DocPreferencesPrimary.IsCJKJob);
				c.ResetToDefaultValues();
			}
			if (!string.IsNullOrWhiteSpace(m_BodyFrame_Secondary.IDContents()))
			{
				IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
				var col = new PAColumn(m_BodyFrame_Secondary, AdjustmentProps, DocPreferencesSecondary.IsCJKJob);
				col.ResetToDefaultValues();
			}
		}

		/// <summary>
		/// Treats the frame as zero height when top and bottom differ by less than one note
		/// leading.
		/// </summary>
		public bool ActiveColNoteFrameIsZeroHeight()
		{
			return MathUtilities.DoubleEquals(m_NoteFrame_Active.IDGeometricBound(0), m_NoteFrame_Active.IDGeometricBound(2), DocPreferencesActive.NoteLeading);
		}

		public override System.Tuple<InDesign.Page, bool> InsertIllustrations(OperationOptions options)
		{
			throw new System.NotSupportedException();
		}

		public override bool PlaceNotes(bool resetValidationStatus)
		{
			throw new System.NotSupportedException();
		}

		/// <summary>
		/// Renumbers notes per page where configured, then gathers the active column's callers and
		/// places their text into its note frame. When footnotes and cross-references share one
		/// page sequence, they are renumbered together as "f"; otherwise each type is renumbered on
		/// its own. Renumbering failure stops placement.
		/// </summary>
		public void PlaceNotesActiveCol()
		{
			// This method should not use m_VersePoints_Primary or m_VersePoints_Secondary for calculating the reference ranges.
			// If those ranges are not synched up between the active column and the secondary column,
			// SynchBodyFramesToNoteFrame can gum things up quite a bit.
			if (DocumentPreferences.FNoteRenumberingOptions == NoteRenumberingOptions.Page && DocumentPreferences.XRefUseFNoteSequence)
			{
				if (!RenumberNotes("f", ActiveExternalNotes, m_ScrActive, GatherNotesInActiveBodyFrame("f", "x"), DocPreferencesActive))
					return;
			}
			else
			{
				if (DocPreferencesActive.FNoteRenumberingOptions == NoteRenumberingOptions.Page)
				{
					if (!RenumberNotes("f", ActiveExternalNotes, m_ScrActive, GatherNotesInActiveBodyFrame("f"), DocPreferencesActive))
						return;
				}
				if (DocPreferencesActive.XRefRenumberingOptions == NoteRenumberingOptions.Page)
				{
					if (!RenumberNotes("x", ActiveExternalNotes, m_ScrActive, GatherNotesInActiveBodyFrame("x"), DocPreferencesActive))
						return;
				}
			}
			GatherNotesInActiveCol();
			CreateAndPlaceNotes(ActiveInlineNotes);
		}

		/// <summary>
		/// When this column's body leading is smaller than the other column's, raises its first
		/// baseline so the first lines of both columns sit at the same height. A first paragraph
		/// whose style name contains "enablecoltopextraspace" gets only the difference in leading,
		/// e.g. 14 pt other and 12 pt here gives 2 pt. Otherwise the full other-column leading is
		/// used. Values are written only when they change, to avoid needless reflow.
		/// </summary>
		private void SetTfMinimumFirstBaselineOffset(IDTextFrame tf)
		{
			double mfbo;
			if (tf == m_BodyFrame_Primary)
			{
				IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
				// Only acts when this column has the smaller leading and has lines; with equal
				// leading nothing is changed.
				if (DocPreferencesPrimary.BodyLeading < DocPreferencesSecondary.BodyLeading && tf.Lines.Count > 0)
				{
					if (tf.Lines.IDFirst().IDAppliedParagraphStyle().Name.ToLowerInvariant().Contains("enablecoltopextraspace"))
					{
						mfbo = DocPreferencesSecondary.BodyLeading - DocPreferencesPrimary.BodyLeading;
						if (!mfbo.PrettyDarnClose(tf.TextFramePreferences.IDMinimumFirstBaselineOffset()))
						{
							tf.TextFramePreferences.MinimumFirstBaselineOffset = mfbo;
						}
					}
					else if (!tf.TextFramePreferences.IDMinimumFirstBaselineOffset().PrettyDarnClose(DocPreferencesSecondary.BodyLeading))
					{
						tf.TextFramePreferences.MinimumFirstBaselineOffset = DocPreferencesSecondary.BodyLeading;
					}
				}
			}
			else if (tf == m_BodyFrame_Secondary)
			{
				IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
				if (DocPreferencesPrimary.BodyLeading > DocPreferencesSecondary.BodyLeading && tf.Lines.Count > 0)
				{
					if (tf.Lines.IDFirst().IDAppliedParagraphStyle().Name.ToLowerInvariant().Contains("enablecoltopextraspace"))
					{
						mfbo = DocPreferencesPrimary.BodyLeading - DocPreferencesSecondary.BodyLeading;
						if (!mfbo.PrettyDarnClose(tf.TextFramePreferences.IDMinimumFirstBaselineOffset()))
						{
							tf.TextFramePreferences.MinimumFirstBaselineOffset = mfbo;
						}
					}
					else if (!tf.TextFramePreferences.IDMinimumFirstBaselineOffset().PrettyDarnClose(DocPreferencesPrimary.BodyLeading))
					{
						tf.TextFramePreferences.MinimumFirstBaselineOffset = DocPreferencesPrimary.BodyLeading;
					}
				}
			}
		}

		/// <summary>
		/// This adjusts the page to fit all the text by shrinking, growing, pushing, or adding bottom extra space. This won't reset the page.
		/// We don't really consider it an error because we can always expand.
		/// </summary>
		public bool AdjustPage(OperationOptions options)
		{
			System.Collections.Generic.List<InDesign.Paragraph> extraSpaceParas = new System.Collections.Generic.List<InDesign.Paragraph>();
			bool result = true;
			// Column positions are corrected first because every later geometry step reads left
			// and right bounds.
			if (ColsAreSwapped())
				SwapLRPageColPositions(false, options);

			//insert one blank page
			if (m_BodyFrame_Primary.Overflows || m_BodyFrame_Secondary.Overflows)
			{
				parentDGDocument.AddPage(m_BodyFrame_Primary, m_BodyFrame_Secondary, options);
				IDUtilities.MySetActivePage(page);
			}

			if (PageIsEmpty() && m_NoteFrame_Primary.TextFrameIsEmpty() && m_NoteFrame_Secondary.TextFrameIsEmpty())
			{
				return true;
			}
			// If either body frame is empty, no cross-column alignment is possible and only one
			// column is fitted.
			bool overflowsOccurred = string.IsNullOrWhiteSpace(m_BodyFrame_Primary.IDContents()) || string.IsNullOrWhiteSpace(m_BodyFrame_Secondary.IDContents());

			// Covers the case of one column being shifted down by potential past bottom extra space. Does not reset.
			SetTfMinimumFirstBaselineOffset(m_BodyFrame_Primary);
			SetTfMinimumFirstBaselineOffset(m_BodyFrame_Secondary);

			if (overflowsOccurred)
			{
				//one col first, because the other one can always be shortened once EnsureSameVerseAtTopOfOtherFrame is handled
				SetActiveColumn((string.IsNullOrWhiteSpace(m_BodyFrame_Primary.IDContents())) ? DGCols.DGSecondary : DGCols.DGPrimary);
				result = AdjustNotesActiveCol(options);
			}
			else
			{
				switch (DocPreferencesPrimary.DiglotAlignmentOption)
				{
					case PADocPreferences.DiglotAlignmentOptions.AlignChapters:
						{
							extraSpaceParas = BalanceChaptersOnPage(options);
							break;
						}
					case PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs:
					case PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads:
						{
							extraSpaceParas = BalanceParagraphsOnPage(options);
							break;
						}
					case PADocPreferences.DiglotAlignmentOptions.None:
					default:
						{
							extraSpaceParas = new System.Collections.Generic.List<InDesign.Paragraph>();
							break;
						}
				}
				// Starts with the column whose last reference is lower, since it is the one that
				// limits how far the other may run.
				SetActiveColumn(ColEndingWithLowestRef());

				// Each pass fits notes and alignment on one column, then the other, and stops once
				// alignment holds and notes validate. It never runs more than four times.
				for (int i = 1; i <= 4; i++) // an arbitrary number of passes
				{
					result = AdjustNotesActiveCol(options);
					if (!result)
						break;
					PerformDiglotAlignment(ref extraSpaceParas, options);
					ShortenOtherColToMatchActive(options);
					SwapActiveColumn();
					result = AdjustNotesActiveCol(options);
					if (!result)
						break;
					// Walks the extra-space paragraphs from last to first. Once one still ends on
					// this page, the earlier ones do too, so the loop stops.
					foreach (var extraSpacePara in Utilities.ListUtilities.ListReverse(extraSpaceParas))
					{
						if (extraSpacePara.IDParentTextFrames().Count > 0)
						{
							if (extraSpacePara.IDParentTextFrames().Last().MyParentPage().Id == page.Id)
							{
								break;
							}
							// Shrinks the paragraph's leading to test whether it can come back to
							// this page; if it does, the old leading is restored; if not, it is
							// deleted.
							var leading = extraSpacePara.IDActualLeading();
							// Leading of zero, the minimum, or -2 crashes InDesign, so a tiny
							// positive value is used instead.
							extraSpacePara.Leading = 0.000001;  // zero, min, and -2 crash InDesign
							if (extraSpacePara.IDParentTextFrames().Last().MyParentPage().Id == page.Id)
								extraSpacePara.Leading = leading;
							else
							{
								extraSpacePara.Delete();
								extraSpaceParas.Remove(extraSpacePara);
							}
						}
					}
					PerformDiglotAlignment(ref extraSpaceParas, options);
					ShortenOtherColToMatchActive(options);
					SwapActiveColumn();

					if (PerformDiglotAlignment(ref extraSpaceParas, options))
					{
						if (ValidateNotes(true, false, options))
						{
							break;
						}
					}
				}
			}

			if (result)
			{
				// Final check shows status. If notes pass but overset text remains without a next
				// frame, one more page is added and overflow is checked again.
				result = ValidateNotes(true, true, options);
				// if valid, we may have pushed or added extra pages, so validate all the text is placed
				if (result && !ValidateOverflows(false, options))
				{
					parentDGDocument.AddPage(m_BodyFrame_Primary, m_BodyFrame_Secondary, options);
					result = ValidateOverflows(true, options);
				}

				// Removes extra-space paragraphs that were pushed off this page, newest first,
				// shortening the frames before each deletion; stops at the first one still on this
				// page.
				foreach (var extraSpacePara in Utilities.ListUtilities.ListReverse(extraSpaceParas))
				{
					var frames = extraSpacePara.IDParentTextFrames();
					if (frames.Count != 0 && frames.Last().MyParentPage().Id == page.Id)
						break;
					ShortenFramesToLastLine();
					extraSpacePara.Delete();
					extraSpaceParas.Remove(extraSpacePara);
				}

				// When notes are not pinned to the bottom, each column's note frame is moved up to
				// sit directly under its body text.
				if (!DocPreferencesPrimary.DiglotFnFrameAtBottom)
				{
					ShortenFramesToLastLine();
					SetActiveColumn(DGCols.DGPrimary);
					SetFnFrameUnderBody();
					SetActiveColumn(DGCols.DGSecondary);
					SetFnFrameUnderBody();
				}
			}
			return result;
		}

		/// <summary>
		/// Rebuilds the alignment paragraphs when the active column's notes are valid but chapters
		/// or verse paragraphs still do not line up. Returns true only when notes are valid and no
		/// rebalancing was needed; rebalancing itself always returns false so the caller runs
		/// another pass.
		/// </summary>
		private bool PerformDiglotAlignment(ref System.Collections.Generic.List<InDesign.Paragraph> extraSpaceParas, OperationOptions options)
		{
			if (ValidateNotesActiveCol())
			{
				if (ChaptersNeedToBeBalanced() || VerseParasNeedToBeBalanced())
				{
					//The condition checking to see if the paragraphs need to be balanced is not perfect.
					if (extraSpaceParas.Any())
					{
						// It's faster to delete just the extra space paragraphs that we created than it is to use MyBlockRelativeOperation
						foreach (var extraSpacePara in Utilities.ListUtilities.ListReverse(extraSpaceParas))
						{
							ErrorUtils.LogParameters("extraSpacePara.IDContents().Length", extraSpacePara.IDContents().Length,
								"extraSpacePara.Characters.Count", extraSpacePara.Characters.Count);
							extraSpacePara.Delete();
						}
					}
					else
					{
						IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
						RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Primary);
						IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
						RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Secondary);
					}
					// An option with no case here leaves extraSpaceParas untouched.
					switch (DocPreferencesPrimary.DiglotAlignmentOption)
					{
						case PADocPreferences.DiglotAlignmentOptions.AlignChapters:
							{
								extraSpaceParas = BalanceChaptersOnPage(options);
								break;
							}
						case PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs:
						case PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads:
							{
								extraSpaceParas = BalanceParagraphsOnPage(options);
								break;
							}
						case PADocPreferences.DiglotAlignmentOptions.None:
							extraSpaceParas = new System.Collections.Generic.List<InDesign.Paragraph>();
							break;
					}
				}
				else
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Measures how much of the page is blank in each column. Frames reaching the bottom margin
		/// (within 0.01) are shrunk to their last line for the measurement and restored afterwards,
		/// and frames above the margin record 0 so they are left alone. Note frames below the
		/// margin are treated as empty.
		/// </summary>
		public void CalculateWhiteSpace(WhiteSpaceData data)
		{
			var bodyFrameBottom = page.IDBound(2) - page.MarginPreferences.IDBottom();
			var bodyBottomPrimary = m_BodyFrame_Primary.IDGeometricBound(2);
			var bodyBottomSecondary = m_BodyFrame_Secondary.IDGeometricBound(2);

			if (MathUtilities.DoubleEquals(bodyBottomPrimary, bodyFrameBottom, 0.01))
				ShortenFrameToLastLine(m_BodyFrame_Primary, DocPreferencesPrimary);
			else
				bodyBottomPrimary = 0;
			if (MathUtilities.DoubleEquals(bodyBottomSecondary, bodyFrameBottom, 0.01))
				ShortenFrameToLastLine(m_BodyFrame_Secondary, DocPreferencesSecondary);
			else
				bodyBottomSecondary = 0;

			var bodyTop = System.Math.Min(m_BodyFrame_Primary.IDGeometricBound(0), m_BodyFrame_Secondary.IDGeometricBound(0));
			var bodyBottom = System.Math.Max(m_BodyFrame_Primary.IDGeometricBound(2), m_BodyFrame_Secondary.IDGeometricBound(2));

			double footTop, footBottom2;
			var footBottom = page.IDBound(2) - page.MarginPreferences.IDBottom();
			// A note frame whose top is below the bottom margin holds no notes; the note band is
			// taken from whichever frame is in use, or is zero height if neither is.
			if (m_NoteFrame_Primary.IDGeometricBound(0) > footBottom)
			{
				if (m_NoteFrame_Secondary.IDGeometricBound(0) > footBottom)
				{
					footTop = footBottom;
					footBottom2 = footBottom;
				}
				else
				{
					footTop = m_NoteFrame_Secondary.IDGeometricBound(0);
					footBottom2 = m_NoteFrame_Secondary.IDGeometricBound(2);
				}
			}
			else if (m_NoteFrame_Secondary.IDGeometricBound(0) > footBottom)
			{
				footTop = m_NoteFrame_Primary.IDGeometricBound(0);
				footBottom2 = m_NoteFrame_Primary.IDGeometricBound(2);
			}
			else
			{
				footTop = System.Math.Min(m_NoteFrame_Primary.IDGeometricBound(0), m_NoteFrame_Secondary.IDGeometricBound(0));
				footBottom2 = System.Math.Max(m_NoteFrame_Primary.IDGeometricBound(2), m_NoteFrame_Secondary.IDGeometricBound(2));
			}
			// The note band never extends below the bottom margin.
			footBottom2 = System.Math.Min(footBottom2, footBottom);

			CalculateFrameWhiteSpace(bodyTop, bodyBottom, footTop, footBottom2, m_BodyFrame_Primary, m_NoteFrame_Primary, data.PrimaryData);
			CalculateFrameWhiteSpace(bodyTop, bodyBottom, footTop, footBottom2, m_BodyFrame_Secondary, m_NoteFrame_Secondary, data.SecondaryData);

			if (bodyBottomPrimary > 0)
				SetFrameBottom(m_BodyFrame_Primary, bodyBottomPrimary);
			if (bodyBottomSecondary > 0)
				SetFrameBottom(m_BodyFrame_Secondary, bodyBottomSecondary);
		}

		private void CalculateFrameWhiteSpace(double bodyTop, double bodyBottom, double noteTop, double noteBottom, IDTextFrame tfbody, IDTextFrame tfFootnote, FrameWhiteSpaceData data)
		{
			data.TotalBody += bodyBottom - bodyTop;
			data.ExtraBodySpace += CalculateExtraBodySpace(bodyTop, bodyBottom, tfbody);
			CalculateExtraFootnoteSpace(noteTop, noteBottom, tfFootnote, data);
		}

		/// <summary>
		/// Blank space for a body frame is its gap to the shared top and bottom of both bodies,
		/// plus the leading of every DiglotExtraSpace paragraph converted from points to ruler
		/// units. For example, a frame 6 below the common top and 4 above the common bottom with
		/// one 12 pt extra paragraph gives 10 plus that leading in ruler units.
		/// </summary>
		private double CalculateExtraBodySpace(double bodyTop, double bodyBottom, IDTextFrame tfbody)
		{
			double extraBodySpace = (tfbody.IDGeometricBound(0) - bodyTop) + (bodyBottom - tfbody.IDGeometricBound(2));
			var extraSpaceParagraphs = IDUtilities.GetParagraphsInFrameByStyleName(tfbody, "DiglotExtraSpace").ToList();

			for (var i = 0; i < extraSpaceParagraphs.Count; ++i)
			{
				var p = extraSpaceParagraphs[i];
				extraBodySpace += UnitUtilities.ConvertUnits(p.IDActualLeading(), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, Document);
			}
			return extraBodySpace;
		}

		/// <summary>
		/// A note frame entirely below the bottom margin counts its whole band as extra space;
		/// otherwise its height, clipped at the margin, is added to the total and the gaps between
		/// it and the shared band are added as extra.
		/// </summary>
		private void CalculateExtraFootnoteSpace(double noteTop, double noteBottom, IDTextFrame tfFootnote, FrameWhiteSpaceData data)
		{
			var topLimit = page.IDBound(2) - page.MarginPreferences.IDBottom();
			if (tfFootnote.IDGeometricBound(0) > topLimit)
				data.ExtraFootnoteSpace += (noteBottom - noteTop);
			else
			{
				var originalTopOfNoteFrame = tfFootnote.IDGeometricBound(0);
				var originalBottomOfNoteFrame = (tfFootnote.IDGeometricBound(2) > topLimit) ? topLimit : tfFootnote.IDGeometricBound(2);
				var extraSpaceAboveFn = System.Math.Max(originalTopOfNoteFrame - noteTop, 0);
				var extraSpaceBelowFn = System.Math.Max(noteBottom - originalBottomOfNoteFrame, 0);
				data.TotalFootnote += originalBottomOfNoteFrame - originalTopOfNoteFrame;
				data.ExtraFootnoteSpace += (extraSpaceAboveFn + extraSpaceBelowFn);
			}
		}

		/// <summary>
		/// Moves a non-empty active note frame up so its top meets the body frame's bottom, keeping
		/// its height. It never moves the frame down.
		/// </summary>
		private void SetFnFrameUnderBody()
		{
			if (!string.IsNullOrWhiteSpace(m_NoteFrame_Active.ParentStory.IDContents()))
			{
				var bounds = m_NoteFrame_Active.IDGeometricBounds();
				var height = bounds[2] - bounds[0];
				if (bounds[0] > m_BodyFrame_Active.IDGeometricBound(2))
				{
					bounds[0] = m_BodyFrame_Active.IDGeometricBound(2);
					bounds[2] = bounds[0] + height;
					m_NoteFrame_Active.GeometricBounds = bounds;
				}
			}
		}

		#region Active Column properties
		/// <summary>
		/// Switching column moves all active fields together so frames, preferences and scripture
		/// text stay paired. A call with the current column changes nothing.
		/// </summary>
		public void SetActiveColumn(DGCols col)
		{
			if (col != m_ActiveCol)
			{
				m_ActiveCol = col;
				if (col == DGCols.DGPrimary)
				{
					m_BodyFrame_Active = m_BodyFrame_Primary;
					m_NoteFrame_Active = m_NoteFrame_Primary;
					DocPreferencesActive = DocPreferencesPrimary;
					m_ScrActive = m_ScrPrimary;
					return;
				}
				m_BodyFrame_Active = m_BodyFrame_Secondary;
				m_NoteFrame_Active = m_NoteFrame_Secondary;
				DocPreferencesActive = DocPreferencesSecondary;
				m_ScrActive = m_ScrSecondary;
			}
		}

		private void SwapActiveColumn()
		{
			SetActiveColumn((m_ActiveCol == DGCols.DGPrimary) ? DGCols.DGSecondary : DGCols.DGPrimary);
		}

		private System.Collections.Generic.List<NoteInfo> ActiveInlineNotes
		{
			get
			{
				return (m_ActiveCol == DGCols.DGPrimary) ? m_InlineNotes_Primary : m_InlineNotes_Secondary;
			}

			set
			{
				if (m_ActiveCol == DGCols.DGPrimary)
					m_InlineNotes_Primary = value;
				else
					m_InlineNotes_Secondary = value; //m_ActiveCol == DGCols.DGSecondary, which should be the only other possibility
			}
		}

		private System.Collections.Generic.List<NoteInfo> ActiveNotesInNoteFrame
		{
			get
			{
				return (m_ActiveCol == DGCols.DGPrimary) ? m_NotesInNoteFrame_Primary : m_NotesInNoteFrame_Secondary;
			}

			set
			{
				if (m_ActiveCol == DGCols.DGPrimary)
					m_NotesInNoteFrame_Primary = value;
				else
					m_NotesInNoteFrame_Secondary = value; //m_ActiveCol == DGCols.DGSecondary, which should be the only other possibility
			}
		}

		/// <summary>
		/// External note texts are loaded on first use per column and cached.
		/// </summary>
		private System.Collections.Generic.Dictionary<string, string> ActiveExternalNotes
		{
			get
			{
				if (m_ActiveCol == DGCols.DGPrimary)
					return m_ExternalNotes_Primary ?? (m_ExternalNotes_Primary = parentDGDocument.GetExternalNotes(parentDGDocument.DocFileName, DGCols.DGPrimary));
				else
					return m_ExternalNotes_Secondary ?? (m_ExternalNotes_Secondary = parentDGDocument.GetExternalNotes(parentDGDocument.DocFileName, DGCols.DGSecondary));
			}

			set
			{
				if (m_ActiveCol == DGCols.DGPrimary)
					m_ExternalNotes_Primary = value;
				else
					m_ExternalNotes_Secondary = value; //m_ActiveCol == DGCols.DGSecondary, which should be the only other possibility
			}
		}
		#endregion // end of methods dealing with the active column

		/// <summary>
		/// Empties the note frame and collapses it to minimum height at the body bottom with no
		/// error fill.
		/// </summary>
		private void ResetNoteFrame(IDTextFrame noteframe)
		{
			noteframe.ParentStory.Contents = "";
			ResizeNoteFrame(0, noteframe);
			SetNoteFrameErrorStatus(false, noteframe);
		}

		/// <summary>
		/// Shortens the other column so that after the verse point at the end of the active column
		/// it holds the same number of lines to the next verse as the active one does. This keeps
		/// matching verses flowing onto the next page together. Frame bottoms are moved only when
		/// the MoveDiglotBodyFrameBottoms development option is on.
		/// </summary>
		private void ShortenOtherColToMatchActive(OperationOptions options)
		{
			if (DocPreferencesPrimary.DiglotAlignmentOption == PADocPreferences.DiglotAlignmentOptions.None)
			{
				return;
			}

			//get verse points in each body frame on this page
			int linesThisCol = 0;
			int linesNextCol = 0;
			VersePoint nextVp = null;
			VersePoint nextVp2 = null;
			IDTextFrame activeTf, otherTf;
			System.Collections.Generic.List<VersePoint> activeVersePoints;
			System.Collections.Generic.List<VersePoint> otherVersePoints;
			ScrVers activeVers, otherVers;
			PADocPreferences activeDocPreferences, otherDocPreferences;
			bool IsCJK;
			int linesThisCol2 = 0;
			int linesNextCol2 = 0;
			GatherVersePointsOnPage();
			if (m_ActiveCol == DGCols.DGPrimary)
			{
				activeTf = m_BodyFrame_Primary;
				otherTf = m_BodyFrame_Secondary;
				activeVersePoints = m_VersePoints_Primary;
				otherVersePoints = m_VersePoints_Secondary;
				activeVers = m_ScrPrimary.Settings.Versification;
				otherVers = m_ScrSecondary.Settings.Versification;
				IsCJK = DocPreferencesSecondary.IsCJKJob;
				activeDocPreferences = DocPreferencesPrimary;
				otherDocPreferences = DocPreferencesSecondary;
			}
			else
			{
				activeTf = m_BodyFrame_Secondary;
				otherTf = m_BodyFrame_Primary;
				activeVersePoints = m_VersePoints_Secondary;
				otherVersePoints = m_VersePoints_Primary;
				activeVers = m_ScrSecondary.Settings.Versification;
				otherVers = m_ScrPrimary.Settings.Versification;
				IsCJK = DocPreferencesPrimary.IsCJKJob;
				activeDocPreferences = DocPreferencesSecondary;
				otherDocPreferences = DocPreferencesPrimary;
			}

			//if there are verse numbers on one allocate them even if they are not in the other
			if (!activeVersePoints.Any() && !otherVersePoints.Any())
				return;

			// The active column has no verses but the other does. If the active column is empty,
			// the other is cut just before its first verse. If the active column ends in an intro
			// paragraph (style starting "i"), the other is cut after its last intro paragraph.
			if (!activeVersePoints.Any() && otherVersePoints.Any())
			{
				if (string.IsNullOrWhiteSpace(activeTf.IDContents()))
				{
					if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
						SetColumnHeightAfterVersePoint(otherTf, otherVersePoints.First(), -1, IsCJK);
					return;
				}

				if (activeTf.Paragraphs.IDLast().IDAppliedParagraphStyle().Name[0] == 'i')
				{
					//set white space frame to end of previous paragraph
					if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
					{
						var fip = FindPreviousIntroPara(otherTf, otherVersePoints.First().InsertionPoint);
						if (fip == null)
						{
							// With no earlier intro paragraph the frame is collapsed to 0.01 ruler
							// units.
							SetFrameHeight(otherTf, 0.01);
						}
						else
						{
							SetFrameBottom(otherTf, IDUtilities.GetAnchorBaseline(fip.Lines.IDLast()) + fip.Lines.IDLast().IDDescent());
						}
					}
					return;
				}
			}
			if (!activeVersePoints.Any())
			{
				if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
					SetColumnHeightAfterVersePoint(otherTf, otherVersePoints.First(), -1, IsCJK);
				return;
			}
			if (!otherVersePoints.Any())
				return;

			//If we are on the last page, don't set lines below bottom margin
			if (page.Id == Document.Pages.IDLast().Id && Overflows())
			{
				parentDGDocument.AddPage(m_BodyFrame_Primary, m_BodyFrame_Secondary, options);
			}

			VersePoint activeVersePoint = activeVersePoints.Last();
			LinesToNextVp(activeVersePoints, activeVersePoint, out nextVp, out linesThisCol, out linesNextCol, out bool nextVpNextCol,
				activeVers, otherVers, options, activeDocPreferences);
			VersePoint otherVersePoint = FindMatchingVersePoint(activeVersePoint, otherVersePoints, nextVp);
			if (otherVersePoint == null)
				return;
			LinesToNextVp(otherVersePoints, otherVersePoint, out nextVp2, out linesThisCol2, out linesNextCol2, out bool nextVp2NextCol,
				otherVers, activeVers, options, otherDocPreferences);
			// Nothing to change when both next verses are in the same place, neither spills into
			// the next column, and nothing overflows.
			if ((nextVpNextCol == nextVp2NextCol) && (linesNextCol == 0) && (linesNextCol2 == 0) && !Overflows())
			{
				return;
			}
			if ((nextVpNextCol == nextVp2NextCol) && linesThisCol == linesThisCol2 && linesNextCol == linesNextCol2)
			{
				return;
			}
			else if (page.Id == Document.Pages.IDLast().Id && !Overflows())
			{
				ErrorUtils.FirstTimeTraceFail("DGPage 777");
				return;
			}

			if (nextVp2NextCol && linesNextCol == linesNextCol2)
			{
				return;
			}

			// Lines the other column keeps after its matching verse, so that what is left over
			// matches the active spill-over. The result is clamped to the range 0 to
			// linesThisCol2. For example, 5 here and 3 over in the other column against 1 over in
			// the active one gives 7, clamped to 5.
			int resultLinesThisCol = linesThisCol2 + linesNextCol2 - linesNextCol;
			if (resultLinesThisCol < 0)
				resultLinesThisCol = 0;
			else if (resultLinesThisCol > linesThisCol2)
				resultLinesThisCol = linesThisCol2;
			if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
				SetColumnHeightAfterVersePoint(otherTf, otherVersePoint, resultLinesThisCol, IsCJK);
		}

		/// <summary>
		/// Sets the bottom of the column to where the end of the column will be.
		/// </summary>
		/// <param name="tf"></param>
		/// <param name="vp"></param>
		/// <param name="additionalLines"> if negative, then this is the point at which we backed up to in the event that the white space is too small.</param>
		/// <param name="isCjk"></param>
		private void SetColumnHeightAfterVersePoint(IDTextFrame tf, VersePoint vp, int additionalLines, bool isCjk)
		{
			if (vp == null)
				return;

			// The walk starts from the verse's own line; each additional line moves one line
			// further before the bottom is taken.
			InDesign.Line lineFinish = vp.InsertionPoint.Lines.IDFirst();
			double bottom, dv;
			if (additionalLines >= 0)
			{
				for (int a = 1; a <= additionalLines; a++)
					lineFinish = tf.Lines.IDNext(lineFinish);
				bottom = lineFinish.GetAnchorBaseline();
			}
			else
			{
				lineFinish = tf.Lines.IDPrevious(lineFinish);
				bottom = lineFinish.GetAnchorBaseline();
			}
			dv = lineFinish.IDActualLeading();
			// Leaves the frame alone when the target is within one leading less one point of its
			// current last baseline.
			if (MathUtilities.DoubleEquals(bottom.ToPoints(Document), IDUtilities.GetAnchorBaseline(tf.Lines.IDLast()).ToPoints(Document), dv - 1))
				return;

			double[] bounds = tf.IDGeometricBounds();
			// CJK frames are shortened one leading at a time so the lines stay on the layout grid
			// instead of snapping to the descenders.
			if (isCjk)
			{
				var l = tf.Lines.IDNext(lineFinish);
				// The problem with just calling SnugFrameBottom is that it sets the bottom of the textframe just below the descenders rather than below any extraspace para
				while (l.MyParentTextFrame().MyParentPage().Id == tf.MyParentPage().Id)
				{
					bounds[2] -= dv.ToRulerUnits(Document);
					tf.GeometricBounds = bounds;
				}
			}
			else
			{
				bounds[2] = tf.SnugFrameBottom(lineFinish);
				tf.GeometricBounds = bounds;
			}
			// If we're winding up on something other than the last page, make sure we didn't wind up too low. If so, push the frame back down? 
			if (additionalLines >= 0)
			{
				if ((lineFinish.MyParentTextFrame().MyParentPage().Id != Document.Pages.IDLast().Id) || lineFinish.MyParentTextFrame().Lines.Count > 2)
				{
					for (var i = 1; i <= 2; i++)
					{
						if (ParseUtilities.PageValue(page) < ParseUtilities.PageValue(Document.Pages.IDLast()) &&
							lineFinish.MyParentTextFrame().MyParentPage().Id != tf.MyParentPage().Id)
						{
							if (isCjk)
								bounds = tf.IDGeometricBounds(); // In case SnugFrameBottom got called, we want the updated bounds;
							bounds[2] += dv.ToRulerUnits(Document);
							tf.GeometricBounds = bounds;
						}
					}
				}
			}
			// Frame heights changed, so the cached verse points are refreshed.
			GatherVersePointsOnPage();
		}

		/// <summary>
		/// Searches the other column's verse points from the last back for the one that covers the
		/// given point's last verse. With versification respected, the other column's mapped
		/// chapter and verse numbers are compared. Otherwise plain numbers are compared, and a
		/// point starting the next chapter maps to the verse just before it. Returns null when
		/// nothing matches.
		/// </summary>
		private VersePoint FindMatchingVersePoint(VersePoint vpToMatch, System.Collections.Generic.List<VersePoint> otherColVersePoints, VersePoint nextVp)
		{
			VersePoint versePoint = null;
			for (int i = otherColVersePoints.Count - 1; i >= 0; i--)
			{
				VersePoint vpo = otherColVersePoints[i];
				if (DocPreferencesPrimary.DiglotRespectVersification)
				{
					if (vpToMatch.Chapter == vpo.ChapterInOtherColVersification)
					{
						if (vpToMatch.LastVerse == vpo.LastVerseInOtherColVersification)
						{
							versePoint = vpo;
							break;
						}
						if (vpToMatch.LastVerse >= vpo.FirstVerseInOtherColVersification &&
							vpToMatch.LastVerse < vpo.LastVerseInOtherColVersification)
						{
							versePoint = vpo;
							break;
						}
					}
				}
				else
				{
					if (vpToMatch.Chapter == vpo.Chapter)
					{
						// When the next verse starts a new chapter, a later verse in the other
						// column still counts as the match so chapter breaks can line up.
						if (vpToMatch.LastVerse < vpo.LastVerse && nextVp != null && nextVp.FirstVerse == 1)
						{
							versePoint = vpo;
							break;
						}
						if (vpToMatch.LastVerse == vpo.LastVerse)
						{
							versePoint = vpo;
							break;
						}
						if (vpToMatch.LastVerse >= vpo.FirstVerse && vpToMatch.LastVerse < vpo.LastVerse)
						{
							versePoint = vpo;
							break;
						}
					}
					else
					{
						// The other column's point opens the next chapter; the one before it is
						// the closest match so far, and the search keeps looking for a better one.
						if (vpToMatch.Chapter == vpo.Chapter - 1 && vpo.FirstVerse == 1 && i > 0)
						{
							versePoint = otherColVersePoints[i - 1];
						}
					}
				}
			}
			return versePoint;
		}

		/// <summary>
		/// Counts the number of incomplete lines to the end of the given verse point.
		/// </summary>
		/// <param name="vp"></param>
		/// <returns></returns>
		private int LinesInColAfterVp(VersePoint vp)
		{
			var l1 = vp.InsertionPoint.Lines.IDFirst();
			var lgex = l1.MyParentTextFrame().Lines.IDLast().Index;
			int linesNextCol = 0;
			while (l1.Index != lgex)
			{
				// Lines held by keep-with-next are not counted; only lines that can break are.
				if (l1.KeepWithNext == 0)
					++linesNextCol;
				l1 = l1.MyParentTextFrame().Lines.IDNext(l1);
			}
			return linesNextCol;
		}

		/// <summary>
		/// Counts the number of incomplete lines in the page from the start of the column up to the given verse point. Reports an error for a verse table cell split across pages.
		/// </summary>
		/// <param name="vp">The verse point</param>
		/// <returns>The number of incomplete lines</returns>
		private int LinesInColBeforeVp(VersePoint vp, OperationOptions options)
		{
			var linesNextCol = 0;
			var lNextVp = vp.InsertionPoint.Lines.IDFirst();
			// A verse inside a table cell is flagged once, as a log entry or a warning box, and
			// counting still goes ahead.
			if (lNextVp.Parent is Cell)
			{
				// In theory onscreen alignment may be a problem on any page where a verse broken from a previous page in a table exists, but as a practical
				// matter, it is such a rarity to see a verse table on a diglot that splitting one onto two pages is going to be an issue. But the algorithms can't
				// handle it right, so let's at least get the error message in for now, to explain any weird behaviors that occur.
				var engMsg = "Publishing Assistant does not balance columns well when a table is split onto multiple pages in a diglot. You should manually verify and adjust each page with split tables.";
				var msg = NetLoc.Localizer.Str("Publishing Assistant does not balance columns well when a table is split onto multiple pages in a diglot. You should manually verify and adjust each page with split tables.");
				var title = NetLoc.Localizer.Str("Diglot Tables");
				if (options.LogErrors)
				{
					LogError(engMsg, msg, title, options);
				}
				else
				{
					WarningForm.ShowWarning(engMsg, msg, title, System.Windows.Forms.MessageBoxButtons.OK,
						Job, WarningForm.WarningKey.TablesInDiglots);
				}
			}
			var i1 = lNextVp.Index;
			var tf = lNextVp.MyParentTextFrame();
			lNextVp = tf.Lines.IDFirst();
			while (lNextVp.Index < i1)
			{
				if (lNextVp.KeepWithNext == 0 && lNextVp.IDAppliedParagraphStyle().Name != "DiglotExtraSpace")
					++linesNextCol;
				lNextVp = tf.Lines.IDNext(lNextVp);
			}
			return linesNextCol;
		}

		/// <summary>
		/// Reports how many lines follow the verse point before the next verse. If another verse
		/// follows on this page, only the lines between them are counted and linesNextCol is 0. If
		/// not, the count runs to the frame end, and the next frame on a later page supplies the
		/// next verse and its lead-in lines, with nextVpNextCol set.
		/// </summary>
		private void LinesToNextVp(System.Collections.Generic.List<VersePoint> versePoints, VersePoint vp, out VersePoint nextVp, out int linesThisCol, out int linesNextCol, out bool nextVpNextCol,
			ScrVers curVrs, ScrVers othVrs, OperationOptions options, PADocPreferences docPreferences)
		{
			nextVp = null;
			nextVpNextCol = false;

			//find the next verse point
			for (int i = 0; i <= versePoints.Count - 2; i++)
			{
				if (vp.Equals(versePoints[i]))
				{
					nextVp = versePoints[i + 1];
					break;
				}
			}

			if (nextVp != null)
			{
				linesThisCol = 0;
				var l1 = vp.InsertionPoint.MyParentTextFrame().Lines;
				InDesign.Line lNextVp1 = vp.InsertionPoint.Lines.IDFirst();
				var lNextVp2 = nextVp.InsertionPoint.Lines.IDFirst().Index;
				// The next verse's own line is not counted, nor are keep-with-next or
				// DiglotExtraSpace lines.
				while (lNextVp1.Index < lNextVp2)
				{
					lNextVp1 = l1.IDNext(lNextVp1);
					if (lNextVp1.Index == lNextVp2)
						break;
					if (lNextVp1.KeepWithNext == 0 && lNextVp1.IDAppliedParagraphStyle().Name != "DiglotExtraSpace")
						++linesThisCol;
				}
				linesNextCol = 0;
				return;
			}

			linesThisCol = LinesInColAfterVp(vp);
			var tf = vp.InsertionPoint.MyParentTextFrame();
			var nextTf = tf?.IDNextTextFrame();
			// On the document's last page there is no later frame to look into.
			if (ParseUtilities.PageValue(page) < ParseUtilities.PageValue(Document.Pages.IDLast()))
				versePoints = nextTf != null ? GatherVersePointsInFrame(nextTf, curVrs, othVrs, docPreferences) : null;
			else
				versePoints = null;
			if (versePoints != null && versePoints.Any())
			{
				nextVp = versePoints.First();
				nextVpNextCol = true;
				linesNextCol = LinesInColBeforeVp(nextVp, options);
			}
			else
			{
				nextVp = null;
				// With no verse in the next frame, its lines holding characters stand in for the
				// lines before the next verse.
				linesNextCol = nextTf == null ? 0 : nextTf.Lines.IDToEnumerable().Count(line => line.Characters.Count > 0);
			}
		}

		/// <summary>
		/// Fits the active column's notes and, if a note still has to go, pulls the body frame up
		/// to just above the line holding its caller. The body frame bottom is then set and verse
		/// points refreshed. Returns whether the notes validate.
		/// </summary>
		private bool AdjustNotesActiveCol(OperationOptions options)
		{
			SetHarfBuzzActiveColumn();
			NoteInfo noteToPush = AdjustNotesActiveColInner(out bool unused, options);
			if (noteToPush != null)
			{
				GatherNoteIdsInActiveNoteFrame();
				noteToPush = RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage();
				if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms) && noteToPush != null)
				{
					var l = m_BodyFrame_Active.Lines.IDPrevious(noteToPush.NoteText.StartOffset.Lines.IDFirst());
					SetFrameBottom(m_BodyFrame_Active, l.GetAnchorBaseline() + l.IDDescent());
				}
			}
			var col1NoteResult = ValidateNotesActiveCol(true);
			SetActiveBodyFrameBottom();
			GatherVersePointsOnPage();
			return col1NoteResult;
		}

		/// <summary>
		/// Changes the HarfBuzz engine to the one used by the current column.
		/// </summary>
		private void SetHarfBuzzActiveColumn()
		{
			switch (m_ActiveCol)
			{
				case DGCols.DGPrimary:
					IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
					break;

				case DGCols.DGSecondary:
					IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
					break;

				default:
					IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
					ErrorUtils.FirstTimeTraceFail("Unknown column");
					break;
			}
		}

		/// <summary>
		/// Inner fitting of notes for the active column. An empty note frame is collapsed first.
		/// Otherwise notes are placed, and notes whose callers left the page are removed. If a
		/// caller still has no room, the column is shrunk or expanded until that caller moves to
		/// the next page. Returns the note still to push, or null when notes fit.
		/// </summary>
		private NoteInfo AdjustNotesActiveColInner(out bool noteWasPushed, OperationOptions options)
		{
			bool noteFrameWasNulled = false;
			noteWasPushed = false;
			if (m_NoteFrame_Active.ParentStory.IDContents() == "")  //may as well make it as small as we can
			{
				// Moving the note frame reflows the body, so the verse points are gathered again.
				if (ResizeNoteFrame(0, m_NoteFrame_Active) || PositionNoteFrameAtBottom(m_NoteFrame_Active))
					GatherVersePointsOnPage();  // because the notes frame position changed, we need to regather its verse points (since they are not anchored directly)
			}

			CancelUtilities.CheckCancel();
			if (ValidateNotesActiveCol())
			{
				SetNoteFrameErrorStatus(false, m_NoteFrame_Active);
				return null;
			}
			CancelUtilities.CheckCancel();
			FillAndSizeActiveNoteFrame();
			CancelUtilities.CheckCancel();
			if (!ActiveInlineNotes.Any())
			{
				ResizeNoteFrame(0, m_NoteFrame_Active);
				m_NoteFrame_Active.ParentStory.Contents = "";
				noteFrameWasNulled = true;
			}
			if (!noteFrameWasNulled)
			{
				GatherNoteIdsInActiveNoteFrame();

				CancelUtilities.CheckCancel();
				var noteToPush = RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage();
				CancelUtilities.CheckCancel();

				// Shrinking is tried first only when the app setting asks for it and the options
				// allow shrinking.
				if (!options.DoNotShrink && PAGlobal.AppSettings.PreferShrinkFirst && noteToPush != null)
					TryShrinkingToAdjustNotesActiveCol(ref noteToPush);
				CancelUtilities.CheckCancel();
				if (noteToPush != null)
				{
					int inlineNotesCountBeforePush = ActiveInlineNotes.Count;
					ExpandParasUntilCallerPushedActiveCol(noteToPush.NoteText.StartOffset, out bool noExpansions);
					noteWasPushed = !noExpansions;
					if (noteWasPushed)
					{
						GatherNotesInActiveCol();
						GatherNoteIdsInActiveNoteFrame();
						// If pushing removed more than one caller, the note frame is refilled
						// without resizing.
						if (ActiveInlineNotes.Count < (inlineNotesCountBeforePush - 1))
							FillAndSizeActiveNoteFrame(true);
					}
				}
				CancelUtilities.CheckCancel();
				if (!ValidateNotesActiveCol())
				{
					// A failed shrink-first attempt resets the page and retries once with
					// shrinking disabled, so the recursion is at most one level deep.
					if (!options.DoNotShrink && PAGlobal.AppSettings.PreferShrinkFirst)
					{
						ResetPageToDefaults(true);
						noteToPush = AdjustNotesActiveColInner(out noteWasPushed, options.SetDoNotShrink(true)); //ResetPageToDefaults will set the FrameBottom back to the default position.
					}
					else
					{
						// If the FrameBottom is messed up, the next page's FirstBaseLine can get pushed down. Then, on the next page, the FnFrameBottom may be messed up too, resulting in the wrong
						// FootnoteOffset calculation. Then the current page may not shorten properly because the FootnoteOffset is wrong there. This is expensive, but the whole problem only
						// appears in very rare cases, so it shouldn't slow things down much in general.
						FitBodyFrameBottom();
					}
				}
				else
					noteToPush = null;
				return noteToPush;
			}
			CancelUtilities.CheckCancel();
			return null;
		}

		/// <summary>
		/// Fits the body bottom by moving it and calling back to place notes and validate after
		/// each move; only active with the development option.
		/// </summary>
		private void FitBodyFrameBottom()
		{
			if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
				IDUtilities.FitBodyFrameBottom(m_BodyFrame_Active, page, DocPreferencesActive.IsCJKJob, DocPreferencesActive.BodyLeading, DocPreferencesActive.BodyLineAki, () =>
				{
					PlaceNotesActiveCol();
					SetActiveNoteFrameInsets();
					SetMaxNoteFrameHeight(m_NoteFrame_Active);
					return ValidateNotesActiveCol();
				});
		}

		/// <summary>
		/// Overset matters only on frames with no next link and overset text judged important. With
		/// ContinueAfterErrors the whole page is scanned and false is returned at the end.
		/// </summary>
		private bool ValidateOverflows(bool showStatus, OperationOptions options)
		{
			var result = true;
			for (var i = 1; i <= page.TextFrames.Count; i++)
			{
				var tf = page.TextFrames.IDItem(i);
				if ((tf.Overflows && tf.NextTextFrame == null && tf.OverflowTextIsImportant()))
				{
					if (showStatus)
					{
						tf.Select();
						LogError(string.Format("The selected textFrame (\"{0}\") has overset text!", tf.Label),
							string.Format(NetLoc.Localizer.Str("The selected textFrame (\"{0}\") has overset text!"), tf.Label),
							NetLoc.Localizer.Str("Publishing Assistant"), options);
					}
					if (!options.ContinueAfterErrors)
						return false;
					result = false;
				}
			}
			return result;
		}

		/// <summary>
		/// True when anything on the page overflows and either body frame has no next link to take
		/// it.
		/// </summary>
		public override bool OverflowsWithoutNextLink()
		{
			if (Overflows())
			{
				if (m_BodyFrame_Primary.NextTextFrame == null || m_BodyFrame_Secondary.NextTextFrame == null)
					return true;
			}
			return false;
		}

		/// <summary>
		/// Validates the page, including validating notes, overflow, and placement.
		/// </summary>
		/// <returns></returns>
		public bool ValidatePage(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options)
		{
			var result = ValidateNotes(allowLastPageBodyOverflows, showStatus, options);
			if (result)
				result = ValidateOverflows(showStatus, options);

			if (result)
				result = !ColsAreSwapped();
			return result;
		}

		/// <summary>
		/// Validate that the notes fit in the page, aren't overamped, etc.
		/// </summary>
		/// <param name="showStatus"></param>
		/// <param name="options"></param>
		/// <returns></returns>
		public override bool ValidateNotes(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options)
		{
			var oldCol = m_ActiveCol;
			SetActiveColumn(DGCols.DGPrimary);
			var result1 = ValidateNotesActiveCol(showStatus);
			SetActiveColumn(DGCols.DGSecondary);
			var bResult = result1 && ValidateNotesActiveCol(showStatus);
			SetActiveColumn(oldCol);
			return bResult;
		}

		/// <summary>
		/// Diglot pages balance columns through alignment, so this check always passes.
		/// </summary>
		public override bool ValidateColumnBalance(bool showStatus, OperationOptions options)
		{
			return true;
		}

		/// <summary>
		/// Builds header and footer text from both body frames. The first page can use a centred
		/// page number, drop the footer, or drop the header according to its first-page option.
		/// </summary>
		private void PageHeaderFooterStrings(out string headerString, out string footerString, bool headerRTL, bool footerRTL, OperationOptions options)
		{
			var bodyFrames1 = new System.Collections.Generic.List<IDTextFrame>();
			var bodyFrames2 = new System.Collections.Generic.List<IDTextFrame>();
			bodyFrames1.Add(m_BodyFrame_Primary);
			bodyFrames2.Add(m_BodyFrame_Secondary);
			headerString = paDocument.Gatherer.CalculateHeaderFooterDataForDiglotFrames(
				true, page, bodyFrames1, DocPreferencesPrimary, bodyFrames2, DocPreferencesSecondary, headerRTL, options);
			footerString = paDocument.Gatherer.CalculateHeaderFooterDataForDiglotFrames(
				false, page, bodyFrames1, DocPreferencesPrimary, bodyFrames2, DocPreferencesSecondary, footerRTL, options);

			if (page.Id == Document.Pages.IDFirst().Id)
			{
				if (DocPreferencesPrimary.NeedSpecialFirstPageFooterPageNumbers)
				{
					footerString = Headers.HeaderFooterDataGatherer.CalculateCenteredPageNumberForDiglotFrames(DocPreferencesPrimary, DocPreferencesSecondary,
						page.Name, page.Side == InDesign.idPageSideOptions.idLeftHand);
				}
				else if (DocPreferencesPrimary.FirstPageHeaders == FirstPageHeadersOptions.NoHeaders)
				{
					footerString = "";
				}
				if (DocPreferencesPrimary.FirstPageHeaders != FirstPageHeadersOptions.NormalHeaders)
				{
					// otherwise, the previous page top and first page bottom headers might not be suppressed.
					headerString = "";
				}
			}
		}

		/// <summary>
		/// Reapplies the master's left and right edges to each body and note frame so primary and
		/// secondary sit in their master positions; top and bottom stay as they are.
		/// </summary>
		public void SwapLRPageColPositions(bool includeHeader, OperationOptions options)
		{
			IDTextFrame tf1 = new IDTextFrame(page.GetMasterPageItem("body", false), false);
			IDTextFrame tf1b = new IDTextFrame(page.GetMasterPageItem("body_DiglotSecondaryText", false), false);

			if (tf1 == null || tf1b == null)
				throw new InvalidPADataException("The master page in this book is corrupted.",
					NetLoc.Localizer.Str("The master page in this book is corrupted."));

			var tab1 = tf1.IDGeometricBounds();
			var tab2 = tf1b.IDGeometricBounds();

			var tab3 = m_BodyFrame_Primary.IDGeometricBounds();
			tab3[1] = tab1[1];
			tab3[3] = tab1[3];
			m_BodyFrame_Primary.GeometricBounds = tab3;

			tab3 = m_NoteFrame_Primary.IDGeometricBounds();
			tab3[1] = tab1[1];
			tab3[3] = tab1[3];
			m_NoteFrame_Primary.GeometricBounds = tab3;

			tab3 = m_BodyFrame_Secondary.IDGeometricBounds();
			tab3[1] = tab2[1];
			tab3[3] = tab2[3];
			m_BodyFrame_Secondary.GeometricBounds = tab3;

			tab3 = m_NoteFrame_Secondary.IDGeometricBounds();
			tab3[1] = tab2[1];
			tab3[3] = tab2[3];
			m_NoteFrame_Secondary.GeometricBounds = tab3;

			AdjustGutterRule(true);

			if (includeHeader)
				UpdateHeaderFooter(options);
		}

		/// <summary>
		/// Only the outside-column layout has a side-dependent position. A left page should have
		/// the primary column start at the right-margin distance, and a right page should have it
		/// end at page width minus the right margin.
		/// </summary>
		public bool ColsAreSwapped()
		{
			if (DocPreferencesPrimary.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
			{
				if (page.Side == InDesign.idPageSideOptions.idLeftHand)
				{
					return !m_BodyFrame_Primary.IDGeometricBound(1).PrettyDarnClose(page.MarginPreferences.IDRight());
				}
				else
				{
					return !m_BodyFrame_Primary.IDGeometricBound(3).PrettyDarnClose(page.IDBound(3) - page.IDBound(1) - page.MarginPreferences.IDRight());
				}
			}
			return false;
		}

		public override bool IntroFrameHasOverflowed()
		{
			//presumably not used, no operation required. Intro notes are separate from page notes.
			return false;
		}

		public override bool TableCellOverflows()
		{
			return BodyFrames.TableCellOverflows();
		}

		/// <summary>
		/// Fails with a message when either frame is missing. Text direction comes from the first
		/// paragraph of each frame.
		/// </summary>
		public override bool ValidateHeaderFooter(out LocalizedString details, OperationOptions options)
		{
			if (headerFrame == null || footerFrame == null)
			{
				details = new LocalizedString(" " + string.Format("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
					" " + string.Format(NetLoc.Localizer.Str("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name));
				return false;
			}
			var headerRTL = false;
			if (headerFrame.Paragraphs.Count > 0)
				headerRTL = (headerFrame.Paragraphs.IDFirst().ParagraphDirection == InDesign.idParagraphDirectionOptions.idRightToLeftDirection);
			var footerRTL = false;
			if (footerFrame.Paragraphs.Count > 0)
				footerRTL = (footerFrame.Paragraphs.IDFirst().ParagraphDirection == InDesign.idParagraphDirectionOptions.idRightToLeftDirection);

			PageHeaderFooterStrings(out string headerString, out string footerString, headerRTL, footerRTL, options);

			return page.CheckMappedHeaderFooter(headerFrame, Job, headerString, true, out details) &&
				page.CheckMappedHeaderFooter(footerFrame, Job, footerString, false, out details);
		}

		/// <summary>
		/// Ensures styles and tab stops exist, fixes the header and footer's horizontal bounds,
		/// then fills them. The header style is chosen from the running-header source and the
		/// footer style from the page-number source, each by page side. Unknown sources throw.
		/// </summary>
		public override void UpdateHeaderFooter(OperationOptions options)
		{
			SetupLRHeaderStyles();
			SetupLRFooterStyles();
			SetupHeadFootRefCharStyles();
			FixHeaderFooterLRPositions();
			InDesign.ParagraphStyle headerStyle;
			switch (DocPreferencesPrimary.DiglotRunningHeaderSource)
			{
				case DiglotRunningHeaderSources.PrimaryText:
					{
						headerStyle = Document.ParagraphStyles.IDItem(((page.Side == InDesign.idPageSideOptions.idLeftHand) ? "head LeftPg" : "head RightPg"));
						break;
					}
				case DiglotRunningHeaderSources.SecondaryText:
					{
						headerStyle = Document.ParagraphStyles.IDItem(((page.Side == InDesign.idPageSideOptions.idLeftHand) ? "head LeftPg_Diglot" : "head RightPg_Diglot"));
						break;
					}
				case DiglotRunningHeaderSources.TextInPageOutsideColumn:
					{
						if (page.Side == InDesign.idPageSideOptions.idLeftHand)
							headerStyle = Document.ParagraphStyles.IDItem("head LeftPg");
						else
						{
							if (DocPreferencesPrimary.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
								headerStyle = Document.ParagraphStyles.IDItem("head RightPg");
							else
								headerStyle = Document.ParagraphStyles.IDItem("head RightPg_Diglot");
						}
						break;
					}
				default:
					{
						throw new System.NotSupportedException("Unknown diglot type.");
					}
			}

			InDesign.ParagraphStyle footerStyle;

			switch (DocPreferencesPrimary.DiglotPgNumSource)
			{
				case DiglotRunningHeaderSources.PrimaryText:
					{
						footerStyle = Document.ParagraphStyles.IDItem(((page.Side == InDesign.idPageSideOptions.idLeftHand) ? "foot LeftPg" : "foot RightPg"));
						break;
					}
				case DiglotRunningHeaderSources.SecondaryText:
					{
						footerStyle = Document.ParagraphStyles.IDItem(((page.Side == InDesign.idPageSideOptions.idLeftHand) ? "foot LeftPg_Diglot" : "foot RightPg_Diglot"));
						break;
					}
				case DiglotRunningHeaderSources.TextInPageOutsideColumn:
					{
						if (page.Side == InDesign.idPageSideOptions.idLeftHand)
							footerStyle = Document.ParagraphStyles.IDItem("foot LeftPg");
						else
						{
							if (DocPreferencesPrimary.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
								footerStyle = Document.ParagraphStyles.IDItem("foot RightPg");
							else
								footerStyle = Document.ParagraphStyles.IDItem("foot RightPg_Diglot");
						}
						break;
					}
				default:
					{
						throw new System.NotSupportedException("Unknown diglot type.");
					}
			}

			bool headerRTL = headerStyle.ParagraphDirection == InDesign.idParagraphDirectionOptions.idRightToLeftDirection;
			bool footerRTL = footerStyle.ParagraphDirection == InDesign.idParagraphDirectionOptions.idRightToLeftDirection;

			var headerString = "";
			var footerString = "";
			PageHeaderFooterStrings(out headerString, out footerString, headerRTL, footerRTL, options);

			if (headerFrame == null)
				ErrorUtils.FirstTimeTraceFail("Expected header frame.");
			else
				IDUtilities.MapAndPlaceHeaderFooter(Job, headerFrame, headerString, true, page, headerStyle.Name);
			if (footerFrame == null)
				ErrorUtils.FirstTimeTraceFail("Expected footer frame.");
			else
				IDUtilities.MapAndPlaceHeaderFooter(Job, footerFrame, footerString, false, page, footerStyle.Name);

			GeometryUtilities.AdjustHeaderMargins(headerFrame, DocPreferencesPrimary.RequiresIDME && DocPreferencesPrimary.RTLPageBinding);
		}

		protected override HeaderFooterValues HeaderFooterStrings(OperationOptions options)
		{
			throw new System.NotSupportedException();
		}

		/// <summary>
		/// Draws one vertical rule midway between the columns. It runs from the top margin, moved
		/// by the top offset, down to the lower of the two columns' last baselines plus the bottom
		/// offset. A column with notes ends at its last note line. The GutterRuleOffsets setting
		/// decides whether the body leading is added to the top and whether the top offset is
		/// subtracted or added.
		/// </summary>
		protected override System.Collections.Generic.List<double[]> CalculateGutterRules()
		{
			var result = new System.Collections.Generic.List<double[]>();
			if (!DocPreferencesPrimary.ColumnGutterRule)
				return result;
			var topOfBodyFrames = page.MarginPreferences.IDTop() + DocPreferencesPrimary.BodyLeading;
			if (!breakingChanges[BreakingChangesEnum.GutterRuleOffsets])
				topOfBodyFrames = page.MarginPreferences.IDTop();
			double bottomOfPrimary = 0;
			if (string.IsNullOrWhiteSpace(m_NoteFrame_Primary.IDContents()))
			{
				// The last line is used only if it really sits in this frame; otherwise this
				// column contributes 0.
				if (m_BodyFrame_Primary.Lines.Count > 0 && m_BodyFrame_Primary.Lines.IDLast().LineIsInFrame(m_BodyFrame_Primary)) // weird things can happen if the character ends at the end of a previous frame
					bottomOfPrimary = IDUtilities.GetVisualBaseline(m_BodyFrame_Primary.Lines.IDLast());
			}
			else
				bottomOfPrimary = IDUtilities.GetVisualBaseline(m_NoteFrame_Primary.Lines.IDLast());
			double bottomOfSecondary = 0;
			if (string.IsNullOrWhiteSpace(m_NoteFrame_Secondary.IDContents()))
			{
				if (m_BodyFrame_Secondary.Lines.Count > 0 && m_BodyFrame_Secondary.Lines.IDLast().LineIsInFrame(m_BodyFrame_Secondary)) // weird things can happen if the character ends at the end of a previous frame
					bottomOfSecondary = IDUtilities.GetVisualBaseline(m_BodyFrame_Secondary.Lines.IDLast());
			}
			else
				bottomOfSecondary = IDUtilities.GetVisualBaseline(m_NoteFrame_Secondary.Lines.IDLast());

			double primaryRight, secondaryLeft;
			// On right pages with the primary in the outside column, the secondary frame is on the
			// left, so the frames swap roles.
			if (page.Side == InDesign.idPageSideOptions.idLeftHand ||
				DocPreferencesPrimary.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInLeftColumn)
			{
				primaryRight = m_BodyFrame_Primary.IDGeometricBound(3);
				secondaryLeft = m_BodyFrame_Secondary.IDGeometricBound(1);
			}
			else
			{
				primaryRight = m_BodyFrame_Secondary.IDGeometricBound(3);
				secondaryLeft = m_BodyFrame_Primary.IDGeometricBound(1);
			}

			var lineBounds = new double[4];
			if (breakingChanges[BreakingChangesEnum.GutterRuleOffsets])
				lineBounds[0] = topOfBodyFrames - DocPreferencesPrimary.ColumnGutterRuleTopOffset;
			else
				lineBounds[0] = topOfBodyFrames + DocPreferencesPrimary.ColumnGutterRuleTopOffset;
			lineBounds[2] = System.Math.Max(bottomOfPrimary, bottomOfSecondary) + DocPreferencesPrimary.ColumnGutterRuleBottomOffset;
			// Midpoint of the gap, e.g. primary right 100 and secondary left 110 give 105.
			lineBounds[1] = (primaryRight + secondaryLeft) / 2;
			lineBounds[3] = lineBounds[1];
			result.Add(lineBounds);
			return result;
		}

		/// <summary>
		/// Refits header and footer frames to the page's left and right margins, honouring
		/// right-to-left.
		/// </summary>
		private void FixHeaderFooterLRPositions()
		{
			if (headerFrame != null)
			{
				var geometricBounds = headerFrame.IDGeometricBounds();
				GeometryUtilities.AdjustGbLeftRightMargins(page, geometricBounds, DocPreferencesPrimary.RTL);
				headerFrame.GeometricBounds = geometricBounds;
			}
			if (footerFrame != null)
			{
				var geometricBounds = footerFrame.IDGeometricBounds();
				GeometryUtilities.AdjustGbLeftRightMargins(page, geometricBounds, DocPreferencesPrimary.RTL);
				footerFrame.GeometricBounds = geometricBounds;
			}
		}

		#region Diglot Alignment

		/// <summary>
		/// True when chapter alignment is selected and the two columns' chapters differ in count,
		/// or any pair sits more than the alignment tolerance apart vertically. Returns false when
		/// either column has no chapters.
		/// </summary>
		private bool ChaptersNeedToBeBalanced()
		{
			if (DocPreferencesPrimary.DiglotAlignmentOption != PADocPreferences.DiglotAlignmentOptions.AlignChapters)
				return false;

			GatherVersePointsOnPage();
			System.Collections.Generic.List<VersePoint> dgPrimaryChapters;
			System.Collections.Generic.List<VersePoint> dgSecondaryChapters;
			// Heading-style chapters are read from the "c" and "c_Diglot" paragraph styles;
			// otherwise chapter starts are verse points whose first verse is 1.
			if (BothColsHaveHeadingChapters())
			{
				dgPrimaryChapters = FindChapterParaStyle(m_BodyFrame_Primary, "c");
				dgSecondaryChapters = FindChapterParaStyle(m_BodyFrame_Secondary, "c_Diglot");
			}
			else
			{
				dgPrimaryChapters = FindChapterCharStyle(m_VersePoints_Primary);
				dgSecondaryChapters = FindChapterCharStyle(m_VersePoints_Secondary);
			}

			if (!dgPrimaryChapters.Any() || !dgSecondaryChapters.Any())
				return false;

			if (dgPrimaryChapters.Count != dgSecondaryChapters.Count)
				return true;

			for (int i = dgSecondaryChapters.Count - 1; i >= 0; i--)
			{
				if (!CheckVersePoints(dgPrimaryChapters[i], dgSecondaryChapters[i]))
					return true;
			}
			return false;
		}

		/// <summary>
		/// Like ChaptersNeedToBeBalanced, but for verse paragraphs reduced to the pairs both
		/// columns share.
		/// </summary>
		private bool VerseParasNeedToBeBalanced()
		{
			if (DocPreferencesPrimary.DiglotAlignmentOption != PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs &&
				DocPreferencesPrimary.DiglotAlignmentOption != PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads)
				return false;

			GatherVersePointsOnPage();
			var dgPrimaryParas = FindVerseParas(m_VersePoints_Primary);
			var dgSecondaryParas = FindVerseParas(m_VersePoints_Secondary);
			MatchCommonVerseParas(dgPrimaryParas, dgSecondaryParas);
			if (dgPrimaryParas.Count == 0 || dgSecondaryParas.Count == 0)
				return false;

			if (dgPrimaryParas.Count != dgSecondaryParas.Count)
				return true;

			for (int i = dgSecondaryParas.Count - 1; i >= 0; i--)
			{
				if (!CheckVersePoints(dgPrimaryParas[i], dgSecondaryParas[i]))
					return true;
			}

			return false;
		}

		private bool BothColsHaveHeadingChapters()
		{
			// Psalms, by a document name starting "19", use their own chapter-number setting when
			// both columns give it as a heading.
			if (Document.Name.StartsWith("19", System.StringComparison.Ordinal) && DocPreferencesPrimary.PsalmsChapterNumber == "Heading" && DocPreferencesSecondary.PsalmsChapterNumber == "Heading")
				return true;

			return DocPreferencesPrimary.ChapterNumber == "Heading" && DocPreferencesSecondary.ChapterNumber == "Heading";
		}

		/// <summary>
		/// Modifies the column following the call with the lower-numbered chapter by adding blank lines above the verse point
		/// so that the chapters line up on the page.
		/// </summary>
		/// <returns>The blank lines that were added to one of the columns</returns>
		private System.Collections.Generic.List<InDesign.Paragraph> BalanceChaptersOnPage(OperationOptions options)
		{
			//now adjust the white space frame
			var primaryPara = m_BodyFrame_Primary.Paragraphs;
			var secondaryPara = m_BodyFrame_Secondary.Paragraphs;
			System.Collections.Generic.List<InDesign.Paragraph> result = new System.Collections.Generic.List<InDesign.Paragraph>();

			//Just in case
			IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
			RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Primary);
			IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
			RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Secondary);

			GatherVersePointsOnPage();
			System.Collections.Generic.List<VersePoint> dgPrimaryChapters;
			System.Collections.Generic.List<VersePoint> dgSecondaryChapters;
			if (BothColsHaveHeadingChapters())
			{
				dgPrimaryChapters = FindChapterParaStyle(m_BodyFrame_Primary, "c");
				dgSecondaryChapters = FindChapterParaStyle(m_BodyFrame_Secondary, "c_Diglot");
			}
			else
			{
				dgPrimaryChapters = FindChapterCharStyle(m_VersePoints_Primary);
				dgSecondaryChapters = FindChapterCharStyle(m_VersePoints_Secondary);
			}
			int n;

			// No chapters in one column: if that column also has no verses and the other ends in
			// intro matter, the verse column is cut after its last intro paragraph.
			if (dgPrimaryChapters.Count == 0 || dgSecondaryChapters.Count == 0)
			{
				if (!m_VersePoints_Primary.Any() && m_VersePoints_Secondary.Any())
				// We have extra space at the top of the secondary column
				{
					if (primaryPara.IDLast().IDAppliedParagraphStyle().Name.StartsWith("i", System.StringComparison.Ordinal)
						&& Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
					{
						//set white space frame to end of previous paragraph
						var fip = FindPreviousIntroPara(m_BodyFrame_Secondary, m_VersePoints_Secondary.First().InsertionPoint);
						if (fip == null)
						{
							// We don't know why this would happen, but we have records of at least one occurrence. We'll just set the frame to a very small value.
							SetFrameHeight(m_BodyFrame_Secondary, 0.01);
						}
						else
						{
							SetFrameBottom(m_BodyFrame_Secondary, IDUtilities.GetAnchorBaseline(fip.Lines.IDLast()) + fip.Lines.IDLast().IDDescent());
						}
					}
					return result;
				}
				else if (m_VersePoints_Primary.Any() && !m_VersePoints_Secondary.Any())
				{
					if (secondaryPara.IDLast().IDAppliedParagraphStyle().Name.StartsWith("i", System.StringComparison.Ordinal)
						&& Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
					{
						//set white space frame to end of previous paragraph
						var fip = FindPreviousIntroPara(m_BodyFrame_Primary, m_VersePoints_Primary.First().InsertionPoint);
						if (fip == null)
						{
							// We don't know why this would happen, but we have records of at least one occurrence. We'll just set the frame to a very small value.
							SetFrameHeight(m_BodyFrame_Primary, 0.01);
						}
						else
						{
							SetFrameBottom(m_BodyFrame_Primary, IDUtilities.GetAnchorBaseline(fip.Lines.IDLast()) + fip.Lines.IDLast().IDDescent());
						}
					}
					return result;
				}
			}

			// A column that has verses of a chapter whose heading is only in the other column
			// started that chapter on an earlier page. This page cannot be aligned, so an
			// exception is thrown.
			if (!dgPrimaryChapters.Any() && dgSecondaryChapters.Any())
			{
				if (m_VersePoints_Primary.Any() && m_VersePoints_Primary.First().ChapterInOtherColVersification == dgSecondaryChapters.First().Chapter)
				{
					//We have extra space at the top of the first column
					string engMsg = string.Format("It appears that primary chapter {0} starts on a previous page. This page cannot be adjusted.", dgSecondaryChapters.First().Chapter);
					string details = string.Format(NetLoc.Localizer.Str("It appears that primary chapter {0} starts on a previous page. This page cannot be adjusted."), dgSecondaryChapters.First().Chapter);
					throw new InvalidPADataException(engMsg, details);
				}
			}
			else if (dgPrimaryChapters.Any() && !dgSecondaryChapters.Any())
			{
				if (m_VersePoints_Secondary.Any() && m_VersePoints_Secondary.First().ChapterInOtherColVersification == dgPrimaryChapters.First().Chapter)
				{
					//We have extra space at the top of the second column
					string engMsg = string.Format("It appears that secondary chapter {0} starts on a previous page. This page cannot be adjusted.", dgPrimaryChapters.First().Chapter);
					string details = string.Format(NetLoc.Localizer.Str("It appears that secondary chapter {0} starts on a previous page. This page cannot be adjusted."), dgPrimaryChapters.First().Chapter);
					throw new InvalidPADataException(engMsg, details);
				}
			}

			var maxloop = (dgPrimaryChapters.Count > dgSecondaryChapters.Count) ? dgPrimaryChapters.Count : dgSecondaryChapters.Count;
			for (n = 0; n <= maxloop - 1; n++)
			{
				if (n >= dgPrimaryChapters.Count)
				{
					IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
					PushChapToNextPage(dgSecondaryChapters[n]);
					return result;
				}
				if (n >= dgSecondaryChapters.Count)
				{
					IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
					PushChapToNextPage(dgPrimaryChapters[n]);
					return result;
				}
				if (dgPrimaryChapters[n].Chapter != dgSecondaryChapters[n].Chapter)
					return result;
				//Adding extra space.
				result.AddRange(LineUpVersePoints(dgPrimaryChapters[n], dgSecondaryChapters[n], options));
			}
			return result;
		}

		/// <summary>
		/// Checks the white space between the given verse points to make sure they match (or are close enough to match).
		/// </summary>
		/// <param name="primaryVersePoint"></param>
		/// <param name="secondaryVersePoint"></param>
		/// <returns>True if white space matches; otherwise False</returns>
		private bool CheckVersePoints(VersePoint primaryVersePoint, VersePoint secondaryVersePoint)
		{
			if (DocPreferencesPrimary.DiglotMaintainRegistration)
			{
				var visualBaselinePrimary = IDUtilities.GetVisualBaseline(primaryVersePoint.Metadata);
				var visualBaselineSecondary = IDUtilities.GetVisualBaseline(secondaryVersePoint.Metadata) + DocPreferencesPrimary.SecondaryTextOffset;
				var maxLeading = System.Math.Max(DocPreferencesPrimary.BodyLeading, DocPreferencesSecondary.BodyLeading) / 2;
				if (visualBaselinePrimary > visualBaselineSecondary + maxLeading)
					return false;
				if (visualBaselineSecondary > visualBaselinePrimary + maxLeading)
					return false;
			}
			else
			{
				if (!MathUtilities.DoubleEquals(IDUtilities.GetVisualBaseline(primaryVersePoint.Metadata), IDUtilities.GetVisualBaseline(secondaryVersePoint.Metadata) + DocPreferencesPrimary.SecondaryTextOffset, 1.0.ToRulerUnits(Document)))
					return false;
			}
			return true;
		}

		private System.Collections.Generic.List<InDesign.Paragraph> LineUpVersePoints(VersePoint primaryVersePoint, VersePoint secondaryVersePoint, OperationOptions options)
		{
			if (!CheckVersePoints(primaryVersePoint, secondaryVersePoint))
			{
				return LineUpHiddenText(primaryVersePoint.Metadata, secondaryVersePoint.Metadata, true, options);
			}
			return new System.Collections.Generic.List<InDesign.Paragraph>();
		}

		/// <summary>
		/// Cuts the frame above a chapter so it starts on the next page. It cuts above the start of
		/// its section when one exists, otherwise midway between the chapter's first baseline and
		/// the previous paragraph's last. With no previous paragraph, the cut is half a leading
		/// above. Only runs with the development option.
		/// </summary>
		private void PushChapToNextPage(VersePoint vpt)
		{
			if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
			{
				var tf = vpt.Metadata.StartOffset.MyParentTextFrame();
				if (tf == null)
					return;
				var p1 = vpt.Metadata.StartOffset.Paragraphs.IDFirst();
				var sos = FindStartOfSection(p1);
				if (sos != null)
				{
					SetFrameBottom(tf, sos.IDBaseline());
					return;
				}

				var p = GetPreviousParagraphInFrame(p1, tf);
				double y;
				if (p == null)
				{
					y = p1.Lines.IDFirst().GetAnchorBaseline() - p1.IDActualLeading().ToRulerUnits(Document) / 2;
				}
				else
				{
					//set white space frame to end of previous paragraph
					y = (p1.Lines.IDFirst().GetAnchorBaseline() + p.Lines.IDLast().GetAnchorBaseline()) / 2;
				}
				SetFrameBottom(tf, y);
			}
		}

		/// <summary>
		/// Modifies the column following the call with the lower-numbered chapter by adding blank lines above the verse point
		/// so that the chapters line up on the page.
		/// </summary>
		/// <returns>The blank lines that were added to one of the columns</returns>
		private System.Collections.Generic.List<InDesign.Paragraph> BalanceParagraphsOnPage(OperationOptions options)
		{
			//now adjust the white space frame
			var primaryPara = m_BodyFrame_Primary.Paragraphs;
			var secondaryPara = m_BodyFrame_Secondary.Paragraphs;
			System.Collections.Generic.List<InDesign.Paragraph> result = new System.Collections.Generic.List<InDesign.Paragraph>();

			//Just in case
			IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
			RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Primary);
			IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
			RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Secondary);

			GatherVersePointsOnPage();
			var dgPrimaryParas = FindVerseParas(m_VersePoints_Primary);
			var dgSecondaryParas = FindVerseParas(m_VersePoints_Secondary);
			MatchCommonVerseParas(dgPrimaryParas, dgSecondaryParas);

			if (dgPrimaryParas.Count == 0 || dgSecondaryParas.Count == 0)
			{
				if (!m_VersePoints_Primary.Any() && m_VersePoints_Secondary.Any())
				{
					//We have extra space at the top of the first column
					if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms)
						&& primaryPara.IDLast().IDAppliedParagraphStyle().Name.StartsWith("i", System.StringComparison.Ordinal))
					{
						//set white space frame to end of previous paragraph
						var fip = FindPreviousIntroPara(m_BodyFrame_Secondary, m_VersePoints_Secondary.First().InsertionPoint);
						if (fip == null)
						{
							// We don't know why this would happen, but we have records of at least one occurrence. We'll just set the frame to a very small value.
							SetFrameHeight(m_BodyFrame_Secondary, 0.01);
						}
						else
						{
							SetFrameBottom(m_BodyFrame_Secondary, IDUtilities.GetAnchorBaseline(fip.Lines.IDLast()) + fip.Lines.IDLast().IDDescent());
						}
					}
					return result;
				}
				else if (m_VersePoints_Primary.Any() && !m_VersePoints_Secondary.Any())
				{
					//We have extra space at the top of the second column
					if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms)
						&& secondaryPara.IDLast().IDAppliedParagraphStyle().Name.StartsWith("i", System.StringComparison.Ordinal))
					{
						//set white space frame to end of previous paragraph
						var fip = FindPreviousIntroPara(m_BodyFrame_Primary, m_VersePoints_Primary.First().InsertionPoint);
						if (fip == null)
						{
							// We don't know why this would happen, but we have records of at least one occurrence. We'll just set the frame to a very small value.
							SetFrameHeight(m_BodyFrame_Primary, 0.01);
						}
						else
						{
							SetFrameBottom(m_BodyFrame_Primary, IDUtilities.GetAnchorBaseline(fip.Lines.IDLast()) + fip.Lines.IDLast().IDDescent());
						}
					}
					return result;
				}
			}
			var numberOfVerseParas = System.Math.Max(dgPrimaryParas.Count, dgSecondaryParas.Count);
			if (numberOfVerseParas == 0)
				return BalanceChaptersOnPage(options);
			for (var i = 0; i < numberOfVerseParas; i++)
			{
				// Stops at the first pair that does not refer to the same verse, or whose starts
				// are not on one page.
				if (dgPrimaryParas[i].FirstVerse != dgSecondaryParas[i].FirstVerseInOtherColVersification || dgPrimaryParas[i].Chapter != dgSecondaryParas[i].ChapterInOtherColVersification)
					return result;
				var page0 = dgPrimaryParas[i].Metadata.StartOffset.MyParentPage();
				if (page0 == null)
					return result;
				var page1 = dgSecondaryParas[i].Metadata.StartOffset.MyParentPage();
				if (page1 == null)
					return result;
				if (page0.Id != page1.Id)
					return result;
				//Add extra space to balance the columns.
				result.AddRange(LineUpVersePoints(dgPrimaryParas[i], dgSecondaryParas[i], options));
			}
			return result;
		}

		/// <summary>
		/// This method removes VersePoints in the given DGcolumns in such a way that pairs can be properly balanced.
		/// It loops backwards through the list of VersePoints in dgPrimaryParas and removes any entries in dgPrimaryParas
		/// where there isn't a matching VersePoint (by chapter and first verse) in dgSecondaryParas. Then it does the same
		/// for the entries in dgSecondaryParas against those remaining in dgPrimaryParas.
		/// Finally, it walks both lists in step. Where the entries at an index differ, it drops entries from one of the lists
		/// up to the next matching pair; once no match can be found, both lists are truncated at that index.
		/// </summary>
		/// <param name="dgPrimaryParas"></param>
		/// <param name="dgSecondaryParas"></param>
		private void MatchCommonVerseParas(System.Collections.Generic.List<VersePoint> dgPrimaryParas, System.Collections.Generic.List<VersePoint> dgSecondaryParas)
		{
			// Copies of the lists are walked in reverse so items can be removed from the originals
			// while looping.
			foreach (var primaryVP in Utilities.ListUtilities.ListReverse(dgPrimaryParas))
			{
				var cont = false; // Indicates whether the current primary VP has found a matching secondary VP, initialized to false.
				foreach (var secondaryVP in dgSecondaryParas)
				{
					if (primaryVP.Chapter == secondaryVP.ChapterInOtherColVersification &&
						primaryVP.FirstVerse == secondaryVP.FirstVerseInOtherColVersification)
					{
						// In section-head mode, a shared verse only counts when both are verse 1
						// or both start a section.
						if (DocPreferencesPrimary.DiglotAlignmentOption != PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads
							|| primaryVP.FirstVerse == 1 && secondaryVP.FirstVerse == 1
							|| FindStartOfSection(primaryVP.InsertionPoint.Paragraphs.IDFirst()) != null
							&& FindStartOfSection(secondaryVP.InsertionPoint.Paragraphs.IDFirst()) != null)
						{
							cont = true;
							break;
						}
					}
				}
				if (!cont)
				{
					dgPrimaryParas.Remove(primaryVP);
				}
			}
			foreach (var secondaryVP in Utilities.ListUtilities.ListReverse(dgSecondaryParas))
			{
				var cont = false;
				foreach (var primaryVP in Utilities.ListUtilities.ListReverse(dgPrimaryParas))
				{
					if (secondaryVP.Chapter == primaryVP.ChapterInOtherColVersification &&
						secondaryVP.FirstVerse == primaryVP.FirstVerseInOtherColVersification)
					{
						if (DocPreferencesPrimary.DiglotAlignmentOption != PADocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads
							|| primaryVP.FirstVerse == 1 && secondaryVP.FirstVerse == 1
							|| FindStartOfSection(primaryVP.InsertionPoint.Paragraphs.IDFirst()) != null
							&& FindStartOfSection(secondaryVP.InsertionPoint.Paragraphs.IDFirst()) != null)
						{
							cont = true;
							break;
						}
					}
				}
				if (!cont)
				{
					dgSecondaryParas.Remove(secondaryVP);
				}
			}
			// After filtering, the lists are walked together. A mismatch drops the fewest entries
			// from one side to reach the next matching pair; when no later match exists, both
			// lists are cut at that index.
			int i = 0;
			while (i < dgPrimaryParas.Count && i < dgSecondaryParas.Count)
			{
				if (dgPrimaryParas[i].FirstVerse == dgSecondaryParas[i].FirstVerseInOtherColVersification &&
					dgPrimaryParas[i].Chapter == dgSecondaryParas[i].ChapterInOtherColVersification)
				{
					i++;
				}
				else
				{
					int diff = 1;
					bool hasClosingMatch = false;
					while (diff + i < dgPrimaryParas.Count || diff + i < dgSecondaryParas.Count)
					{
						if (diff + i < dgPrimaryParas.Count &&
							dgPrimaryParas[diff + i].FirstVerse == dgSecondaryParas[i].FirstVerseInOtherColVersification &&
							dgPrimaryParas[diff + i].Chapter == dgSecondaryParas[i].ChapterInOtherColVersification)
						{
							hasClosingMatch = true;
							for (int j = 0; j < diff; j++)
							{
								dgPrimaryParas.RemoveAt(i);
							}
							break;
						}
						if (diff + i < dgSecondaryParas.Count &&
							dgPrimaryParas[i].FirstVerse == dgSecondaryParas[diff + i].FirstVerseInOtherColVersification &&
							dgPrimaryParas[i].Chapter == dgSecondaryParas[diff + i].ChapterInOtherColVersification)
						{
							hasClosingMatch = true;
							for (int j = 0; j < diff; j++)
							{
								dgSecondaryParas.RemoveAt(i);
							}
							break;
						}
						diff++;
					}
					if (hasClosingMatch)
						i++;
					else
						break;
				}
			}
			while (i < dgPrimaryParas.Count)
			{
				dgPrimaryParas.RemoveAt(i);
			}
			while (i < dgSecondaryParas.Count)
			{
				dgSecondaryParas.RemoveAt(i);
			}
		}

		/// <summary>
		/// Walks back from the paragraph at ip to the nearest earlier paragraph whose style name
		/// starts with "i". Returns null if it reaches the frame's first paragraph first.
		/// </summary>
		private static InDesign.Paragraph FindPreviousIntroPara(IDTextFrame tf, InDesign.InsertionPoint ip)
		{
			var paras = tf.Paragraphs;
			var p = ip.Paragraphs.IDFirst();
			var firstPara = paras.IDFirst().Index;
			do
			{
				if (p.Index == firstPara)
					return null;
				p = paras.IDPrevious(p);
			} while (!p.IDAppliedParagraphStyle().Name.StartsWith("i", System.StringComparison.Ordinal));
			return p;
		}

		/// <summary>
		/// Inserts line breaks in the frame with the higher position for the given metadata.
		/// </summary>
		/// <param name="primaryMetadata"></param>
		/// <param name="secondaryMetadata"></param>
		/// <param name="useStartOfSection"></param>
		/// <param name="options"></param>
		/// <returns></returns>
		private System.Collections.Generic.List<InDesign.Paragraph> LineUpHiddenText(TextMetadata primaryMetadata, TextMetadata secondaryMetadata,
			bool useStartOfSection, OperationOptions options)
		{
			var result = new System.Collections.Generic.List<InDesign.Paragraph>();
			var primaryRowY = IDUtilities.GetVisualBaseline(primaryMetadata);
			var secondaryRowY = IDUtilities.GetVisualBaseline(secondaryMetadata) + DocPreferencesPrimary.SecondaryTextOffset;

			// Space is always added to the column that sits higher, by the gap between the two
			// baselines.
			if (primaryRowY > secondaryRowY)
			{
				IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
				result = AddSpaceAboveParagraph(secondaryMetadata.StartOffset.Paragraphs.IDFirst(), primaryRowY - secondaryRowY, useStartOfSection, options, DocPreferencesSecondary);
			}
			else if (secondaryRowY > primaryRowY)
			{
				IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
				result = AddSpaceAboveParagraph(primaryMetadata.StartOffset.Paragraphs.IDFirst(), secondaryRowY - primaryRowY, useStartOfSection, options, DocPreferencesPrimary);
			}
			GatherVersePointsOnPage();
			return result;
		}

		/// <summary>
		/// Moves the given text frame down and then checks to make sure that the text frame has the minimum height. The position and height of the text frame will both be adjusted if necessary.
		/// </summary>
		/// <param name="tf"></param>
		/// <param name="amount"></param>
		private void MoveFrameDown(IDTextFrame tf, double amount, PADocPreferences docPreferences)
		{
			if (DocPreferencesPrimary.DiglotMaintainRegistration)
			{
				amount = System.Math.Round(amount / docPreferences.BodyLeading) * docPreferences.BodyLeading;
			}
			double[] gb = tf.IDGeometricBounds();
			gb[0] += amount;
			var bottom = gb[2] - docPreferences.MinimumFrameHeightInRulerUnits;
			if (gb[0] > bottom)
				gb[0] = bottom;
			tf.GeometricBounds = gb;
		}

		/// <summary>
		/// Adds extra space to the start of the given paragraph and picks appropriate lines at which to split paragraphs up if
		/// the amount is bigger than the leading setting.
		/// </summary>
		/// <param name="p">The first InDesign.Paragraph in the textframe</param>
		/// <param name="amount">in ruler units</param>
		/// <param name="useStartOfSection"></param>
		/// <returns>the list of paragraphs that could be affected</returns>
		private System.Collections.Generic.List<InDesign.Paragraph> AddSpaceAboveParagraph(InDesign.Paragraph p, double amount, bool useStartOfSection, OperationOptions options, PADocPreferences docPreferences)
		{
			// Adding space above only moves text in a top-aligned frame, so any other vertical
			// justification is an error.
			if (p.MyParentTextFrame().TextFramePreferences.VerticalJustification != InDesign.idVerticalJustification.idTopAlign)
			{
				var pageName = p.MyParentPage().Name;
				string msg = string.Format("Page \"{0}\" cannot be aligned because the textFrame is not set to vertically align to the top.", pageName);
				string details = string.Format(NetLoc.Localizer.Str("Page \"{0}\" cannot be aligned because the textFrame is not set to vertically align to the top."), pageName);
				throw new InvalidPADataException(msg, details);
			}

			var result = new System.Collections.Generic.List<InDesign.Paragraph>();

			// When asked, the space goes above the whole section head group, not between the head
			// and its verse.
			InDesign.Paragraph para1 = null;
			if (useStartOfSection)
				para1 = FindStartOfSection(p);
			if (para1 == null)
				para1 = p;

			// Add space at top of frame
			InDesign.InsertionPoint insPt = para1.InsertionPoints.IDFirst();
			var oldVisualBaseline = IDUtilities.GetVisualBaseline(insPt);

			// For the first paragraph in the frame, the frame itself is moved down instead of
			// inserting paragraphs.
			if (para1.MyParentTextFrame().Paragraphs.IDFirst().Index == para1.Index)
			{
				MoveFrameDown(p.IDParentTextFrames().Last(), amount, docPreferences);
			}
			else if (DocPreferencesPrimary.DiglotMaintainRegistration)
			{
				// In big fonts, the natural leading can exceed the adjusted leading. If the adjustment is more than one leading, we're going to want to keep adding
				// space until we can match the top around the line.
				var newVisualBaseline = oldVisualBaseline;
				// One body-leading blank paragraph is added at a time until the baseline is within
				// half a leading of the target, so the result snaps to whole lines.
				while (newVisualBaseline < (oldVisualBaseline + amount - docPreferences.BodyLeading/2)) // This is the BodyLeading, not IDActualLeading, because we want
																		  // to round this to the nearest number of lines.
				{
					// Make a carriage return
					insPt.Contents = "\r";
					var tempParagraph = insPt.Paragraphs.IDFirst();

					IDUtilities.MyApplyCharacterStyle(tempParagraph, Document.CharacterStyles.IDFirst());
					IDUtilities.MyApplyParagraphStyle(tempParagraph, Document.ParagraphStyles.IDItem("DiglotExtraSpace"), true);
					tempParagraph.Leading = docPreferences.BodyLeadingInPoints;
					result.Add(tempParagraph);
					newVisualBaseline = IDUtilities.GetVisualBaseline(para1.InsertionPoints.IDFirst());
					// We need to get a new InsertionPoint, otherwise we are just fooling ourselves with visualBaseline stuff that hasn't been updated yet.
					insPt = para1.InsertionPoints.IDFirst();
				}
			}
			else
			{
				insPt.Contents = "\r"; // we want to look like we've inserted an insertion point at the insPoint but we want to keep the local formatting of
									   // the insPoint being moved down
				InDesign.Paragraph tempParagraph = insPt.Paragraphs.IDFirst();

				IDUtilities.MyApplyCharacterStyle(tempParagraph, Document.CharacterStyles.IDFirst());
				IDUtilities.MyApplyParagraphStyle(tempParagraph, Document.ParagraphStyles.IDItem("DiglotExtraSpace"), true);
				// Set the leading for the following paragraph to zero, which will also set the paragraph containing the inserted characters as close to zero as InDesign allows
				// (which is really small) thus to assure that the text that follows forces the following paragraph to start right where the extra paragraph ends.
				double localLeading = System.Math.Min(1, amount.ToPoints(Document) / 2);
				tempParagraph.Leading = localLeading;
				double newBaseline = IDUtilities.GetVisualBaseline(para1.InsertionPoints.IDFirst());
				var newAmount = amount + oldVisualBaseline - newBaseline;
				if (!newAmount.PrettyDarnClose(0))
				{
					// A negative remainder means the small blank line already overshot; the
					// paragraph's align-to-grid is switched off with a one-time warning, or
					// failing that the blank paragraph is removed.
					if (newAmount < 0)
					{
						// newAmount is the negative measurement of how much space needs to be taken up if the first line in the column, with the local leading set
						// to appropriately adjust it upwards. We need to increase the leading value of the extra blank line and try again.
						if (para1.IDAppliedParagraphStyle().AlignToBaseline)
						{
							para1.AlignToBaseline = false;
							if (ErrorUtils.IsFirstTime())
							{
								var engMsg = string.Format("The paragraph style \"{0}\" has Align to Grid set to True. This makes diglot alignment difficult and is being disabled for at least one paragraph on page {1}.",
									para1.IDAppliedParagraphStyle().Name, para1.MyParentPage().Name)
									+ "\r\n\r\nWhen typesetting a diglot, it is usually better to set Align to Grid to None in all paragraph styles.";
								var details = string.Format(NetLoc.Localizer.Str("The paragraph style \"{0}\" has Align to Grid set to True. This makes diglot alignment difficult and is being disabled for at least one paragraph on page {1}."),
									para1.IDAppliedParagraphStyle().Name, para1.MyParentPage().Name)
									+ "\r\n\r\n" + NetLoc.Localizer.Str("When typesetting a diglot, it is usually better to set Align to Grid to None in all paragraph styles.");
								LogError(engMsg, details, NetLoc.Localizer.Str("Diglot Alignment"), options);
							}
						}
						else
						{
							// may not want to bail out like this
							ErrorUtils.FirstTimeTraceFail("DGPage 1823");
							tempParagraph.Delete();
							tempParagraph = null;
						}
					}
					else
					{
						tempParagraph.Leading = localLeading + newAmount.ToPoints(Document);
					}
				}
				if (tempParagraph != null)
					result.Add(tempParagraph);
			}
			return result;
		}

		/// <summary>
		/// Returns the topmost of the keep-with-next paragraphs directly above p in the same frame,
		/// or null when there are none or p is first in the frame. If the chain reaches the story's
		/// first paragraph, the next paragraph is used instead.
		/// </summary>
		private static  InDesign.Paragraph FindStartOfSection(InDesign.Paragraph p)
		{
			InDesign.Paragraph result = null;
			var tf = p.MyParentTextFrame();
			var p2 = GetPreviousParagraphInFrame(p, tf);
			if (p2 == null)
				return null;  // There's no start of section because this is the first paragraph of the frame
			while (p2 != null && p2.IDAppliedParagraphStyle().KeepWithNext > 0)
			{
				result = p2;
				p2 = GetPreviousParagraphInFrame(p2, tf);
			}
			// If we get back to the first paragraph in the frame, and all the paragraphs in the frame have keepWithThis set, use the first paragraph.
			if (p2 == null && result.ParentStory.Paragraphs.IDFirst().Index == result.Index)
				result = GetNextParagraphInFrame(result, tf);
			return result;
		}

		/// <summary>
		/// Inside a table cell, only paragraphs of the same cell count as previous.
		/// </summary>
		private static  InDesign.Paragraph GetPreviousParagraphInFrame(InDesign.Paragraph para, IDTextFrame tf)
		{
			InDesign.Paragraph p = null;
			if (tf.Paragraphs.IDFirst().Index != para.Index)
			{
				if (para.Parent is Cell)
				{
					var cell = para.Parent as InDesign.Cell;
					if (cell.Paragraphs.IDFirst().Index != para.Index)
						p = cell.Paragraphs.IDPrevious(para);
				}
				else
					p = tf.Paragraphs.IDPrevious(para);
			}
			return p;
		}

		private static  InDesign.Paragraph GetNextParagraphInFrame(InDesign.Paragraph para, IDTextFrame tf)
		{
			InDesign.Paragraph p = null;
			if (tf.Paragraphs.IDLast().Index != para.Index)
				p = tf.Paragraphs.IDNext(para);
			return p;
		}

		/// <summary>
		/// This method loops through the paragraphs in a text frame looking for matches to the parameter
		/// "paraStyle", and then it creates a VersePoint for each match and returns the resulting list.
		/// </summary>
		/// <param name="tf"></param>
		/// <param name="paraStyle"></param>
		/// <returns></returns>
		private System.Collections.Generic.List<VersePoint> FindChapterParaStyle(IDTextFrame tf, string paraStyle)
		{
			var result = new System.Collections.Generic.List<VersePoint>();
			foreach (var p in IDUtilities.GetParagraphsInFrameByStyleName(tf, paraStyle))
			{
				var vp = new VersePoint();
				// The chapter number comes from the paragraph's first metadata text.
				vp.Metadata = p.ExtractTextMetadata(breakingChanges).First();
				vp.Chapter = vp.Metadata.Data.ParseInteger();
				result.Add(vp);
			}
			return result;
		}

		private static System.Collections.Generic.List<VersePoint> FindChapterCharStyle(System.Collections.Generic.List<VersePoint> versePoints)
		{
			var result = new System.Collections.Generic.List<VersePoint>();
			foreach (VersePoint vp in versePoints)
			{
				if (vp.FirstVerse == 1)
					result.Add(vp);
			}
			return result;
		}

		/// <summary>
		/// Keeps verse points that start a chapter or that begin a paragraph. For the latter, the
		/// leading numbers, blanks and "v" styled characters must be skipped up to the verse point
		/// itself. Only the first verse point in each paragraph is kept.
		/// </summary>
		private static System.Collections.Generic.List<VersePoint> FindVerseParas(System.Collections.Generic.List<VersePoint> versePoints)
		{
			var result = new System.Collections.Generic.List<VersePoint>();
			foreach (VersePoint vp in versePoints)
			{
				if (vp.FirstVerse == 1)
					result.Add(vp);
				else
				{
					var p1 = vp.InsertionPoint.Paragraphs.IDFirst();
					if (result.Count > 0 && p1.Index == result.Last().InsertionPoint.Paragraphs.IDFirst().Index)
						continue; // If this is one verse point of many in the paragraph, just use the first
					var i = 1;
					while (DebugUtilities.GetTypeName(p1.Characters.IDItem(i).Contents) == "Int32" ||
						(string.IsNullOrWhiteSpace(p1.Characters.IDItem(i).IDContents()) ||
						p1.Characters.IDItem(i).IDAppliedCharacterStyle().Name.StartsWith("v", System.StringComparison.Ordinal)))
						++i;
					if (i < p1.Characters.Count - vp.InsertionPoint.Characters.Count &&
						p1.Index + i > vp.Metadata.StartOffset.Index)
						result.Add(vp);
				}
			}
			return result;
		}

		private void GatherVersePointsOnPage()
		{
			m_VersePoints_Primary = GatherVersePointsInFrame(m_BodyFrame_Primary, m_ScrPrimary.Settings.Versification, m_ScrSecondary.Settings.Versification,
				DocPreferencesPrimary);
			m_VersePoints_Secondary = GatherVersePointsInFrame(m_BodyFrame_Secondary, m_ScrSecondary.Settings.Versification, m_ScrPrimary.Settings.Versification,
				DocPreferencesSecondary);
		}

		private System.Collections.Generic.List<VersePoint> GatherVersePointsInFrame(IDTextFrame tf, ScrVers curVrs, ScrVers othVrs, PADocPreferences docPreferences)
		{
			var result = new System.Collections.Generic.List<VersePoint>();
			if (tf == null || tf.IDContents() == "")
				return result;
			System.Collections.Generic.List<TextMetadata> cTSRs = tf.ExtractTextMetadata("HiddenChapter", breakingChanges);
			foreach (TextMetadata item in cTSRs)
			{
				AddTsrToVersePoints(result, item, curVrs, othVrs);
			}
			return result;
		}

		private void AddTsrToVersePoints(System.Collections.Generic.List<VersePoint> versePoints, TextMetadata item, ScrVers curVrs, ScrVers othVrs)
		{
			VersePoint vp = new VersePoint();
			// Parsing uses the active column's preferences if set, else the primary's.
			HiddenChapter vvtsr = new HiddenChapter(item.Data, IDUtilities.SloppyPageIndex(page), page.Name, DocPreferencesActive ?? DocPreferencesPrimary);   //Sends the string to be parsed
			vp.Chapter = vvtsr.Chapter;
			vp.FirstVerse = vvtsr.FirstVerse;
			vp.LastVerse = vvtsr.LastVerse;
			vp.Metadata = item;

			//Create secondary verse point
			var dppc = DocPreferencesPrimary.DiglotRespectVersification;
			// With versification respected and a known book, the reference is mapped into the
			// other column's versification, ranges included. If the mapping leaves chapter 0, the
			// column's own numbers are used.
			if (dppc && Canon.BookIdToNumber(vvtsr.Book, true) > 0)
			{
				VerseRef vr1 = new VerseRef(vvtsr.ToString(), curVrs);
				if (vr1.Verse.IndexOf("-", System.StringComparison.Ordinal) != -1)
					vr1.ChangeVersificationWithRanges(othVrs);
				else
					vr1.ChangeVersification(othVrs);
				vp.ChapterInOtherColVersification = vr1.ChapterNum;
				vp.FirstVerseInOtherColVersification = vr1.VerseNum;
				vp.LastVerseInOtherColVersification = vr1.LastVerse;
			}
			
			if (vp.ChapterInOtherColVersification == 0)
			{
				vp.ChapterInOtherColVersification = vp.Chapter;
				vp.FirstVerseInOtherColVersification = vp.FirstVerse;
				vp.LastVerseInOtherColVersification = vp.LastVerse;
			}
			versePoints.Add(vp);

		}

		#endregion // Diglot Alignment

		public bool Overflows()
		{
			if (m_BodyFrame_Primary != null && m_BodyFrame_Primary.Overflows)
				return true;
			if (m_BodyFrame_Secondary != null && m_BodyFrame_Secondary.Overflows)
				return true;
			if (m_NoteFrame_Primary != null && m_NoteFrame_Primary.Overflows)
				return true;
			if (m_NoteFrame_Secondary != null && m_NoteFrame_Secondary.Overflows)
				return true;
			return false;
		}

		public override bool ValidateSpreadLocation(OperationOptions options)
		{
			if (DocPreferencesPrimary.DiglotColumnLayout != DiglotColumnLayouts.PrimaryTextInOutsideColumn)
				return true;
			bool result = ((m_BodyFrame_Primary.IDGeometricBounds()[1] + m_BodyFrame_Primary.IDGeometricBounds()[3]) <
				(m_BodyFrame_Secondary.IDGeometricBounds()[1] + m_BodyFrame_Secondary.IDGeometricBounds()[3])) ==
				(page.Side == InDesign.idPageSideOptions.idLeftHand);
			if (!result) LogError(string.Format("It looks like page \"{0}\" needs to be reflected.", page.Name),
				string.Format(NetLoc.Localizer.Str("It looks like page \"{0}\" needs to be reflected."), page.Name), NetLoc.Localizer.Str("Page Problem"), options);
			return result;
		}

		public bool PageIsEmpty()
		{
			if (!m_BodyFrame_Primary.TextFrameIsEmpty())
				return false;
			if (!m_BodyFrame_Secondary.TextFrameIsEmpty())
				return false;

			return true;
		}

		public void ActiveColSetMaxNoteFrameHeight()
		{
			SetMaxNoteFrameHeight(m_NoteFrame_Active);
		}

		public override void SetMaxNoteFrameHeight(IDTextFrame noteFrame = null)
		{
			if (noteFrame == null) return;
			noteFrame.MySetTextWrapType("idNone");

			noteFrame.GeometricBounds = new object[] {
				DocPreferencesPrimary.BodyFrameTop,
				noteFrame.IDGeometricBound(1),
				CalculateNonEmptyNoteFrameBottom(),
				noteFrame.IDGeometricBound(3)};
			FixPotentialNoBreakProblemInActiveNoteframe(noteFrame);
			if (string.IsNullOrWhiteSpace(noteFrame.ParentStory.IDContents()))
			{
				noteFrame.ParentStory.Contents = "";
				ResizeNoteFrame(0, noteFrame);
				noteFrame.MySetTextWrapType("idBoundingBoxTextWrap");
				return;  //this is sometimes set as low as it can go with no ill effects
			}
			IDUtilities.ApplyObjectStyleToObject(Document, noteFrame, noteFrame.AppliedObjectStyle, false, false);
			noteFrame.MySetTextWrapType("idBoundingBoxTextWrap");
			// We want the top of the frame to be right next to the text
			IDUtilities.FitFrameTopToContent(noteFrame, page, 0, null);
		}

		/// <summary>
		/// Gathers both footnote and cross-reference callers for the active column.
		/// </summary>
		private void GatherNotesInActiveCol() => ActiveInlineNotes = GatherNotesInActiveBodyFrame("f", "x");

		private System.Collections.Generic.List<NoteInfo> GatherNotesInActiveBodyFrame(params string[] noteTypes)
		{
			var result = new System.Collections.Generic.List<NoteInfo>();
			//workaround for a possible bug in TextMetadata.GetDynamicRange where the last position appears to be one past
			//the last character in the story
			if (m_BodyFrame_Active.IDContents().Length == 0)
				return result;
			var tms = GetNotesInObject(m_BodyFrame_Active, DocPreferencesActive);
			foreach (TextMetadata item in tms)
			{
				// A note marker must be "f" or "x" followed by four digits. Its id is the first
				// five characters of the story label, "_", and the marker, so the type is
				// character 6 and the number characters 7 to 10.
				if (!Regex.IsMatch(item.Data, @"^[xf][0-9]{4}$"))
				{
					throw new InvalidPADataException(string.Format("There is an invalid noteText on page {0} which says \"{1}\". You can either fix it in the story editor or create the document again.", item.StartOffset.MyParentPage().Name, item.Data),
						string.Format(NetLoc.Localizer.Str("There is an invalid noteText on page {0} which says \"{1}\". You can either fix it in the story editor or create the document again."), item.StartOffset.MyParentPage().Name, item.Data));
				}
				NoteInfo noteInfo = new NoteInfo();
				noteInfo.NoteType = StringUtilities.Left(item.Data, 1);
				noteInfo.NoteID = StringUtilities.Left(m_BodyFrame_Active.ParentStory.Label, 5) + "_" + StringUtilities.Left(item.Data, 5);
				noteInfo.NoteText = item;
				if (((noteInfo.NoteType == "f" && DocPreferencesActive.TypesetFNotes) || (noteInfo.NoteType == "x" && DocPreferencesActive.TypesetXRefs)))
				{
					result.Add(noteInfo);
				}
			}
			/*notes involved in this part share the same noteFrame, so we can only remove footnotes when executing code for XRefs and vice versa.
			Footnotes could cause a push in XRefs, which would result in footnotes missing the ones pushed. Since we have two different list (footnote and xRefs), we can do this by
			filtering out every footnote data while we are dealing with XRefs and vice versa.
			 */
			result = result.Where(x => noteTypes.Contains(x.NoteType)).ToList();
			return result;
		}

		/// <summary>
		/// Gets notes represented by text Field on items like text frame and paragraph, but not notes themselves.
		/// </summary>
		/// <param name="InDesignObject"></param>
		/// <param name="docPreferences"></param>
		/// <returns></returns>
		private System.Collections.Generic.List<TextMetadata> GetNotesInObject(object InDesignObject, PADocPreferences docPreferences)
		{
			WaitForActiveColToSettle();
			return InDesignObject.ExtractTextMetadata("HiddenNote", breakingChanges);
		}

		private void GatherNoteIdsInActiveNoteFrame()
		{
			ActiveNotesInNoteFrame = new System.Collections.Generic.List<NoteInfo>();
			foreach (TextMetadata tm in m_NoteFrame_Active.ParentStory.ExtractTextMetadata("HiddenNote", breakingChanges))
			{
				NoteInfo noteInfo = new NoteInfo();
				noteInfo.NoteID = tm.Data;
				// Ids shorter than seven characters cannot hold the type at index 6.
				if (noteInfo.NoteID.Length < 7)
				{
					var engMsg = string.Format("The note identifiers are corrupted in the frame named \"{0}\" on page \"{1}\". You could try placing notes again on this page or creating the document again.",
						m_NoteFrame_Active.Label, m_NoteFrame_Active.ParentPage.Name);
					var details = string.Format(NetLoc.Localizer.Str("The note identifiers are corrupted in the frame named \"{0}\" on page \"{1}\". You could try placing notes again on this page or creating the document again."),
						m_NoteFrame_Active.Label, m_NoteFrame_Active.ParentPage.Name);
					throw new InvalidPADataException(engMsg, details);
				}
				noteInfo.NoteType = noteInfo.NoteID.Substring(6, 1);
				ActiveNotesInNoteFrame.Add(noteInfo);
			}
		}

		private string CreateNotePlaceFileActiveCol(System.Collections.Generic.List<NoteInfo> inlineNotesToPlace)
		{
			if (m_ActiveCol == DGCols.DGPrimary)
				return CreateNotePlaceFile(inlineNotesToPlace, DocPreferencesActive, m_ActiveCol, ref m_ExternalNotes_Primary);
			return CreateNotePlaceFile(inlineNotesToPlace, DocPreferencesActive, m_ActiveCol, ref m_ExternalNotes_Secondary);
		}

		/// <summary>
		/// If the note frame is empty, make it zero height placed right above the bottom of the page. Otherwise, give it as much height as allowed, and place it
		/// with the bottom of the frame where the bottom margin was originally set. Returns true if a change was made, false if nothing changed.
		/// 
		/// Note that many first pages of books need to have the bottom of the body frame lowered in order to accomodate the page number. In this case, the
		/// originally intended frame bottom should be where the top of the page number frame is.
		/// </summary>
		/// <param name="noteFrame"></param>
		private bool PositionNoteFrameAtBottom(IDTextFrame noteFrame)
		{
			// Returns true only when the bounds actually changed. An empty frame is collapsed; a
			// filled frame keeps its height and is moved so its bottom sits at the note frame
			// bottom limit.
			var result = false;
			var bounds = noteFrame.IDGeometricBounds();
			var originalValue = (double[])bounds.Clone();
			if (string.IsNullOrWhiteSpace(noteFrame.ParentStory.IDContents()))
			{
				noteFrame.ParentStory.Contents = "";
				ResizeNoteFrame(0, noteFrame);
				bounds = noteFrame.IDGeometricBounds();
				return !bounds[0].PrettyDarnClose(originalValue[0]) || !bounds[2].PrettyDarnClose(originalValue[2]);
			}

			var height = bounds[2] - bounds[0];
			bounds[2] = CalculateNonEmptyNoteFrameBottom();
			bounds[0] = bounds[2] - height;
			if (!bounds[0].PrettyDarnClose(originalValue[0]) || !bounds[2].PrettyDarnClose(originalValue[2]))
			{
				noteFrame.GeometricBounds = bounds;
				result = true;
			}
			return result;
		}

		/// <summary>
		/// On a first page with a special page number, the notes end above the footer frame and its
		/// wrap offset; elsewhere they end at the body frame bottom from the preferences.
		/// </summary>
		private double CalculateNonEmptyNoteFrameBottom()
		{
			if (page.Id == Document.Pages.IDFirst().Id &&
				DocPreferencesPrimary.NeedSpecialFirstPageFooterPageNumbers)
			{
				return footerFrame.IDGeometricBound(0) - IDUtilities.MyTextWrapOffset(footerFrame.TextWrapPreferences.TextWrapOffset)[0];
			}
			return DocPreferencesPrimary.BodyFrameBottom;
		}

		/// <summary>
		/// Merely resize the notesFrame without actually changing the text within it.
		/// </summary>
		/// <param name="noteframe"></param>
		/// <param name="numLines"></param>
		private bool ResizeNoteFrame(int numLines, IDTextFrame noteframe)
		{
			var bounds = noteframe.IDGeometricBounds();
			var originalValue = (double[])bounds.Clone();
			if (numLines == 0)
			{
				noteframe.TextFramePreferences.InsetSpacing = new object[] { "0", "0", "0", "0" };  //for shoving it out of sight without making an inordinate amount of space.
				bounds[0] = DocPreferencesPrimary.BodyFrameBottom;
				bounds[2] = bounds[0] + IDUtilities.MinimumFrameHeightInRulerUnits(page);
			}
			else
			{
				bounds[0] = bounds[2] - numLines * DocPreferencesPrimary.NoteLeading;
			}

			if (!bounds[0].PrettyDarnClose(originalValue[0]) || !bounds[2].PrettyDarnClose(originalValue[2]))
			{
				noteframe.GeometricBounds = bounds;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Valid only when the note frame does not overflow and holds exactly the notes whose
		/// callers are in the body, matched by id.
		/// </summary>
		public bool ValidateNotesActiveCol(bool showStatus = false)
		{
			bool result = false;
			if (!m_NoteFrame_Active.Overflows)
			{
				GatherNotesInActiveCol();
				GatherNoteIdsInActiveNoteFrame();
				if (ActiveInlineNotes.Count == ActiveNotesInNoteFrame.Count)
				{
					result = !ActiveInlineNotes.Any(note => ActiveNotesInNoteFrame.All(x => x.NoteID != note.NoteID));
				}
			}
			if (showStatus)
				SetNoteFrameErrorStatus(!result, m_NoteFrame_Active);
			return result;
		}

		/// <summary>
		/// If the first note in the column changed, expansion likely disturbed a paragraph spanning
		/// from the previous page, so it is retried from initial values, skipping that paragraph.
		/// </summary>
		private void ExpandParasUntilCallerPushedActiveCol(InDesign.InsertionPoint noteInsertionPoint, out bool pageNeverChanged)
		{
			PAColumn col = new PAColumn(m_BodyFrame_Active, AdjustmentProps, DocPreferencesActive.IsCJKJob);
			var firstNoteId = ActiveInlineNotes.First().NoteID;
			pageNeverChanged = ExpandParasUntilCallerPushedActiveColInner(noteInsertionPoint, false);
			GatherNotesInActiveCol();
			if (ActiveInlineNotes.Count > 0 && firstNoteId != ActiveInlineNotes.First().NoteID)
			{
				// This col ended up having one of its notes pushed, but the first thing in the col changed, so try again skipping a spanned first paragraph.
				col.ResetToInitialValues();
				pageNeverChanged = ExpandParasUntilCallerPushedActiveColInner(noteInsertionPoint, true);
			}
		}

		/// <summary>
		/// Expands the column until the caller leaves the page. If expansion can go no further, the
		/// note frame's wrap is enlarged instead. Returns true when nothing on the page changed.
		/// </summary>
		private bool ExpandParasUntilCallerPushedActiveColInner(InDesign.InsertionPoint noteInsertionPoint, bool skip1stParaIfItSpans)
		{
			PAColumn col = new PAColumn(m_BodyFrame_Active, AdjustmentProps, DocPreferencesActive.IsCJKJob);
			// Nothing bad would happen in the unlikely event that the caller wasn't pushed because we've lowered its bottom as much as we wish (reached the bottom of the page or
			// the minimum number of lines allowed on a page). We just have to worry about being stuck with an incomplete column.
			var pageNeverChanged = true;
			var expandFailed = false;
			InDesign.Page noteCallerPage;
			do
			{
				CancelUtilities.CheckCancel();
				if (!col.Expand(skip1stParaIfItSpans, true, false, true))
				{
					expandFailed = true;
					break;
				}
				pageNeverChanged = false;
				noteCallerPage = noteInsertionPoint.MyParentPage();
				if (noteCallerPage == null)
				{
					break;
				}
			} while (noteCallerPage.Id == page.Id);
			if (expandFailed)
			{
				CancelUtilities.CheckCancel();
				if (TryEnlargingNoteFrameToPushCallerActiveCol(noteInsertionPoint))
					pageNeverChanged = false; // if we don't push the caller in these 2 tries, then we try to shrink again.
			}
			col.ResetToSuccessfulValues(false, false);
			return pageNeverChanged;
		}

		/// <summary>
		/// Add one or two more lines of white space to the notesframe's top, in the belief that the following fe will not fit. Reset the WSF to its original
		/// value if this doesn't push the fe properly. Returns false if the notesCaller is not pushed.
		/// </summary>
		/// <param name="noteInsertionPoint"></param>
		/// <returns></returns>
		private bool TryEnlargingNoteFrameToPushCallerActiveCol(InDesign.InsertionPoint noteInsertionPoint)
		{
			double[] bounds = null;
			bool noteCallerWasPushed = false;
			double originalOffset = IDUtilities.MyTextWrapOffset(m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset)[0]; // Save original value in case the caller doesn't get pushed by our adjustments
			for (int tries = 1; tries <= 2; tries++)
			{
				bounds = IDUtilities.MyTextWrapOffset(m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset);
				bounds[0] = bounds[0] + DocPreferencesActive.BodyLeading;
				m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset = bounds;
				WaitForActiveColToSettle(); // wait for the column text to reflow
				if (noteInsertionPoint.InsertionPoints.IDFirst().MyParentPage().Id != page.Id)
				{
					noteCallerWasPushed = true;
					break;
				}
			}
			// I can't say this will never happen for any combination of guidelines. Perhaps it does when the leading is different.
			if (!noteCallerWasPushed)
			{
				bounds[0] = originalOffset;
				m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset = bounds;
			}
			return noteCallerWasPushed;
		}

		/// <summary>
		/// Insets are only set for note frames using their own object style without general
		/// text-frame options. The bottom inset is the note leading scaled by the last character's
		/// descent over ascent.
		/// </summary>
		private void SetActiveNoteFrameInsets()
		{
			if (m_NoteFrame_Active.AppliedObjectStyle.Name == Document.ObjectStyles.IDFirst().Name)
				return;
			if (m_NoteFrame_Active.AppliedObjectStyle.EnableTextFrameGeneralOptions)
				return;
			if (m_NoteFrame_Active.ParentStory.IDContents() == "")
				return;
			if (DocPreferencesPrimary.VerticalJustify || string.IsNullOrWhiteSpace(m_NoteFrame_Active.ParentStory.IDContents()))
			{
				m_NoteFrame_Active.TextFramePreferences.InsetSpacing = new object[] { "0", "0", "0", "0" };  //Otherwise these values can be incorrect and result in frame run-off issues
				return;
			}
			//if notes font size is larger than the leading, then not allowing this slightly reduces the 'over-amped' incidence
			var dy1 = m_NoteFrame_Active.ParentStory.Characters.IDLast().IDDescent();
			var dy2 = m_NoteFrame_Active.ParentStory.Characters.IDLast().IDAscent();
			var newBottom = (DocPreferencesActive.NoteLeading * (dy1 / dy2)).ToString(System.Globalization.CultureInfo.InvariantCulture);
			m_NoteFrame_Active.TextFramePreferences.InsetSpacing = new object[] { "0", "0", newBottom, "0" };
		}

		private string GetNoteTextActiveCol(NoteInfo note)
		{
			if (ActiveExternalNotes == null)
				ActiveExternalNotes = parentDGDocument.GetExternalNotes(StringUtilities.Left(note.NoteID, 5), m_ActiveCol);
			if (!ActiveExternalNotes.ContainsKey(note.NoteID))
			{
				var engStr = string.Format("No text could be found for note id \"{0}\" on page \"{1}\". You could try (1) creating this document again or (2) looking at the HiddenNote conditional text on this page.",
					note.NoteID.Substring(6), page.Name);
				var details = string.Format(NetLoc.Localizer.Str("No text could be found for note id \"{0}\" on page \"{1}\". You could try (1) creating this document again or (2) looking at the HiddenNote conditional text on this page."),
					note.NoteID.Substring(6), page.Name);
				throw new InvalidPADataException(engStr, details);
			}
			// Each "fp" paragraph-style tag starts on a new line in the place file.
			return ActiveExternalNotes[note.NoteID].Replace(@"\<ParaStyle:fp\>", "\r\n\\<ParaStyle:fp\\>");
		}

		private void WaitForActiveColToSettle()
		{
			m_BodyFrame_Active.WaitForFrameToSettle();
		}

		private void FillAndSizeActiveNoteFrame(bool noResize = false)
		{
			if (!noResize)
				ResizeNoteFrame(0, m_NoteFrame_Active);
			PlaceNotesActiveCol();
			SetActiveNoteFrameInsets();
			SetMaxNoteFrameHeight(m_NoteFrame_Active);
		}

		/// <summary>
		/// Changes the fill to yellow or returns the color to its normal value depending on the value of showError.
		/// </summary>
		/// <param name="showError">True for yellow, False for None</param>
		/// <param name="noteframe"></param>
		private void SetNoteFrameErrorStatus(bool showError, IDTextFrame noteframe)
		{
			if (showError)
			{
				if (noteframe.IDFillColorName() != colorYellow.Name)
					noteframe.FillColor = colorYellow;
			}
			else
			{
				if (noteframe.IDFillColorName() != "None")
					noteframe.FillColor = Document.Swatches["None"];
			}

		}

		/// <summary>
		/// Removes notes from the frame, highest number first, until one of them turns out to have
		/// a caller still on the page. Returns that note to push; returns null if the first note
		/// checked is still called on the page, or if all were removed.
		/// </summary>
		private NoteInfo RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage()
		{
			GatherNotesInActiveCol();
			var noteFrameNotes = ActiveNotesInNoteFrame.OrderByDescending(n => n.NoteID.Substring(7, 4)).ToList();
			foreach (NoteInfo noteFrameNote in noteFrameNotes)
			{
				CancelUtilities.CheckCancel();
				WaitForActiveColToSettle();
				NoteInfo inlineNote = ActiveInlineNotes.FirstOrDefault(x => x.NoteID == noteFrameNote.NoteID);
				if (inlineNote != null)
					return null; // this note's in the primary column still, it wasn't actually pushed
				RemoveNoteFromActiveNoteFrame(noteFrameNote);
				if (noteFrameNote.NoteID == noteFrameNotes.Last().NoteID) // We removed the last note in the noteframe.
					m_NoteFrame_Active.ParentStory.Contents = "";
				SetMaxNoteFrameHeight(m_NoteFrame_Active);
				WaitForActiveColToSettle();
				GatherNotesInActiveCol();
				GatherNoteIdsInActiveNoteFrame();
				inlineNote = ActiveInlineNotes.FirstOrDefault(x => x.NoteID == noteFrameNote.NoteID);
				if (inlineNote != null)
					return inlineNote; // this caller wasn't from the page
			}
			return null;
		}

		private void RemoveNoteFromActiveNoteFrame(NoteInfo note)
		{
			System.Collections.Generic.List<NoteInfo> list = ActiveNotesInNoteFrame.Where(x => x.NoteID != note.NoteID).ToList();
			CreateAndPlaceNotes(list);
		}

		/// <summary>
		/// The place file is always deleted; COM error 2 while placing is ignored.
		/// </summary>
		private void CreateAndPlaceNotes(System.Collections.Generic.List<NoteInfo> noteList)
		{
			string notePlaceFileName = CreateNotePlaceFileActiveCol(noteList);
			m_NoteFrame_Active.ParentStory.Contents = "";
			try
			{
				m_NoteFrame_Active.MyTextFramePlace(notePlaceFileName);
			}
			catch (System.Runtime.InteropServices.COMException e)
			{
				if (e.ErrorCode != 2)
					throw;
			}
			finally
			{
				System.IO.File.Delete(notePlaceFileName);
			}
		}

		/// <summary>
		/// Shrinks the column step by step until more callers are back in the body than before.
		/// Returns false when shrinking can go no further without pulling any back.
		/// </summary>
		private bool TryPullingACallerBackActiveCol(ref PAColumn col, ref int resumeParaNum)
		{
			SpannedPara para = null;
			bool notesWerePulled;
			System.Collections.Generic.List<NoteInfo> origNotes = GatherNotesInActiveBodyFrame("f", "x");
			// If the first paragraph carries notes, shrinking is done carefully.
			bool shrinkCarefully = ParaContainsNotes(m_BodyFrame_Active.Paragraphs.IDFirst(), DocPreferencesActive); // We don't know how the note files touch the paragraphs
			// A first paragraph spanning from the previous frame is tracked so that a change to
			// the previous page can be undone.
			if (m_BodyFrame_Active.Paragraphs.IDFirst().Lines.IDFirst().MyParentTextFrame().Id !=
				m_BodyFrame_Active.Paragraphs.IDFirst().Lines.IDLast().MyParentTextFrame().Id)
			{
				// If we have a non-middle-of-frame spanned paragraph, square things away as much as possible by resetting to base value.
				para = new SpannedPara(col.ParasInColumn().First(), Document, breakingChanges, DocPreferencesActive, false);
			}

			System.Collections.Generic.List<NoteInfo> newNotes;
			do
			{
				if (!col.Shrink(shrinkCarefully, false, false)) //only shrinks as needed to try to open up the WSF to the Shrink method, doesn't do math to figure out how much shrinkage
				{
					newNotes = GatherNotesInActiveBodyFrame("f", "x");
					notesWerePulled = origNotes.Count < newNotes.Count;
					return notesWerePulled;
				}
				// on to other detection things
				if (col.LastParagraphIsDifferent())
				{
					col.ResetToSuccessfulValues(false, false);
					col = new PAColumn(m_BodyFrame_Active, AdjustmentProps, DocPreferencesActive.IsCJKJob);
					resumeParaNum = -1;
				}
				if (para != null && !shrinkCarefully && para.PrevPgColHasChanged())
				{
					para.ResetToInitialValues();
					shrinkCarefully = true;  // Shrink without affecting the spanned paragraphs around any more
				}
				newNotes = GatherNotesInActiveBodyFrame("f", "x");
			} while (origNotes.Count >= newNotes.Count);
			notesWerePulled = true;
			return notesWerePulled;
		}

		private bool ParaContainsNotes(InDesign.Paragraph p, PADocPreferences docPreferences)
		{
			if (p.IDContents().Length == 0)
				return false; // workaround: the last character of a paragraph seems to be incorrectly included when getting dynamic range.
			return GetNotesInObject(p, docPreferences).Count > 0;
		}

		/// <summary>
		/// Shortens the page using TryPullingACallerBackActiveCol, for up to a fixed number of tries, until no note needs to be pushed or no more notes can be pulled back.
		/// </summary>
		/// <param name="noteToPush"></param>
		private void TryShrinkingToAdjustNotesActiveCol(ref NoteInfo noteToPush)
		{
			int numTries = 0;
			PAColumn col = new PAColumn(m_BodyFrame_Active, AdjustmentProps, DocPreferencesActive.IsCJKJob);
			bool notesWerePulled = true;
			int resumeParaNum = -1;
			// Non-short-circuit "&"; both flags are plain booleans so the result is the same.
			// Gives up after seven tries.
			while (noteToPush != null & notesWerePulled)
			{
				FillAndSizeActiveNoteFrame(true);
				GatherNoteIdsInActiveNoteFrame();
				notesWerePulled = TryPullingACallerBackActiveCol(ref col, ref resumeParaNum);
				noteToPush = RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage();
				numTries++;
				if (numTries > 6)
					break;
			}
			col.ResetToSuccessfulValues(false, false);
		}

		/// <summary>
		/// Leading is read from the frame once per column and cached; 0 means not yet read.
		/// </summary>
		private double DefaultLeadingInRulerUnitsActiveNoteFrame
		{
			get
			{
				double leadingInPoints;
				if (m_ActiveCol == DGCols.DGSecondary)
				{
					if (m_DefaultNotesLeadingInPointsSecondaryNotes == 0)
						m_DefaultNotesLeadingInPointsSecondaryNotes = m_NoteFrame_Secondary.FrameDefaultLeadingInPoints();
					leadingInPoints = m_DefaultNotesLeadingInPointsSecondaryNotes;
				}
				else
				{
					if (m_DefaultNotesLeadingInPointsPrimaryNotes == 0)
						m_DefaultNotesLeadingInPointsPrimaryNotes = m_NoteFrame_Primary.FrameDefaultLeadingInPoints();
					leadingInPoints = m_DefaultNotesLeadingInPointsPrimaryNotes;
				}
				return leadingInPoints.ToRulerUnits(Document);
			}
		}

		/// <summary>
		/// Repairs lines that will not break so the overset note frame fits, with top alignment
		/// during the repair. It stops once the frame no longer overflows, the expected lines
		/// (space over note leading, plus 1) no longer exceed the actual lines, or no fix applies.
		/// </summary>
		private void FixPotentialNoBreakProblemInActiveNoteframe(IDTextFrame noteFrame)
		{
			if (!noteFrame.Overflows)
				return;
			var restoreFVAtEnd = false;
			if (noteFrame.TextFramePreferences.VerticalJustification == InDesign.idVerticalJustification.idBottomAlign)
			{
				restoreFVAtEnd = true;
				noteFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
			}
			var baselineOffset = 0.0;
			double availableSpace;
			do
			{
				if (!noteFrame.Overflows)
					break; // We didn't fix the problem we set out to fix, or we still have a different problem
				availableSpace = noteFrame.IDGeometricBound(2) - noteFrame.IDGeometricBound(0);
				if (noteFrame.Lines.Count > 0)
					baselineOffset = IDUtilities.GetAnchorBaseline(noteFrame.Lines.IDItem(1)) - noteFrame.IDGeometricBound(0) +
						noteFrame.Lines.IDItem(1).IDAppliedParagraphStyle().IDSpaceAfter();
				else
					baselineOffset = 0;
			} while ((System.Convert.ToInt32(System.Math.Round((availableSpace - baselineOffset) / DocPreferencesActive.NoteLeading)) + 1) > noteFrame.Lines.Count &&
				IDBreakLineUtilities.FixLineCausingNoBreakProblem(m_ScrActive, noteFrame, DefaultLeadingInRulerUnitsActiveNoteFrame, Document));
			if (restoreFVAtEnd)
				noteFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign;
		}

		/// <summary>
		/// Finds out which column has the lowest VersePoint on the page and returns either COL_PRIMARY or COL_SECONDARY. This is
		/// used to determine in which column we perform iterations for diglot balancing.
		/// </summary>
		/// <returns></returns>
		private DGCols ColEndingWithLowestRef()
		{
			VersePoint vpTop = null;
			VersePoint vpBot = null;
			GatherVersePointsOnPage();
			if (m_VersePoints_Primary.Any())
				vpTop = m_VersePoints_Primary.Last();
			if (m_VersePoints_Secondary.Any())
				vpBot = m_VersePoints_Secondary.Last();
			if (vpTop == null)
				FindLastVerseOnPreviousPages(m_BodyFrame_Primary, ref vpTop, m_ScrPrimary.Settings.Versification, m_ScrSecondary.Settings.Versification, DocPreferencesPrimary);
			if (vpBot == null)
				FindLastVerseOnPreviousPages(m_BodyFrame_Secondary, ref vpBot, m_ScrSecondary.Settings.Versification, m_ScrPrimary.Settings.Versification, DocPreferencesSecondary);
			DGCols result;
			if (vpTop == null || vpBot == null)
			{
				if (vpTop == null && vpBot != null)
				{
					result = DGCols.DGSecondary;
				}
				else
				{
					result = DGCols.DGPrimary;
				}
				return result;
			}
			if (vpTop.Chapter != vpBot.ChapterInOtherColVersification)
			{
				result = vpTop.Chapter > vpBot.ChapterInOtherColVersification ? DGCols.DGSecondary : DGCols.DGPrimary;
			}
			else
			{
				if (vpTop.LastVerse != vpBot.LastVerseInOtherColVersification)
					result = vpTop.LastVerse > vpBot.LastVerseInOtherColVersification ? DGCols.DGSecondary : DGCols.DGPrimary;
				else
				{
					// They match in chapter and verse.
					result = DGCols.DGPrimary;
				}
			}
			return result;
		}

		/// <summary>
		/// Steps back through threaded frames until one has verse points, stopping at the first
		/// page. A frame off the page or with no previous link throws.
		/// </summary>
		private void FindLastVerseOnPreviousPages(IDTextFrame tf, ref VersePoint vpt, ScrVers curVrs, ScrVers othVrs, PADocPreferences docPreferences)
		{
			IDTextFrame tf0 = tf;
			System.Collections.Generic.List<VersePoint> versePoints;
			do
			{
				if (tf0.MyParentPage() == null)
				{
					InDesign.Spread sp = tf0.IDParentUntilClassEncountered<InDesign.Spread>();
					var engMsg = string.Format("There is a body frame on the pasteboard near spread {0}.", sp.IDName());
					var details = string.Format(NetLoc.Localizer.Str("There is a body frame on the pasteboard near spread {0}."), sp.IDName());
					throw new InvalidPADataException(engMsg, details);
				}
				if (tf0.MyParentPage().Id == Document.Pages.IDFirst().Id)
					return;
				var tf1 = tf0.IDPreviousTextFrame();
				if (tf1 == null)
				{
					var engMsg = string.Format("There is a body frame on page {0} which is not threaded to a frame on a previous page.", tf0.ParentPage.Name);
					var details = string.Format(NetLoc.Localizer.Str("There is a body frame on page {0} which is not threaded to a frame on a previous page."), tf0.ParentPage.Name);
					throw new InvalidPADataException(engMsg, details);
				}
				tf0 = tf1;
				versePoints = GatherVersePointsInFrame(tf0, curVrs, othVrs, docPreferences);
			} while (!versePoints.Any());
			vpt = versePoints.Last();
		}

		private void SetActiveBodyFrameBottom()
		{
			// TextWrapType is used to mess with blank notes frame heights to ensure that bodyframe heights match up after the adjust
			if (!DocPreferencesPrimary.IsCJKJob && m_NoteFrame_Active.MyGetTextWrapType() != InDesign.idTextWrapModes.idBoundingBoxTextWrap)
			{
				var engStr = string.Format("A note frame on page {0} is corrupted. You should do a reset-adjust on this page.", page.Name);
				var details = string.Format(NetLoc.Localizer.Str("A note frame on page {0} is corrupted. You should do a reset-adjust on this page."), page.Name);
				throw new InvalidPADataException(engStr, details);
			}
			if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
			{
				var b = m_BodyFrame_Active.IDGeometricBounds();
				// An empty body collapses to minimum height; otherwise its bottom is the lowest of
				// its current bottom, the note frame top, and, for non-CJK text, the snug fit.
				if (string.IsNullOrWhiteSpace(m_BodyFrame_Active.IDContents().Trim()))
				{
					b[2] = b[0] + DocPreferencesActive.MinimumFrameHeightInRulerUnits;
				}
				else
				{
					var newBottom = System.Math.Min(b[2], m_NoteFrame_Active.IDGeometricBound(0));
					if (!DocPreferencesActive.IsCJKJob)
						newBottom = System.Math.Min(newBottom, m_BodyFrame_Active.SnugFrameBottom());
					b[2] = newBottom;
				}
				m_BodyFrame_Active.GeometricBounds = b;
			}
		}

		private void ResetBodyFrame(IDTextFrame tf, bool ignoreExtraSpaceParas = false)
		{
			ResetBodyFrameBottom(tf);
			if (!ignoreExtraSpaceParas)
				RemoveDiglotExtraSpaceParagraphs(tf);
		}

		/// <summary>
		/// Deletes every DiglotExtraSpace paragraph in the frame and the one just after it, and
		/// resets the frame top to the top margin. It repeats while anything was removed because
		/// deletion reflows text into the frame.
		/// </summary>
		private void RemoveDiglotExtraSpaceParagraphs(IDTextFrame tf)
		{
			var removed = false;
			for (var i = tf.Paragraphs.Count; i >= 1; i--)
			{
				if ((tf.Paragraphs.IDItem(i).IDAppliedParagraphStyle().Name) == "DiglotExtraSpace")
				{
					tf.Paragraphs.IDItem(i).Delete();
					removed = true;
				}
			}

			if (!removed && tf.Paragraphs.Count > 0)
			{
				// An extra space paragraph may also sit just past the end of this frame.
				var lastParagraphInFrame = tf.Paragraphs.IDLast();
				// If the last paragraph is actually the last para of the story, then the paragraph style won't actually matter later.
				if (lastParagraphInFrame.Index != tf.ParentStory.Paragraphs.IDLast().Index)
				{
					var metaCheckP = tf.ParentStory.Paragraphs.IDNext(lastParagraphInFrame);
					if (metaCheckP.IDAppliedParagraphStyle().Name == "DiglotExtraSpace")
					{
						metaCheckP.Delete();
						removed = true;
					}
				}
			}

			// Make sure the frame's top is back at the top margin.
			var fB = tf.IDGeometricBounds();
			if (!fB[0].PrettyDarnClose(page.MarginPreferences.IDTop()))
			{
				fB[0] = page.MarginPreferences.IDTop();
				tf.GeometricBounds = fB;
			}

			if (removed)
				RemoveDiglotExtraSpaceParagraphs(tf);
		}

		/// <summary>
		/// This gets the original body frame's y-value bottom from the master page and reapplies it to the frame
		/// </summary>
		/// <param name="frameToReset"></param>
		private void ResetBodyFrameBottom(IDTextFrame frameToReset)
		{
			// The bottom comes from the master's "body" frame and is used for both columns.
			var frameBounds = frameToReset.IDGeometricBounds();
			var masterFrame = IDUtilities.GetFrameByLabel("body", page.IDAppliedMaster().Pages.IDFirst(), false);
			if (!frameBounds[2].PrettyDarnClose(masterFrame.IDGeometricBound(2)))
			{
				frameBounds[2] = masterFrame.IDGeometricBound(2);
				frameToReset.GeometricBounds = frameBounds;
			}
		}

		private void ShortenFramesToLastLine()
		{
			IDUtilities.SetHarfBuzz(DocPreferencesPrimary.HarfBuzz);
			ShortenFrameToLastLine(m_BodyFrame_Primary, DocPreferencesPrimary);
			IDUtilities.SetHarfBuzz(DocPreferencesSecondary.HarfBuzz);
			ShortenFrameToLastLine(m_BodyFrame_Secondary, DocPreferencesSecondary);
		}

		/// <summary>
		/// Frames shrink to the last line's descent. CJK frames are rounded up to a whole line
		/// pitch from the top less the line aki so lines do not snap to larger leading. An empty
		/// frame becomes 0.01 tall at the top margin.
		/// </summary>
		private void ShortenFrameToLastLine(IDTextFrame tf, PADocPreferences docPrefs)
		{
			if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.MoveDiglotBodyFrameBottoms))
			{
				// To eliminate white space from the page, make sure the frame hugs its final line.
				if (tf.Lines.Count > 0)
				{
					var newBottom = IDUtilities.GetAnchorBaseline(tf.Lines.IDLast()) + tf.Lines.IDLast().IDDescent();
					//We don't want to shorten the frame to the point where lines snap and the effective leading grows
					if (docPrefs.IsCJKJob)
					{
						var newFrameHeight = (tf.IDGeometricBound(0) - docPrefs.BodyLineAki).ModulusFit(
							newBottom, docPrefs.BodyLeading, 1e-10);
						if (newFrameHeight != newBottom)
							newBottom = newFrameHeight + docPrefs.BodyLeading;
					}
					SetFrameBottom(tf, newBottom);
				}
				else
					SetFrameBottom(tf, page.IDBound(0) + page.MarginPreferences.IDTop() + 0.01);
			}
		}

		private static void SetFrameBottom(IDTextFrame tf, double bottom)
		{
			var b = tf.IDGeometricBounds();
			b[2] = bottom;
			tf.GeometricBounds = b;
		}

		private static void SetFrameHeight(IDTextFrame tf, double height)
		{
			var b = tf.IDGeometricBounds();
			b[2] = b[0] + height;
			tf.GeometricBounds = b;
		}

		private double GutterPosition(bool rtl)
		{
			var bodyFrame1 = m_BodyFrame_Primary.IDGeometricBounds();
			var bodyFrame2 = m_BodyFrame_Secondary.IDGeometricBounds();

			return GutterPosition(rtl, bodyFrame1[1], bodyFrame1[3], bodyFrame2[1], bodyFrame2[3]);
		}

		/// <summary>
		/// Distance of the gutter midpoint from the leftmost frame's left edge, or from the
		/// rightmost frame's right edge for RTL. For example, primary 0 to 100 and secondary 110 to
		/// 210 give 105, or 105 measured from the right in RTL.
		/// </summary>
		protected static double GutterPosition(bool rtl, double primaryLeft, double primaryRight, double secondaryLeft, double secondaryRight)
		{
			if (primaryLeft < secondaryLeft)
			{
				if (rtl)
					return secondaryRight - (secondaryLeft + primaryRight) * 0.5;
				return (secondaryLeft + primaryRight) * 0.5 - primaryLeft;
			}
			if (rtl)
				return primaryRight - (primaryLeft + secondaryRight) * 0.5;
			return (primaryLeft + secondaryRight) * 0.5 - secondaryLeft;
		}

		#region setup for header footer styles starting with LeftPg/RightPg LeftPg_Diglot/RightPg_Diglot
		/// <summary>
		/// This method sets up paragraph and character styles for running Headers/Footers.  The following styles are used:
		///
		///     For running header text:
		///         head LeftPg (left-page text other than secondary-column text)
		///         head LeftPg_Diglot (left-page text for secondary column)
		///         head RightPg (right-page text other than secondary-column text)
		///         head RightPg_Diglot (right-page text for secondary column)
		///         headFootRefText  (references)
		///
		///     For footer text:
		///         foot LeftPg (left-page text other than secondary-column text)
		///         foot LeftPg_Diglot (left-page text for secondary column)
		///         foot RightPg (right-page text other than secondary-column text)
		///         foot RightPg_Diglot (right-page text for secondary column)
		///         headFootRefText  (references)
		/// </summary>
		private void SetupLRHeaderStyles()
		{
			if (page.Side == InDesign.idPageSideOptions.idLeftHand)
			{
				EnsureTabbedParagraphStyleExists("head LeftPg", Document, "head");
				EnsureTabbedParagraphStyleExists("head LeftPg_Diglot", Document, "head" + "_Diglot");
			}
			else
			{
				EnsureTabbedParagraphStyleExists("head RightPg", Document, "head");
				EnsureTabbedParagraphStyleExists("head RightPg_Diglot", Document, "head" + "_Diglot");
			}
		}

		private void SetupLRFooterStyles()
		{
			EnsureTabbedParagraphStyleExists("foot LeftPg", Document, "foot");
			// "foot_Diglot" is built from "head_Diglot", not "foot_Diglot".
			EnsureTabbedParagraphStyleExists("foot_Diglot", Document, "head" + "_Diglot");
			EnsureTabbedParagraphStyleExists("foot LeftPg_Diglot", Document, "foot" + "_Diglot");
			EnsureTabbedParagraphStyleExists("foot RightPg", Document, "foot");
			EnsureTabbedParagraphStyleExists("foot_Diglot", Document, "head" + "_Diglot");
			EnsureTabbedParagraphStyleExists("foot RightPg_Diglot", Document, "foot" + "_Diglot");
		}

		/// <summary>
		/// This method makes sure all the header and footer-specific character styles have been created.
		/// headFootRefText
		/// </summary>
		private void SetupHeadFootRefCharStyles()
		{
			// ReSharper disable once UnusedVariable
			var ignore = IDUtilities.EnsureCharacterStyleExistsFromParagraphStyle("headFootRefText", Document, "head");
			ignore = IDUtilities.EnsureCharacterStyleExistsFromParagraphStyle("headFootRefText_Diglot", Document, "head" + "_Diglot");
		}

		/// <summary>
		/// This makes sure that the specified paragraph style exists with a centered tab set to the gutter position. It also
		/// assumes that the paragraph may need to be created from the specified source style.
		/// </summary>
		/// <param name="styleName"></param>
		/// <param name="idDoc"></param>
		/// <param name="sourceStyleName"></param>
		private void EnsureTabbedParagraphStyleExists(string styleName, InDesign.Document idDoc, string sourceStyleName)
		{
			if (IDUtilities.ParagraphStyleExists(styleName, idDoc))
				return;
			var paraStyle = IDUtilities.EnsureParagraphStyleExists(styleName, idDoc, sourceStyleName);
			// We're going to EnforceGutter
			if (paraStyle.TabStops.Count == 0)
				paraStyle.TabStops.Add();
			var oldMeasure = Document.ViewPreferences.HorizontalMeasurementUnits;
			// In test mode, units switch to points while the tab is set and are restored
			// afterwards.
			if (UI.TestMode && (oldMeasure != InDesign.idMeasurementUnits.idPoints))
				Document.ViewPreferences.HorizontalMeasurementUnits = InDesign.idMeasurementUnits.idPoints;
			// Must be set to center align
			var tab1 = paraStyle.TabStops.IDItem(1);
			if (tab1.Alignment != InDesign.idTabStopAlignment.idCenterAlign)
				tab1.Alignment = InDesign.idTabStopAlignment.idCenterAlign;
			var gutter = GutterPosition(paraStyle.ParagraphDirection == InDesign.idParagraphDirectionOptions.idRightToLeftDirection);
			var gutterString = gutter.ToString("F6", System.Globalization.CultureInfo.InvariantCulture);
			// The tab is rewritten only when its position differs from the six-decimal gutter
			// value.
			if (!ParseUtilities.ParseDouble(gutterString).PrettyDarnClose(System.Convert.ToDouble(tab1.Position)))
				tab1.Position = gutterString;
			if (UI.TestMode && (oldMeasure != InDesign.idMeasurementUnits.idPoints))
				Document.ViewPreferences.HorizontalMeasurementUnits = oldMeasure;
		}

		#endregion // setup for header footer styles starting with LeftPg/RightPg LeftPg_Diglot/RightPg_Diglot

		/// <summary>
		/// Always returns false - it presumably doesn't apply.
		/// </summary>
		/// <returns></returns>
		public override bool ImageCaptionOverflows()
		{
			return false;
		}

		/// <summary>
		/// Not supported for diglot pages; the diglot overload that takes the header and footer directions is used instead.
		/// </summary>
		protected override void PageHeaderFooterStrings(out string headerString, out string footerString, OperationOptions options)
		{
			throw new System.NotSupportedException();
		}

		#endregion // Methods
	}
}
