/*
 * Lays out and checks one InDesign page of a two-column (or one-column) scripture document: body
 * columns, an optional intro frame, a note frame and illustrations. InitFrames classifies the
 * page's labelled frames, images and gutter lines into fields that every later method reads, so a
 * page object is usable only after it returns true. The validation methods check notes,
 * illustrations, overflows, headers and column balance, and they log, ask the user or throw
 * depending on OperationOptions. AdjustPage places note text for the callers in the body, then
 * drops trailing notes and shrinks or expands paragraphs until each caller and its note share the
 * page. BalanceColumns evens the column bottoms through PAColumn shrink and expand steps, and
 * CalculateGutterRules derives vertical rule segments from the text bottoms that result.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;
using SIL.Extensions;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Documents
{
	/// <summary>
	/// Page type that adds a note frame, a column-balance frame and an under-intro body frame to
	/// the frames PAPage handles, with the note-fitting and column-balancing logic built on them.
	/// </summary>
	public class BBPage : PAPage
	{
		/// <summary>
		/// Frame labelled "note". InitFrames asks the parent document to create one when none is
		/// found, unless NoChanges is set, and most note methods dereference it without a null
		/// check.
		/// </summary>
		private IDTextFrame m_NoteFrame;
		/// <summary>
		/// Frame labelled "ColumnBalance" that CreateColBalanceFrame places across the page bottom
		/// so its text wrap shortens the columns; DeleteColBalanceFrame and ResetPageToDefaults
		/// remove it.
		/// </summary>
		private IDTextFrame m_ColumnBalanceFrame;
		/// <summary>
		/// Body frame whose label contains "UnderIntro"; it is also added to bodyFrames, and
		/// CalculateGutterRules uses its last line to end the column-1 rule below the intro.
		/// </summary>
		private IDTextFrame m_BodyUnderIntro;

		protected override IDTextFrame NoteFrame
		{
			get { return m_NoteFrame; }
		}

		/// <summary>
		/// Plain cast of the base document, so it throws InvalidCastException if this page belongs
		/// to another PADocument type.
		/// </summary>
		private BBDocument parentBBDocument => (BBDocument)paDocument;

		/// <summary>
		/// Note id to note text for each book loaded by LoadExternalNotes; null until the first
		/// load, and passed by ref to CreateNotePlaceFile.
		/// </summary>
		private Dictionary<string, string> m_ExternalNotes;
		/// <summary>
		/// Rebuilt by PlaceNotes from the footnote and cross-reference callers in the body frames;
		/// its order decides which notes RemoveNoteFromNoteFrame keeps (the prefix before a note).
		/// </summary>
		private List<NoteInfo> m_NotesReferencedInBodyFrames = new List<NoteInfo>();
		/// <summary>
		/// Notes currently present in the note frame, refreshed by AdjustPage and
		/// TryShrinkingToAdjustNotes before notes are stripped from the end.
		/// </summary>
		private List<NoteInfo> m_NoteIdsInNoteFrame = new List<NoteInfo>();
		/// <summary>
		/// Cached default note leading in points; 0 means not yet computed, see
		/// DefaultNoteLeadingInRulerUnits.
		/// </summary>
		private double m_DefaultNotesLeadingInPoints;

		/// <summary>
		/// Protected so callers go through Create or SafeCreate, which run InitFrames.
		/// </summary>
		protected BBPage(PADocument parentDocument, InDesign.Page pg) : base(parentDocument, pg)
		{
		}

		/// <summary>
		/// Returns null when InitFrames reports a logged problem; exceptions thrown by InitFrames
		/// still reach the caller.
		/// </summary>
		public static BBPage Create(PADocument parentDocument, InDesign.Page pg, OperationOptions options)
		{
			BBPage result = new BBPage(parentDocument, pg);
			return result.InitFrames(options) ? result : null;
		}

		/// <summary>
		/// Keeps the page even when InitFrames returns false, so the frame fields may be partly
		/// filled or null.
		/// </summary>
		public static BBPage SafeCreate(PADocument parentDocument, InDesign.Page pg, OperationOptions options)
		{
			BBPage result = new BBPage(parentDocument, pg);
			result.InitFrames(options);
			return result; // return BBPage even if frame loading fails. else we cannot fix problem page
		}


		/// <summary>
		/// Fills the frame fields in a fixed order: label scan, footer position check,
		/// problem-frame handling, images, gutter lines, illustration styles, body-frame count,
		/// order and threading, note frame, then base.InitFrames. Returns false after logging when
		/// the options allow it; otherwise an InvalidPADataException or QuietPACancel ends the
		/// call.
		/// </summary>
		protected bool InitFrames(OperationOptions options)
		{
			// Checked first because SetNoteFrameErrorStatus needs this color to mark a note frame
			// as wrong.
			if (colorYellow == null)
			{
				string msg = string.Format("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again.", "Note Error");
				string details = string.Format(Localizer.Str("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again."), "Note Error");
				if (options.ContinueAfterErrors)
				{
					LogError(msg, details, Localizer.Str("Document Problem"), options);
					return false;
				}

				throw new InvalidPADataException(msg, details);
			}

			// Set only when an UnderIntro body frame is met; after that the allowed body-frame
			// count doubles.
			bool footerFrameFoundToLeft = false;

			// Every field is reset so that calling InitFrames again does not keep frames from an
			// earlier scan.
			bodyFrames = new List<IDTextFrame>();
			images = new List<object>();
			m_NoteFrame = null;
			headerFrame = null;
			footerFrame = null;
			textVariableFrame = null;
			IntroFrame = null;
			m_ColumnBalanceFrame = null;
			m_BodyUnderIntro = null;
			gutterRules = new List<InDesign.GraphicLine>();

			// Properly validate the number of body text frames and deal with problems.
			List<IDTextFrame> problemFrames = new List<IDTextFrame>();
			// Frames are visited in reverse collection order and matched on case-insensitive label
			// prefixes; the first frame met for a role wins in SetFrame and later ones become
			// problem frames.
			foreach (IDTextFrame tf in page.TextFrames.IDToEnumerableReversed())
			{
				bool saveFrame = true;
				if (tf.Label.StartsWith("body", StringComparison.OrdinalIgnoreCase))
				{
					// An UnderIntro frame is stored both in m_BodyUnderIntro and, when accepted,
					// in bodyFrames; a second UnderIntro frame goes to problemFrames and is not
					// added.
					if (tf.Label.Contains("UnderIntro"))
					{
						saveFrame = SetFrame(ref m_BodyUnderIntro, tf, problemFrames);
						footerFrameFoundToLeft = true;
					}

					if (saveFrame)
					{
						// With NumberOfColumns 2 the limit is 2 body frames, or 4 once an
						// UnderIntro frame has been seen. Frames visited before the UnderIntro one
						// are still checked against the lower limit.
						int frameCount = footerFrameFoundToLeft ? DocumentPreferences.NumberOfColumns * 2 : DocumentPreferences.NumberOfColumns;
						if (bodyFrames.Count >= frameCount)
						{
							problemFrames.Add(tf);
							// A surplus body frame is only recorded; the "Page {0} has too many
							// body frames" check below reports it.
							continue;
						}
						else
						{
							bodyFrames.Add(tf);
						}
					}
				}

				// Separate from the body test above; a frame whose label starts with "body"
				// matches none of these prefixes.
				if (tf.Label.StartsWith("intro", StringComparison.OrdinalIgnoreCase))
				{
					SetFrame(ref IntroFrame, tf, problemFrames);
				}
				else if (tf.Label.StartsWith("note", StringComparison.OrdinalIgnoreCase))
				{
					// Note and header frames use substitution: of two frames with the same role,
					// an empty one is deleted instead of being reported.
					SetFrameWithSubstitution(ref m_NoteFrame, tf, problemFrames);
				}
				else if (tf.Label.StartsWith("header", StringComparison.OrdinalIgnoreCase))
				{
					SetFrameWithSubstitution(ref headerFrame, tf, problemFrames);
				}
				else if (tf.Label.StartsWith("footer", StringComparison.OrdinalIgnoreCase))
				{
					SetFrame(ref footerFrame, tf, problemFrames);
				}
				else if (tf.Label.StartsWith("columnbalance", StringComparison.OrdinalIgnoreCase))
				{
					SetFrame(ref m_ColumnBalanceFrame, tf, problemFrames);
				}
				else if (tf.Label.StartsWith("textvariable", StringComparison.OrdinalIgnoreCase))
				{
					SetFrame(ref textVariableFrame, tf, problemFrames);
				}
			}

			// Remove any potential bogus problem frames that would trigger a problem exception.
			if (footerFrame != null && bodyFrames.Count > 0 && footerFrame.IDGeometricBound(2) < bodyFrames.First().IDGeometricBound(2) - IDUtilities.MinimumFrameHeightInRulerUnits(page))
			{
				// The footer counts as a problem when its bottom is more than one minimum frame
				// height above the first body frame's bottom. For example, with the body bottom at
				// 60 and a minimum height of 1, a footer bottom above 59 is flagged.
				problemFrames.Add(footerFrame);
			}

			// With LogErrors the page is logged and rejected. On the first page an exception is
			// thrown. Elsewhere the user chooses: Cancel throws, Yes deletes the page and throws
			// QuietPACancel, No falls through to the surplus body-frame check.
			if (problemFrames.Count > 0)
			{
				IDUtilities.MySetActivePage(page);
				string msg = string.Format("It appears that the frames on page \"{0}\" are corrupted in a way that makes it impossible for Publishing Assistant to process the page.", page.Name);
				string details = string.Format(Localizer.Str("It appears that the frames on page \"{0}\" are corrupted in a way that makes it impossible for Publishing Assistant to process the page."), page.Name);
				if (options.LogErrors)
				{
					options.LogError(Document.Name, page, msg, details);
					return false;
				}

				// The first page is not offered for deletion; the message suggests creating the
				// document again instead.
				if (paDocument.IDDoc.Pages.IDFirst().Id == page.Id)
				{
					details = details + "\r\n\r\n" + Localizer.Str("You could try creating this document again.");
					msg = msg + " You could try creating this document again.";
					throw new InvalidPADataException(msg, details);
				}
				else
				{
					details = details + "\r\n\r\n" + Localizer.Str("Would you like Publishing Assistant to remove this page to see if that helps?");
					msg = msg + " Would you like Publishing Assistant to remove this page to see if that helps?";
					DialogResult wantToContinue = UI.TestableMessageBox(msg, details, Localizer.Str("Publishing Assistant"),
						MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
					if (wantToContinue == DialogResult.Cancel)
					{
						throw new QuietPACancel("The user elected not to remove the page.", null);
					}
					else if (wantToContinue == DialogResult.Yes)
					{
						bool isFirstPage = paDocument.IDDoc.Pages.IDFirst().Id == page.Id;
						// Items are deleted from the highest 1-based index down. The collection is
						// read again on each pass, so if a deletion shrinks it by more than one,
						// indexes past the new end are skipped.
						for (int itm = page.AllPageItems.Count; itm >= 1; itm--)
						{
							if (itm > page.AllPageItems.Count)
								continue;

							if (isFirstPage && (IDO.Label(page.AllPageItems[itm]).StartsWith("body", StringComparison.Ordinal) ||
								IDO.Label(page.AllPageItems[itm]).StartsWith("intro", StringComparison.Ordinal)))
							{
								continue;
							}
							IDO.Delete(page.AllPageItems[itm]);
						}

						// The previous page is fetched before the delete so that the page field
						// refers to a page that still exists when the cancel is thrown.
						InDesign.Page newCurPage = paDocument.IDDoc.Pages.IDPrevious(page);
						page.Delete();
						page = newCurPage;
						IDUtilities.MySetActivePage(page);
						throw new QuietPACancel("PA removed the page for the user.", null);
					}

					// Reached when the user answers No. A surplus body frame stops processing; any
					// other kind of problem frame lets the method carry on with the frames already
					// accepted.
					foreach (IDTextFrame pf in problemFrames)
					{
						if (pf.Label.StartsWith("body", StringComparison.OrdinalIgnoreCase))
						{
							msg = string.Format("Page {0} has too many body frames.", page.Name);
							details = string.Format(Localizer.Str("Page {0} has too many body frames."), page.Name);
							if (options.ContinueAfterErrors)
							{
								options.LogError(Document.Name, page, msg, details);
								return false;
							}

							throw new InvalidPADataException(msg, details);
						}
					}
				}
			}

			// Only known image types that sit inside a group, and whose label (possibly copied
			// from the group below) starts with "fig", end up in images.
			foreach (object im in page.AllGraphics.IDToEnumerableReversed())
			{
				if (IllustrationUtilities.IsKnownImageType(im))
				{
					InDesign.Group parentGroup = IDUtilities.IDParentUntilClassEncountered<InDesign.Group>(im);
					if (parentGroup != null)
					{
						string label = IDO.Label(im);
						// An unlabelled image takes the "fig..." Name of a rectangle or Label of a
						// text frame in its group; the last match wins. It is written back with
						// SetLabel so later lookups by label find the image.
						if (label.Length == 0)
						{
							// Look for a rectangle or text frame in the group that carries the fig name.
							foreach (object parentItem in parentGroup.AllPageItems.IDToList())
							{
								if (parentItem is InDesign.Rectangle possibleRectangle)
								{
									string possibleName = possibleRectangle.Name;
									if (possibleName.StartsWith("fig", StringComparison.Ordinal))
										label = possibleName;
								}
								else
								{
									if (parentItem is InDesign.TextFrame tf)
									{
										string possibleLabel = tf.Label;
										if (possibleLabel.StartsWith("fig", StringComparison.Ordinal))
											label = possibleLabel;
									}
								}
							}
							if (label.Length > 0)
								IDO.SetLabel(im, label);
						}

						// Case-insensitive here, while the search in the group above matches "fig"
						// with ordinal case.
						if (!label.StartsWith("fig", StringComparison.OrdinalIgnoreCase))
							continue;

						// ImageExistsOnPage is checked before the add, so a hit means an image
						// with the same label was already collected from this page.
						if (ImageExistsOnPage(label))
						{
							var msg = string.Format("Page {0} contains an illustration with a duplicate label ({1}). " +
									  "You could try deleting it and updating the page again.", page.Name, label);
							var details = string.Format(Localizer.Str("Page {0} contains an illustration with a duplicate label ({1}). " +
														"You could try deleting it and updating the page again."), page.Name, label);
							if (options.ContinueAfterErrors)
							{
								options.LogError(Document.Name, page, msg, details);
								return false;
							}

							throw new InvalidPADataException(msg, details);
						}

						images.Add(im);
					}
				}
			}

			// Only lines whose label is exactly "gutter" are kept as existing gutter rules.
			foreach (InDesign.GraphicLine lin in page.GraphicLines.IDToEnumerable())
			{
				if (lin.Label == "gutter")
					gutterRules.Add(lin);
			}

			// InDesign collections are 1-based, hence the loop from 1 to Count.
			for (int i = 1; i <= page.Groups.Count; i++)
			{
				ApplyObjectStylesForIllustration(page.Groups.IDItem(i), null);
			}

			// The first failed rule is reported: no body frame at all, or fewer than two in a
			// multi-column layout. Otherwise, if the first two frames are out of order, the order
			// is corrected below.
			if (bodyFrames.Count < 1)
			{
				string msg = string.Format("There are no body frames on page {0}. You may need to create this document again.", page.Name);
				string details = string.Format(Localizer.Str("There are no body frames on page {0}. You may need to create this document again."), page.Name);
				if (options.ContinueAfterErrors)
				{
					options.LogError(Document.Name, page, msg, details);
					return false;
				}

				throw new InvalidPADataException(msg, details);
			}
			else if (DocumentPreferences.NumberOfColumns > 1 && bodyFrames.Count < 2)
			{
				string msg = string.Format("There are not enough body frames on page {0}. You may need to create this document again.", page.Name);
				string details = string.Format(Localizer.Str("There are not enough body frames on page {0}. You may need to create this document again."), page.Name);
				if (options.ContinueAfterErrors)
				{
					options.LogError(Document.Name, page, msg, details);
					return false;
				}

				throw new InvalidPADataException(msg, details);
			}
			else if (bodyFrames.Count > 1 && bodyFrames.First().Label[4] > Convert.ToChar(bodyFrames[1].Label[4]))
			{
				// The first two frames are not in the proper order, but it can probably be fixed.
				var tfFirst = bodyFrames.First();
				// Compares the fifth label character, the one after "body". For labels
				// "body2","body1" the first frame moves to the end, giving body1, body2; with
				// three or more frames the first moves to the end rather than swapping places with
				// the second.
				bodyFrames.RemoveAt(0);
				bodyFrames.Add(tfFirst);
			}

			// In a two-column page the first body frame must thread straight into the last one, or
			// column balancing would move text to the wrong place.
			if (bodyFrames.Count == 2 && DocumentPreferences.NumberOfColumns == 2)
			{
				// Compared by Id because the wrappers for the same InDesign frame are separate
				// objects.
				var nextTf = bodyFrames.First().IDNextTextFrame();
				if (nextTf == null || nextTf.Id != bodyFrames.Last().Id)
				{
					string msg = string.Format("The body frames on page {0} are not threaded properly. You might be able to rethread them. " +
								 "If not, then delete the page or create the document again.", page.Name);
					string details = string.Format(Localizer.Str("The body frames on page {0} are not threaded properly. You might be able to rethread them. " +
													"If not, then delete the page or create the document again."), page.Name);
					if (options.ContinueAfterErrors)
					{
						options.LogError(Document.Name, page, msg, details);
						return false;
					}

					throw new InvalidPADataException(msg, details);
				}
			}

			// In NoChanges mode a missing note frame cannot be created, so validation of the rest
			// of the page is abandoned.
			if (m_NoteFrame == null)
			{
				if (options.NoChanges)
				{
					LogError(
						string.Format("The note frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
						string.Format(Localizer.Str("The note frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name),
						Localizer.Str("Page Problem"), options);
					return false;
				}

				m_NoteFrame = parentBBDocument.CreateNoteFrame(page);
			}
			// Runs last because the base class works on the frame fields filled above.
			if (!base.InitFrames(options))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Cases when a frame already holds the role: an empty held frame is deleted and replaced
		/// by the incoming one; an empty incoming frame is deleted and ignored; when both have
		/// text, SetFrame records the incoming one as a problem.
		/// </summary>
		private void SetFrameWithSubstitution(ref IDTextFrame toFrame, IDTextFrame fromFrame, List<IDTextFrame> problemFrames)
		{
			if (toFrame != null)
			{
				if (toFrame.IDContents() == "")
				{
					toFrame.Delete();
					toFrame = null;
				}
				else if (fromFrame.IDContents() == "")
				{
					// Remove incoming frame in original position.
					fromFrame.Delete();
					return;
				}
			}
			SetFrame(ref toFrame, fromFrame, problemFrames);
		}

		/// <summary>
		/// The first frame for a role is kept; a later one goes to problemFrames. Returns false for
		/// a duplicate, or when DetectCorruptedFrame deleted the frame and left the role null.
		/// </summary>
		private bool SetFrame(ref IDTextFrame toFrame, IDTextFrame fromFrame, List<IDTextFrame> problemFrames)
		{
			if (toFrame != null)
			{
				problemFrames.Add(fromFrame);
				return false;
			}

			toFrame = DetectCorruptedFrame(fromFrame);
			return toFrame != null;
		}

		/// <summary>
		/// Null bounds mean the frame is anchored in overflow text, which throws whatever the
		/// options say. A frame shorter than the minimum is grown upward; if it stays short it is
		/// deleted when empty (null is returned) or left as it is when it holds text.
		/// </summary>
		private IDTextFrame DetectCorruptedFrame(IDTextFrame tf)
		{
			var gb = tf.IDGeometricBounds();
			if (gb == null)
				throw new InvalidPADataException(
					string.Format("There is a textFrame on page {0} that is anchored in the overflow. " +
					"You could try deleting this page or creating the document again.", page.Name),
					string.Format(Localizer.Str("There is a textFrame on page {0} that is anchored in the overflow. " +
								  "You could try deleting this page or creating the document again."), page.Name));

			var tfHeight = gb[2] - gb[0];
			var minFrameHeight = IDUtilities.MinimumFrameHeightInRulerUnits(page);
			if (tfHeight < minFrameHeight && !MathUtilities.PrettyDarnClose(tfHeight, minFrameHeight))
			{
				// With a bottom of 50 and a minimum height of 1, the top becomes 48.9999999999999,
				// so the new height is a hair above the minimum.
				gb[0] = gb[2] - minFrameHeight - 0.0000000000001; // 0.0000000000001 is tiny, but I haven't found any way to move the frame and keep the gb.top exact.
				tf.GeometricBounds = gb;

				gb = tf.IDGeometricBounds();
				tfHeight = gb[2] - gb[0];

				if (tfHeight < minFrameHeight && !MathUtilities.PrettyDarnClose(tfHeight, minFrameHeight))
				{
					// The original problem may be corrupt frames caused by glyph scaling, so
					// log out directly to the console rather than prompting the user.
					if (tf.IDContents() == "")
					{
						Trace.TraceInformation("~~~ Frame {0} on page {1} seems to be locked at a very small height. It is empty and will be deleted.", tf.Label, page.Name);
						tf.Delete();
						tf = null;
					}
					else
					{
						Trace.TraceInformation("~~~ Frame {0} on page {1} seems to be locked at a very small height. It has data and will be left as is.", tf.Label, page.Name);
					}
				}
			}
			return tf;
		}

		/// <summary>
		/// Joins the body-frame text in BodyFrames order with no separator between frames.
		/// </summary>
		public string Contents => string.Join("", BodyFrames.Select(b => b.IDContents()));

		/// <summary>
		/// Both properties dereference IntroFrame; callers test IntroFrame for null first.
		/// </summary>
		private bool IntroFrameFirstAtTop => IntroFrameAtTop && IntroFrame.PreviousTextFrame == null;
		/// <summary>
		/// The intro counts as at the top when its top is within one body leading of the top
		/// margin.
		/// </summary>
		private bool IntroFrameAtTop => MathUtilities.DoubleEquals(IntroFrame.IDGeometricBound(0), page.MarginPreferences.IDTop(), DocumentPreferences.BodyLeading);

		/// <summary>
		/// Does nothing and returns true for pages empty except for tables, front-matter documents,
		/// or when AutoColumnBalance is off; the last page is also skipped while its text
		/// overflows. Returns false when balancing failed, after telling the user unless
		/// suppressError is set.
		/// </summary>
		public bool BalanceColumns(bool tryShrinkFirst, bool suppressError, OperationOptions options)
		{
			bool result = true;

			if (PageIsEmptyExceptForTables() || PAUtilities.DocIsFrontMatter(Document.Name))
				return true;

			if (PAGlobal.AppSettings.AutoColumnBalance)
			{
				if (page.Id != Document.Pages.IDLast().Id || !Overflows())
				{
					// With note frames one column wide: on the last page a balance frame is
					// created, and if it sits above the note frame the columns are balanced as a
					// pair. Otherwise each column is balanced alone when the note frame overlaps
					// either column.
					if (PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences))
					{
						if (page.Id == Document.Pages.IDLast().Id && m_ColumnBalanceFrame == null)
						{
							CreateColBalanceFrame(options);
						}
						if (page.Id == Document.Pages.IDLast().Id && m_ColumnBalanceFrame != null && m_ColumnBalanceFrame.IDGeometricBound(0) < m_NoteFrame.IDGeometricBound(0))
						{
							result = BalanceColsWithoutChangingNotes(ref tryShrinkFirst, options);
						}
						else
						{
							// This branch reads bodyFrames[1], so it relies on the page having two
							// body frames.
							var noteGb = m_NoteFrame.IDGeometricBounds();
							var col1Gb = bodyFrames.First().IDGeometricBounds();
							var col2Gb = bodyFrames[1].IDGeometricBounds();
							bool col1HasNotes = GeometryUtilities.GbIntersection(noteGb, col1Gb) != null;
							bool col2HasNotes = GeometryUtilities.GbIntersection(noteGb, col2Gb) != null;

							if (col1HasNotes || col2HasNotes)
							{
								// Both columns are balanced even if the first fails; the flag
								// tells each call whether the note frame is in its column.
								bool col1Result = BalanceOneColWithoutChangingNotes(tryShrinkFirst, bodyFrames.First(), col1HasNotes);
								bool col2Result = BalanceOneColWithoutChangingNotes(tryShrinkFirst, bodyFrames[1], col2HasNotes);
								result = col1Result && col2Result;
							}
							else
							{
								result = BalanceColsWithoutChangingNotes(ref tryShrinkFirst, options);
							}
						}
					}
					else
					{
						result = BalanceColsWithoutChangingNotes(ref tryShrinkFirst, options);
					}

					WaitForPageToSettle();
					if (!result && !suppressError)
						IDUtilities.TellUserColsAreNotBalanced(Document, page, options);
				}
			}
			return result;
		}

		/// <summary>
		/// Only what was added to the page is removed; the original frames stay and only their
		/// paragraph adjustments are reset.
		/// </summary>
		public void ResetPageToDefaults()
		{
			// We delete everything that has been put ON the page, as opposed to changes to things that were always there.

			ResetNoteFrame();

			// Runs after the note frame is cleared, so the paragraph reset works on a page without
			// placed notes.
			ResetPageParasToDefaults(true);

			if (m_ColumnBalanceFrame != null)
			{
				m_ColumnBalanceFrame.Delete();
				m_ColumnBalanceFrame = null;
			}

			// The frame removal changes where text ends, so gutter rules must be recalculated.
			needToRecalculateGutterRule = true;
		}

		/// <summary>
		/// The caption frame is the first text frame of the group two levels above each image. An
		/// overflow is ignored when the caption story consists only of the single character
		/// compared here.
		/// </summary>
		public override bool ImageCaptionOverflows()
		{
			foreach (var im in images)
			{
				var txframe = ((InDesign.Group)IDO.Parent(IDO.Parent(im))).TextFrames.IDFirst();
				if (txframe.Overflows && txframe.ParentStory.IDContents() != "\u2007")
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// An intro overflow counts only when the intro does not thread on to another frame and the
		/// overflow text is judged important.
		/// </summary>
		public override bool IntroFrameHasOverflowed()
		{
			return IntroFrame != null && IntroFrame.Overflows && IntroFrame.NextTextFrame == null
				&& IDUtilities.OverflowTextIsImportant(IntroFrame);
		}

		public override bool TableCellOverflows()
		{
			return IDUtilities.TableCellOverflows(bodyFrames);
		}

		/// <summary>
		/// Pages of this type place no constraint on their spread position.
		/// </summary>
		public override bool ValidateSpreadLocation(OperationOptions options)
		{
			return true;
		}

		/// <summary>
		/// When illustration checks fail, the method returns early only if errors are not being
		/// logged. Otherwise the failure is kept and combined with the result of the later checks.
		/// </summary>
		public override bool ValidateNotes(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options)
		{
			// Checks run in this order: note-frame column, illustrations, note contents,
			// overflows, then baseline nudging.
			bool result = true;
			// The column test applies only to note frames one column wide; a failure stops here
			// unless ContinueAfterErrors is set.
			if (PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences) && !ValidateSingleColNoteFramePosition(options))
			{
				if (!options.ContinueAfterErrors)
					return false;
				result = false;
			}

			if (AdjustmentProps.ImportIllustrations && !options.DoNotValidateIllustrations)
			{
				result &= ValidateImages(showStatus, options);
				if (!result && !options.LogErrors)
					return false;
			}

			// The non-short-circuit &= means DoValidateNotes runs even after a failure, so the
			// note frame color is still updated.
			result &= DoValidateNotes(showStatus, options);

			// Overflows are checked only while the page is still valid, or when the caller wants
			// all errors.
			if (result || options.ContinueAfterErrors)
				result &= ValidateOverflows(allowLastPageBodyOverflows, showStatus, options);

			// Nudging can move illustrations, so it runs only for status-showing calls with
			// illustrations being validated and the nudge option on.
			if ((result || options.ContinueAfterErrors) && showStatus && !options.DoNotValidateIllustrations && options.NudgeIllustrationsToBaseline)
				result &= NudgeIllustrationsToBaseline(options);

			return result;
		}

		/// <summary>
		/// Move the bottom of each illustration to the closest baseline.
		/// </summary>
		private bool NudgeIllustrationsToBaseline(OperationOptions options)
		{
			// Does nothing when VerticalJustify is set. Groups styled "ImageGroupAtBottomOfColumn"
			// must sit just above the note frame; other groups must align to the baseline grid. In
			// NoChanges mode problems are logged or asked about; otherwise groups are moved.
			bool bOk = true;

			if (!DocumentPreferences.VerticalJustify)
			{
				for (int i = 1; i <= page.Groups.Count; i++)
				{
					InDesign.Group grp = page.Groups.IDItem(i);

					// NoChanges with LogErrors logs each problem; NoChanges without it asks, and a
					// No answer clears bOk.
					if (options.NoChanges)
					{
						if (options.LogErrors)
						{
							if (grp.IDAppliedObjectStyle().Name == "ImageGroupAtBottomOfColumn")
							{
								if (!IsIllustrationJustAboveNotes(grp))
								{
									string msg = string.Format("An illustration on page \"{0}\" should be moved to just above the note frame.", page.Name);
									string details = string.Format(Localizer.Str("An illustration on page \"{0}\" should be moved to just above the note frame."), page.Name);
									bOk &= LogError(msg, details, Localizer.Str("Illustration Location"), options);
								}
							}
							else if (IDUtilities.IsOffClosestBaselineGrid(grp, page, false, false, true, DocumentPreferences))
							{
								string msg = string.Format("An illustration on page \"{0}\" should be moved to help align text to the baseline grid.", page.Name);
								string details = string.Format(Localizer.Str("An illustration on page \"{0}\" should be moved to help align text to the baseline grid."), page.Name);
								bOk &= LogError(msg, details, Localizer.Str("Illustration Registration"), options);
							}
						}
						else
						{
							if (grp.IDAppliedObjectStyle().Name == "ImageGroupAtBottomOfColumn")
							{
								if (!IsIllustrationJustAboveNotes(grp))
								{
									string msg = string.Format("An illustration on page \"{0}\" is not positioned just above the note frame. Is this OK?", page.Name);
									string details = string.Format(Localizer.Str("An illustration on page \"{0}\" is not positioned just above the note frame. Is this OK?"), page.Name);
									DialogResult result = UI.TestableMessageBox(msg, details, Localizer.Str("Illustration Registration"),
										MessageBoxButtons.YesNo, MessageBoxIcon.Question);
									bOk &= result == DialogResult.Yes;
								}
							}
							else if (IDUtilities.IsOffClosestBaselineGrid(grp, page, false, false, true, DocumentPreferences))
							{
								string msg = string.Format("An illustration on page \"{0}\" has text not on the baseline grid. Is this OK?", page.Name);
								string details = string.Format(Localizer.Str("An illustration on page \"{0}\" has text not on the baseline grid. Is this OK?"), page.Name);
								DialogResult result = UI.TestableMessageBox(msg, details, Localizer.Str("Illustration Registration"),
									MessageBoxButtons.YesNo, MessageBoxIcon.Question);
								bOk &= result == DialogResult.Yes;
							}
						}
					}
					else
					{
						// Uses AppliedObjectStyle directly here, while the NoChanges branches
						// above use IDAppliedObjectStyle.
						if (grp.AppliedObjectStyle.Name == "ImageGroupAtBottomOfColumn")
						{
							AdjustIllustrationJustAboveNotes(grp);
						}
						else
						{
							// The undo history length is recorded so that Document.Undo below
							// reverses exactly the move. From 10 entries, 11 afterwards is
							// expected; 12 is logged as an unexpected undo count.
							var checkUndoLevel = Document.IDUndoHistoryLength();
							if (IDUtilities.SetFrameBottomToClosestBaselineGrid(grp, page, false, false, true, DocumentPreferences))
							{
								// Save this to verify that we got the correct number of Undos below!
								if (Document.IDUndoHistoryLength() > checkUndoLevel && Document.IDUndoHistoryLength() != 1 + checkUndoLevel)
								{
									ErrorUtils.LogParameters(new object[]
										{ "m_IdDoc.IDUndoHistoryLength()", Document.IDUndoHistoryLength(), "tweakPicUndoCount", checkUndoLevel });
									ErrorUtils.FirstTimeTraceFail("Unexpected undo count.");
								}

								// The move changes text positions, so the gutter rules must be
								// recalculated.
								needToRecalculateGutterRule = true;
								string msg = string.Format(Localizer.Str("An illustration on page \"{0}\" was moved a little to help align text to the baseline grid."), page.Name) + "\r\n\r\n" +
											 Localizer.Str("Does the page still look OK?");
								string details = string.Format("An illustration on page \"{0}\" was moved a little to help align text to the baseline grid.", page.Name) +
												 " Does the page still look OK?";

								// With LogErrors the move is kept and logged. Otherwise Yes keeps
								// it, No undoes it and clears bOk, and Cancel undoes it and throws
								// QuietPACancel.
								if (options.LogErrors)
								{
									// Here details holds the English text and msg the localized
									// one, which matches the argument order of the other LogError
									// calls.
									options.LogError(Document.Name, page, details, msg);
								}
								else
								{
									DialogResult result = UI.TestableMessageBox(details, msg, Localizer.Str("Publishing Assistant Illustration"),
										MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
									if (result != DialogResult.Yes)
									{
										Document.Undo();
										if (result == DialogResult.Cancel)
										{
											throw new QuietPACancel("The user wants to adjust an illustration themselves.", null);
										}
										bOk = false;
									}
								}
							}
						}
					}
				}
			}
			return bOk;
		}

		/// <summary>
		/// Only checks, never balances; the user is told when the columns are uneven and showStatus
		/// is set.
		/// </summary>
		public override bool ValidateColumnBalance(bool showStatus, OperationOptions options)
		{
			if (PAGlobal.AppSettings.AutoColumnBalance)
			{
				bool balanced = ColumnsAreBalanced();
				if (!balanced && showStatus)
					IDUtilities.TellUserColsAreNotBalanced(Document, page, options);
				return balanced;
			}

			return true;
		}

		protected override void PageHeaderFooterStrings(out string headerString, out string footerString, OperationOptions options)
		{
			// Both strings come from the gatherer for the current body and intro frames; the
			// first-page rules below may replace them.
			headerString = paDocument.Gatherer.CalculateHeaderFooterDataForFrames(true, page, bodyFrames, IntroFrame, DocumentPreferences, options);
			footerString = paDocument.Gatherer.CalculateHeaderFooterDataForFrames(false, page, bodyFrames, IntroFrame, DocumentPreferences, options);
			// The first page, or a page whose intro is the first frame of its thread and sits at
			// the top, follows the first-page header options. With
			// NeedSpecialFirstPageFooterPageNumbers the footer becomes a centered page number;
			// with NoHeaders it becomes empty; any option other than NormalHeaders clears the
			// header.
			if (page.Id == paDocument.IDDoc.Pages.IDFirst().Id || (IntroFrame != null && IntroFrameFirstAtTop))
			{
				if (DocumentPreferences.NeedSpecialFirstPageFooterPageNumbers)
					footerString = paDocument.Gatherer.CalculateCenteredPageNumberForFrames(page.Name);
				else if (DocumentPreferences.FirstPageHeaders == FirstPageHeadersOptions.NoHeaders)
					footerString = "";

				if (DocumentPreferences.FirstPageHeaders != FirstPageHeadersOptions.NormalHeaders)
					headerString = "";
			}
		}

		public override bool ValidateHeaderFooter(out LocalizedString details, OperationOptions options)
		{
			// The message starts with a space, for callers that append it to other text.
			if (headerFrame == null || footerFrame == null)
			{
				details = new LocalizedString(" " + string.Format("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
					" " + string.Format(Localizer.Str("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name));
				return false;
			}

			PageHeaderFooterStrings(out string headerString, out string footerString, options);

			// Short-circuit &&: the footer is checked only when the header passes, so details
			// describes the last check that ran.
			return IDUtilities.CheckMappedHeaderFooter(page, headerFrame, Job, headerString,
					true, out details) &&
				IDUtilities.CheckMappedHeaderFooter(page, footerFrame, Job, footerString,
					false, out details);
		}

		/// <summary>
		/// Rebuilds the previous page with default frame-loading options, then updates its header
		/// and footer with the caller's options.
		/// </summary>
		private void UpdateHeaderFooterPrevPage(OperationOptions options)
		{
			if (page.Id != Document.Pages.IDFirst().Id)
			{
				InDesign.Page previousPage = Document.Pages.IDPrevious(page);
				BBPage.Create(paDocument, previousPage, new OperationOptions()).UpdateHeaderFooter(options);
			}
		}

		/// <summary>
		/// Sets the shared figFields, which WarnUserIfIllustrationNotOnSamePageAsAnchor reads, so
		/// this must run first. Each fig tagged here but not found on the page fails and, with
		/// showStatus, is reported: not in the document, in no group, on another page (the user is
		/// asked), or on no page.
		/// </summary>
		private bool CheckIfAnyIllustrationsMissingOrOnWrongPage(bool showStatus, OperationOptions options)
		{
			bool result = true;
			figFields = GatherFigFieldsInIntroAndBodyFrames();
			foreach (var kvFigField in figFields)
			{
				var illustrationInfo = kvFigField.Value;
				if (!ImageExistsOnPage(kvFigField.Key))
				{
					object oImage = ImageInDocument(kvFigField.Key);
					object oGroup = oImage == null ? null : IDO.Parent(oImage);
					result = false;
					if (showStatus)
					{
						if (oGroup == null)
						{
							string details = string.Format(Localizer.Str("Page \"{1}\" is missing the illustration \"{0}\"."),
								illustrationInfo.ParatextFileName, page.Name);
							string msg = string.Format("Page \"{1}\" is missing the illustration \"{0}\".", illustrationInfo.ParatextFileName, page.Name);
							LogError(msg, details, Localizer.Str("Publishing Assistant"), options);
						}
						else
						{
							// The image's parent's parent must be a group; anything else is
							// reported as a corrupted illustration.
							InDesign.Group grp = IDO.Parent(oGroup) as InDesign.Group;
							if (grp == null)
							{
								string details =
									string.Format(Localizer.Str("Page \"{0}\" has a tag for illustration file \"{1}\" whose caption says \"{2}\"."),
										page.Name, illustrationInfo.ParatextFileName, illustrationInfo.Caption) + "\r\n\r\n" +
									Localizer.Str("This illustration is corrupted and should be deleted and inserted again.");
								string msg = string.Format("Page \"{0}\" has a tag for illustration file \"{1}\" whose caption says \"{2}\".",
												 page.Name, illustrationInfo.ParatextFileName, illustrationInfo.Caption) +
											 " This illustration is corrupted and should be deleted and inserted again.";
								LogError(msg, details, Localizer.Str("Publishing Assistant"), options);
							}
							else
							{
								string actualPageName = null;
								if (IDUtilities.MyParentPage(grp) != null)
								{
									actualPageName = IDUtilities.MyParentPage(grp).Name;
								}

								if (actualPageName != null)
								{
									string details = string.Format(Localizer.Str("Page \"{0}\" has a tag for illustration file \"{1}\" whose caption says \"{2}\". " +
																				 "This illustration is currently located on page \"{3}\". Is this OK?"),
										page.Name, illustrationInfo.ParatextFileName, illustrationInfo.Caption + " (" + illustrationInfo.Reference + ")",
										actualPageName);
									string msg = string.Format("Page \"{0}\" has a tag for illustration file \"{1}\" whose caption says \"{2}\". " +
																"This illustration is currently located on page \"{3}\". Is this OK?",
										page.Name, illustrationInfo.ParatextFileName, illustrationInfo.Caption + " (" + illustrationInfo.Reference + ")",
										actualPageName);
									string heading = Localizer.Str("Illustration may be wrongly placed!");
									if (AskUserAboutIllustration(msg, details, heading, false, oGroup, page.DocumentOffset,
										    IDUtilities.MyParentPage(grp)?.DocumentOffset ?? -1,
										    options))
									{
										// A Yes answer for an illustration on another page sets
										// the overall result back to true.
										result = true;
									}
								}
								else
								{
									string details = string.Format(Localizer.Str("Publishing Assistant could not find the illustration file \"{0}\" on your computer. It is needed for page \"{1}\"."),
										illustrationInfo.ParatextFileName, page.Name);
									string msg = string.Format("Publishing Assistant could not find the illustration file \"{0}\" on your computer. " +
															   "It is needed for page \"{1}\".", illustrationInfo.ParatextFileName, page.Name);
									LogError(msg, details, Localizer.Str("Publishing Assistant"), options);
								}
							}
						}
					}
				}
			}

			return result;
		}

		/// <summary>
		/// Reports images on this page whose label is not among the fig tags this page references,
		/// after looking for the page that does reference them.
		/// </summary>
		private bool WarnUserIfIllustrationNotOnSamePageAsAnchor(bool showStatus, OperationOptions options)
		{
			// If the image has an anchor on the given page, return the page name and DocumentOffset.
			// Otherwise, return a tuple of (null, 0).
			(string pageName, int pageOffset) GetPageNameIfImageAnchorOnPage(int absOffset, object image)
			{
				InDesign.Page curPage = Document.Pages.IDItem(absOffset);
				BBPage bbPage = BBPage.Create(parentBBDocument, curPage, options);
				if (bbPage == null)
					return (null, 0);
				var pageFigFields = bbPage.GatherFigFieldsInIntroAndBodyFrames();
				if (pageFigFields.ContainsKey(IDO.Label(image)))
					return (bbPage.IDPage.Name, bbPage.IDPage.DocumentOffset);
				return (null, 0);
			}

			bool result = true;
			foreach (var image in images)
			{
				if (!figFields.ContainsKey(IDO.Label(image)))
				{
					if (showStatus)
					{
						string meantPageName = null;
						int meantPageDocOffset = default;

						// Search to locate the anchor point closest to the current page 
						for (int ii = 1; ii < 10; ii++)
						{
							if (ii + page.DocumentOffset > Document.Pages.Count &&
								page.DocumentOffset - ii <= 0)
								break;

							int currentDocOffset = page.DocumentOffset + ii;
							if (currentDocOffset <= Document.Pages.Count)
							{
								(meantPageName, meantPageDocOffset) = GetPageNameIfImageAnchorOnPage(currentDocOffset, image);
								if (meantPageName != null)
									break;
							}

							currentDocOffset = page.DocumentOffset - ii;
							if (currentDocOffset > 0)
							{
								(meantPageName, meantPageDocOffset) = GetPageNameIfImageAnchorOnPage(currentDocOffset, image);
								if (meantPageName != null)
									break;
							}
						}

						var image2 = IDO.Parent(image);
						var parentGroup = (InDesign.Group)IDO.Parent(image2);

						// No referencing page within the search range throws, whatever the options
						// say.
						if (meantPageName == null)
						{
							var searchTag = Localizer.Str("There is an illustration on page \"{0}\" whose caption says \"{1}\". " +
														  "Publishing Assistant could not find the page that referenced it. You may need to create your document again.");
							string details = string.Format(
								"There is an illustration on page \"{0}\" whose caption says \"{1}\". " +
								"Publishing Assistant could not find the page that referenced it. You may need to create your document again."
								, page.Name, parentGroup.TextFrames.IDFirst().IDContents());
							string localDetails = string.Format(searchTag, page.Name, parentGroup.TextFrames.IDFirst().IDContents());
							throw new InvalidPADataException(details, localDetails);
						}

						var msgTag = Localizer.Str("There is an illustration on page \"{0}\" whose caption says \"{1}\". " +
												   "This illustration is referenced on page \"{2}\". Is this OK?");
						string msg = string.Format(
							"There is an illustration on page \"{0}\" whose caption says \"{1}\". " +
							"This illustration is referenced on page \"{2}\". Is this OK?",
							page.Name, parentGroup.TextFrames.IDFirst().IDContents(), meantPageName);
						string localMsg = string.Format(msgTag, page.Name, parentGroup.TextFrames.IDFirst().IDContents(), meantPageName);
						string heading = Localizer.Str("Illustration may be wrongly placed!");
						// The caption text is the contents of the first text frame in the image's
						// group; a No answer makes the result false but checking continues.
						var proceed = AskUserAboutIllustration(msg, localMsg, heading, false, image2, meantPageDocOffset, page.DocumentOffset, options);
						result &= proceed;
					}
				}
			}

			return result;
		}

		/// <summary>
		/// CheckIfAnyIllustrationsMissingOrOnWrongPage fills figFields, which the second check
		/// reads, so the order of these calls matters.
		/// </summary>
		public bool ValidateImages(bool showStatus, OperationOptions options)
		{
			if (!CheckIfAnyIllustrationsMissingOrOnWrongPage(showStatus, options))
				return false;

			if (!WarnUserIfIllustrationNotOnSamePageAsAnchor(showStatus, options))
				return false;

			return true;
		}

		protected override List<double[]> CalculateGutterRules()
		{
			// Each entry is a bounds array (top, left, bottom, right) for one rule segment; an
			// empty list means no rules.
			var gutterRules = new List<double[]>();

			if (DocumentPreferences.NumberOfColumns == 1 || !DocumentPreferences.ColumnGutterRule)
				return gutterRules;

			// No rule is drawn when the first body story has no tables and no body frame shows
			// visible text.
			bool otherStuffOnPage = BodyFrames.Any(textFrame => TextIsVisible(textFrame.Characters));

			if (BodyFrames.First().ParentStory.Tables.Count == 0 && !otherStuffOnPage)
				return gutterRules;

			// The rules end at the top of the column-balance frame, or otherwise the higher of the
			// note and footer frames, less its top wrap offset, and never below the bottom margin
			// line.
			object tallestTextOrFootnote = HighestObjectAtBalancedPageBottom();
			double alignedGutterRuleBottom = IDO.GeometricBounds(tallestTextOrFootnote)[0] - IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(tallestTextOrFootnote).TextWrapOffset)[0];

			// Page bottom bound minus the bottom margin gives the y coordinate of the bottom
			// margin line.
			double bottomMargin = page.IDBounds()[2] - page.MarginPreferences.IDBottom();
			if (alignedGutterRuleBottom > bottomMargin)
				alignedGutterRuleBottom = bottomMargin;

			// The first basic rule, converted to picas and widened on each side by the fixed
			// amount, becomes the box tested against illustrations below.
			gutterRules = CalculateBasicGutterRules(alignedGutterRuleBottom, -1);

			double[] firstRule = gutterRules.First();
			double[] gutterGb = new double[4];
			gutterGb[2] = UnitUtilities.ConvertUnits(firstRule[2], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document);
			gutterGb[1] = UnitUtilities.ConvertUnits(firstRule[1], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document) - 0.020833333333333332;
			gutterGb[3] = UnitUtilities.ConvertUnits(firstRule[3], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document) + 0.020833333333333332;
			gutterGb[0] = UnitUtilities.ConvertUnits(firstRule[0], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document);

			// An intro frame splits the rules so they do not run through it.
			if (IntroFrame != null)
			{
				CalculateGutterRulesAroundObject(IntroFrame, gutterRules, alignedGutterRuleBottom, LimitedAnchorBaselines);
			}

			if (!gutterRules.Any())
				return gutterRules;

			// reject any of our guesses which intrude into the gutter where images are
			if (images.Any())
			{
				// Images are sorted top to bottom first, so the rules are recalculated around
				// groups in vertical order.
				SortFigsVertically();
				foreach (var img in images)
				{
					var pic = ((InDesign.Group)IDO.Parent(IDO.Parent(img)));
					double[] picGb = pic.IDGeometricBounds();
					double[] picGbPicas = new double[4];
					picGbPicas[2] = UnitUtilities.ConvertUnits(picGb[2], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document);
					picGbPicas[1] = UnitUtilities.ConvertUnits(picGb[1], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document);
					picGbPicas[3] = UnitUtilities.ConvertUnits(picGb[3], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 1, Document);
					picGbPicas[0] = UnitUtilities.ConvertUnits(picGb[0], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, Document);
					if (GeometryUtilities.GbIntersection(gutterGb, picGbPicas) != null)
					{
						CalculateGutterRulesAroundObject(pic, gutterRules, alignedGutterRuleBottom, LimitedAnchorBaselines);
					}
				}

				if (!gutterRules.Any())
					return gutterRules;
			}

			// Item1 is the lowest usable text baseline across the body frames; see
			// LimitedAnchorBaselines.
			var baselines = LimitedAnchorBaselines(bottomMargin);
			// Both branches lift rules that end at the aligned bottom to the text baseline plus
			// the configured offset. Without UnfilledPageGutterRule a rule is lifted only if its
			// bottom is less than 1.5 leadings below that baseline: with leading 12 and baseline
			// 300, a bottom of 315 is lifted but 320 is kept.
			if (breakingChanges[BreakingChangesEnum.UnfilledPageGutterRule])
			{
				foreach (double[] ga in gutterRules.ToArray())
				{
					if (MathUtilities.DoubleEquals(ga[2], alignedGutterRuleBottom, 0.0000001)) // same as regular gutter rule.
					{
						ga[2] = baselines.Item1 + DocumentPreferences.ColumnGutterRuleBottomOffset;
						// When GutterRuleOffsets is not set, the descender height is added as
						// well.
						if (!breakingChanges[BreakingChangesEnum.GutterRuleOffsets])
							ga[2] = baselines.Item1 + DocumentPreferences.DescenderHeight + DocumentPreferences.ColumnGutterRuleBottomOffset;
					}

					// A segment no taller than one body leading is dropped.
					if (ga[2] - ga[0] <= DocumentPreferences.BodyLeading) // remove cohort-only lines.
						gutterRules.Remove(ga);
				}
			}
			else
			{
				foreach (double[] ga in gutterRules.ToArray())
				{
					if (MathUtilities.DoubleEquals(ga[2], alignedGutterRuleBottom, 0.0000001) &&
						ga[2] < baselines.Item1 + DocumentPreferences.BodyLeading * 1.5) // same as regular gutter rule.
					{
						ga[2] = baselines.Item1 + DocumentPreferences.ColumnGutterRuleBottomOffset;
						if (!breakingChanges[BreakingChangesEnum.GutterRuleOffsets])
							ga[2] = baselines.Item1 + DocumentPreferences.DescenderHeight + DocumentPreferences.ColumnGutterRuleBottomOffset;
					}

					if (ga[2] - ga[0] <= DocumentPreferences.BodyLeading) // remove cohort-only lines.
						gutterRules.Remove(ga);
				}
			}

			// Adds rules below the intro frame that end at the last line of the under-intro frame,
			// for column 1.
			if (m_BodyUnderIntro != null && IntroFrame != null)
			{
				// Use the last line of the UnderIntro frame to determine how high the 
				// gutter rule should be in column 1.
				double KludgeFact = DocumentPreferences.DescenderHeight;
				var targetBaseline = IDUtilities.GetVisualBaseline(IDUtilities.GetLastLineInTf(m_BodyUnderIntro)) + DocumentPreferences.ColumnGutterRuleBottomOffset;
				if (!breakingChanges[BreakingChangesEnum.GutterRuleOffsets]) // if using a breaking setting don't add descender depth. 
					targetBaseline = IDUtilities.GetVisualBaseline(IDUtilities.GetLastLineInTf(m_BodyUnderIntro)) + KludgeFact + DocumentPreferences.ColumnGutterRuleBottomOffset;

				// These rules start at the intro frame's bottom plus its bottom wrap offset; only
				// those taller than one leading are kept.
				foreach (double[] ga in CalculateBasicGutterRules(alignedGutterRuleBottom, IntroFrame.IDGeometricBounds()[2] + IDUtilities.MyTextWrapOffset(IntroFrame.TextWrapPreferences.TextWrapOffset)[2]))
				{
					ga[2] = targetBaseline;
					if (ga[2] - ga[0] > DocumentPreferences.BodyLeading)
						gutterRules.Add(ga);
				}
			}

			return gutterRules;
		}

		/// <summary>
		/// For each body frame, finds the lowest baseline at or above limitLocation from its text
		/// lines, the table cells inside it, or illustrations just below the text. Item1 is the
		/// largest value found and Item2 is the one it replaced or the latest smaller one; both are
		/// -1 when nothing counts.
		/// </summary>
		private Tuple<double, double> LimitedAnchorBaselines(double limitLocation)
		{
			double ret = -1;
			double secondHighestReturnable = -1;
			// tableAppearsOnPage marks that this frame contributed a value, whether from text, a
			// table or an image.
			foreach (IDTextFrame bdft in BodyFrames)
			{
				InDesign.Table table = null;
				bool tableAppearsOnPage = false;
				double grLimited = -1;
				bool inTable = false;
				int count = bdft.Lines.Count;
				if (count > 0)
				{
					// Fast path: a last line with text that does not start with the character
					// tested here, at or above the limit, is used directly.
					var line = bdft.Lines.IDLast();
					string lineText = line.IDContents().Trim();
					if (lineText.Length > 0 && !lineText.StartsWith("\x0016", StringComparison.Ordinal))
					{
						double oneline = IDUtilities.GetAnchorBaseline(line);
						// So far, the lowest line that is not in a table.
						if (oneline < limitLocation || MathUtilities.PrettyDarnClose(oneline, limitLocation))
						{
							grLimited = oneline;
							tableAppearsOnPage = true;
						}
					}

					// Otherwise the lines are scanned from the top; the scan stops at the first
					// text line below the limit, and lines starting with that character set
					// inTable.
					if (grLimited == -1)
					{
						for (int i = 1; i <= count; i++)
						{
							// Protect from leaving the program stuck in this loop!
							if (count != bdft.Lines.Count)
							{
								// A changed line count means the document was edited during the
								// scan, which would leave the indexes wrong.
								throw new InvalidPADataException("It appears that you changed something on this page while Publishing Assistant was still working.",
									Localizer.Str("It appears that you changed something on this page while Publishing Assistant was still working."));
							}

							line = bdft.Lines.IDItem(i);
							lineText = line.IDContents().Trim();
							if (lineText.StartsWith("\x0016", StringComparison.Ordinal))
							{
								inTable = true;
							}
							else if (lineText.Length > 0)
							{
								inTable = false;
								tableAppearsOnPage = true;
								double oneline = IDUtilities.GetAnchorBaseline(line);

								if (oneline > limitLocation && !MathUtilities.PrettyDarnClose(oneline, limitLocation))
								{
									break;
								}
								if (oneline > grLimited)
									grLimited = oneline;
							}
						}
					}
				}

				// With no usable text line, or with the frame ending inside a table, the last
				// table in this frame or an earlier threaded frame is searched.
				if ((!tableAppearsOnPage || inTable) && BodyFrames.First().ParentStory.Tables.Count > 0)
				{
					IDTextFrame thisBodyFrame = bdft;
					while (thisBodyFrame != null && table == null)
					{
						if (thisBodyFrame.Tables.Count > 0)
						{
							table = thisBodyFrame.Tables.IDLast();
						}

						thisBodyFrame = thisBodyFrame.IDPreviousTextFrame();
						if (thisBodyFrame == null)
							break;
					}
				}

				if (table != null)
				{
					// Only cells whose first line sits in this frame contribute; the break leaves
					// just the line loop of the current cell.
					foreach (InDesign.Cell cell in table.Cells.IDToList())
					{
						var firstLineParents = cell.Lines.IDFirst().IDParentTextFrames();
						bool cellIsFromOurFrame = firstLineParents.Any() && firstLineParents.First().Id == bdft.Id;
						if (cellIsFromOurFrame)
						{
							foreach (InDesign.Line line in cell.Lines.IDToList())
							{
								if (line.IDParentTextFrames().Count > 0 && line.IDParentTextFrames().First().Id == bdft.Id)
								{
									tableAppearsOnPage = true;
									double oneline = IDUtilities.GetAnchorBaseline(line);
									if (oneline > limitLocation && !MathUtilities.PrettyDarnClose(oneline, limitLocation))
									{
										break;
									}
									if (oneline > grLimited)
										grLimited = oneline;
								}
							}
						}
					}
				}

				// When the text bottom is more than one leading above the limit, an illustration
				// within the frame's width, starting less than two leadings below the text and
				// ending above the limit, pulls the bottom down to its own bottom, fitted to the
				// leading grid.
				if (grLimited < limitLocation - DocumentPreferences.BodyLeading)
				{
					foreach (var picture in images)
					{
						var gb = ((InDesign.Group)IDO.Parent(IDO.Parent(picture))).IDGeometricBounds();
						double[] frameGb = bdft.IDGeometricBounds();
						if ((gb[1] > frameGb[1] || MathUtilities.PrettyDarnClose(gb[1], frameGb[1])) &&
							(gb[3] < frameGb[3] || MathUtilities.PrettyDarnClose(gb[3], frameGb[3])))
							if (gb[0] <= grLimited + 2 * DocumentPreferences.BodyLeading && gb[2] <= limitLocation && gb[2] > grLimited)
							{
								grLimited = MathUtilities.ModulusFit(grLimited, gb[2], DocumentPreferences.BodyLeading, 1e-10);
								tableAppearsOnPage = true;
							}
					}
				}

				// Frames with no text, table or image value do not affect the result.
				if (tableAppearsOnPage)
				{
					if (grLimited > ret)
					{
						secondHighestReturnable = ret;
						ret = grLimited;
					}
					else
					{
						secondHighestReturnable = grLimited;
					}
				}
			}

			return new Tuple<double, double>(ret, secondHighestReturnable);
		}

		/// <summary>
		/// Repeatedly swaps the first adjacent pair whose tops are out of order and starts again,
		/// ending after a pass with no swap. Tops 30, 10, 20 become 10, 30, 20 and then 10, 20, 30.
		/// </summary>
		private void SortFigsVertically()
		{
			// With fewer than two figs, there is nothing to sort.
			if (images.Count < 2)
				return;

			bool catsOutOfOrder;
			do
			{
				catsOutOfOrder = true;
				for (int ii = 0; ii <= images.Count - 2; ii++)
				{
					var a = images[ii];
					var b = images[ii + 1];
					if (IDO.GeometricBounds(b)[0] < IDO.GeometricBounds(a)[0])
					{
						images.RemoveAt(ii + 1);
						images.Insert(ii, b);
						catsOutOfOrder = false;
						break;
					}
				}
			} while (!catsOutOfOrder);
		}

		/// <summary>
		/// The balance frame is removed when the page overflows or is no longer the last page;
		/// otherwise it is kept.
		/// </summary>
		public void DeleteColBalanceFrame()
		{
			if (m_ColumnBalanceFrame != null)
			{
				if (Overflows() || page.Id != Document.Pages.IDLast().Id)
				{
					m_ColumnBalanceFrame.Delete();
					m_ColumnBalanceFrame = null;
				}
			}
		}

		/// <summary>
		/// Builds a full-width frame from the top margin to the bottom limit, behind the text with
		/// a top wrap of 1.1 descender heights. Its height is halved until the text stops
		/// overflowing, then it grows upward one leading at a time until the text overflows, and
		/// finally steps back one leading.
		/// </summary>
		public void CreateColBalanceFrame(OperationOptions options)
		{
			double[] cbgb = new double[4];
			double[] gb;

			bool frameIsTooTall = true;
			bool ourCol1HasTables = BodyFrames.First().ParentStory.Tables.Count > 0;

			// An empty page needs no balance frame.
			if (PageIsEmpty())
			{
				return;
			}

			// If the text already overflows, a balance frame cannot help, so the problem is logged
			// and no frame is made.
			if (Overflows())
			{
				LogError("It appears that a line will not fit within a column on the last page",
					Localizer.Str("It appears that a line will not fit within a column on the last page"),
					Localizer.Str("Publishing Assistant"), options);
				return;
			}

			// The last body frame must end the thread, or the text would flow on elsewhere instead
			// of overflowing.
			if (bodyFrames.Last().NextTextFrame != null)
			{
				string msg = string.Format("The last body frame on page {0} is linked to another textframe. It should not be.", page.Name);
				string details = string.Format(Localizer.Str("The last body frame on page {0} is linked to another textframe. It should not be."), page.Name);
				throw new InvalidPADataException(msg, details);
			}

			if (m_ColumnBalanceFrame != null)
				m_ColumnBalanceFrame.Delete();

			// Any earlier balance frame was deleted just above, so the page has only one.
			m_ColumnBalanceFrame = page.TextFrames.IDAdd(null);
			m_ColumnBalanceFrame.ParentStory.AppliedParagraphStyle = Document.ParagraphStyles.IDItem("default");
			IDUtilities.SetStoryDirection(m_ColumnBalanceFrame, DocumentPreferences);

			m_ColumnBalanceFrame.Label = "ColumnBalance";

			m_ColumnBalanceFrame.TextFramePreferences.TextColumnCount = 1;
			IDUtilities.MySetTextWrapType(m_ColumnBalanceFrame, "idBoundingBoxTextWrap");
			// F6 with the invariant culture keeps a period as decimal separator in the value
			// passed to InDesign.
			m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = new object[] { (DocumentPreferences.DescenderHeight * 1.1).ToString("F6", CultureInfo.InvariantCulture), "0", "0", "0" };
			m_ColumnBalanceFrame.SendToBack();

			// With column note frames the frame reaches the bottom margin line; with page-wide
			// notes it stops at the note frame's top.
			if (PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences))
			{
				cbgb[2] = page.IDBounds()[2] - page.MarginPreferences.IDBottom();
			}
			else
			{
				cbgb[2] = m_NoteFrame.IDGeometricBounds()[0];
			}

			cbgb[0] = page.MarginPreferences.IDTop();

			GeometryUtilities.AdjustGbLeftRightMargins(page, cbgb, DocumentPreferences.RTL);

			m_ColumnBalanceFrame.GeometricBounds = cbgb;
			gb = m_ColumnBalanceFrame.IDGeometricBounds();

			// Each pass halves the frame from the top: from 36 to 660 the top goes to 348, then
			// 504, and so on. Once the top plus the wrap would pass the bottom, the wrap is
			// cleared and the top is set just below the bottom; an overflow after that throws.
			while (Overflows())
			{
				if (!frameIsTooTall)
				{
					string msg = string.Format("There's something strange with page {0}. You could try deleting this page or creating the entire document again.", page.Name);
					string details = string.Format(Localizer.Str("There's something strange with page {0}. You could try deleting this page or creating the entire document again."), page.Name);
					throw new InvalidPADataException(msg, details);
				}

				if (cbgb[0] + IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)[0] > cbgb[2])
				{
					m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = new object[] { "0", "0", "0", "0" };
					cbgb[0] = cbgb[2] + UnitUtilities.ConvertUnits(0.001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document); // just a tiny bit above the note frame or footer frame.
					frameIsTooTall = false;
				}
				else
				{
					// When column 1's story has tables, the full-height bounds are applied first,
					// before the halved ones below.
					if (ourCol1HasTables)
						m_ColumnBalanceFrame.GeometricBounds = gb;
					cbgb[0] = cbgb[2] - (cbgb[2] - cbgb[0]) / 2;
				}

				m_ColumnBalanceFrame.GeometricBounds = cbgb;

			}

			// Skipped after the degenerate case above, where no further growth is tried.
			if (frameIsTooTall)
			{
				// Growth stops at the first overflow or when the top passes above 0.
				while (!Overflows() && cbgb[0] >= 0)
				{
					cbgb[0] = cbgb[0] - DocumentPreferences.BodyLeading;
					m_ColumnBalanceFrame.GeometricBounds = cbgb;
				}

				// Steps back the one leading that caused the overflow.
				cbgb[0] = cbgb[0] + DocumentPreferences.BodyLeading;
			}

			m_ColumnBalanceFrame.GeometricBounds = cbgb;

			IDUtilities.ApplyObjectStyleToObject(Document, m_ColumnBalanceFrame, "ColumnBalanceFrame", false, false);

			needToRecalculateGutterRule = true;
		}

		/// <summary>
		/// The intro and every body frame must be empty and there must be no illustrations; a page
		/// with only a caption still counts as not empty.
		/// </summary>
		public bool PageIsEmpty()
		{
			if (!IDUtilities.TextFrameIsEmpty(IntroFrame))
				return false;

			bool bodyIsEmpty = !BodyFrames.Any(bodyFrame => !IDUtilities.TextFrameIsEmpty(bodyFrame));

			if (!bodyIsEmpty)
				return false;

			if (this.images.Any())
			{
				return false; // Illustration pages are never "empty", even if PA only put on the caption.
			}

			return true;
		}


		/// <summary>
		/// True when an intro frame exists and every body frame is empty or holds only a paragraph
		/// return.
		/// </summary>
		private bool IntroCompletelyFillsPage()
		{
			if (IntroFrame == null)
				return false;

			foreach (IDTextFrame bodyFrame in BodyFrames)
			{
				if (bodyFrame == null ||
					(bodyFrame.IDContents().Length > 0 && bodyFrame.IDContents() != "\r"))
				{
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Entry point with fresh working columns, saved columns and flags.
		/// </summary>
		private bool BalanceColsWithoutChangingNotes(ref bool byShrinking, OperationOptions options)
		{
			PAColumn col1 = null;
			PAColumn col2 = null;
			PAColumn col1Save = null;
			PAColumn col2Save = null;
			bool shrinkAnd1LineWillSucceed = false;
			bool expandAnd1LineWillSucceed = false;
			return BalanceColsWithoutChangingNotes(ref byShrinking, false, ref col1, ref col2, ref col1Save, ref col2Save, ref shrinkAnd1LineWillSucceed, ref expandAnd1LineWillSucceed, options);
		}

		private bool BalanceColsWithoutChangingNotesShrinkFalse(bool oneBlankLineOk, ref PAColumn col1, ref PAColumn col2, ref PAColumn col1Save, ref PAColumn col2Save, ref bool shrinkAnd1LineWillSucceed, ref bool expandAnd1LineWillSucceed, OperationOptions options)
		{
			bool byShrinking = false;
			return BalanceColsWithoutChangingNotes(ref byShrinking, oneBlankLineOk, ref col1, ref col2, ref col1Save, ref col2Save, ref shrinkAnd1LineWillSucceed, ref expandAnd1LineWillSucceed, options);
		}

		private bool BalanceColsWithoutChangingNotesShrinkTrue(bool oneBlankLineOk, ref PAColumn col1, ref PAColumn col2, ref PAColumn col1Save, ref PAColumn col2Save, ref bool shrinkAnd1LineWillSucceed, ref bool expandAnd1LineWillSucceed, OperationOptions options)
		{
			bool byShrinking = true;
			return BalanceColsWithoutChangingNotes(ref byShrinking, oneBlankLineOk, ref col1, ref col2, ref col1Save, ref col2Save, ref shrinkAnd1LineWillSucceed, ref expandAnd1LineWillSucceed, options);
		}

		/// <summary>
		/// Balances two columns (or one) by shrinking or expanding paragraphs through PAColumn
		/// without moving note callers off the page. col1Save and col2Save keep the state to reset
		/// to; the flags passed by ref report to callers. Returns false when no balance was
		/// reached.
		/// </summary>
		private bool BalanceColsWithoutChangingNotes(ref bool byShrinking, bool oneBlankLineOk, ref PAColumn col1, ref PAColumn col2, ref PAColumn col1Save, ref PAColumn col2Save, ref bool shrinkAnd1LineWillSucceed, ref bool expandAnd1LineWillSucceed, OperationOptions options)
		{
			object col1Bottom = null;
			object col2Bottom = null;
			bool needToVerifyNotes = false;
			bool skipFirstParaIfItSpans;
			bool skipLastParaIfItSpans;
			bool colsWereReset;
			SpannedPara firstParaSpanned = null;
			object upperaryItemAtBottom;
			bool needToVerifyDuplicatePara = false;

			CancelUtilities.CheckCancel();

			// Nothing to balance when the intro fills the page, or when an intro does not start at
			// the top margin.
			if (IntroCompletelyFillsPage())
			{
				return true;
			}

			bool skipToNextLoop;
			bool success = false;
			if (IntroFrame != null && !IntroFrameAtTop)
			{
				return true;
			}

			if (col1 == null)
				col1 = new PAColumn(bodyFrames.First(), AdjustmentProps, DocumentPreferences.IsCJKJob);
			// Notes counted before any change; NotesHaveChanged compares against it to detect
			// callers pushed off the page.
			int originalNoteCount = GatherNotesOnPage("f", "x").Count;
			if (col1Save == null)
			{
				col1Save = new PAColumn(bodyFrames.First(), AdjustmentProps, DocumentPreferences.IsCJKJob);

				// A first paragraph spanning from the previous page is tracked, because changing
				// it can alter that page's column.
				if (col1Save.FirstParagraphSpansColumns())
				{
					firstParaSpanned = new SpannedPara(col1Save.ParasInColumn().First(), Document, breakingChanges, DocumentPreferences, false);
				}
			}
			if (col2Save == null)
			{
				// With a single body frame both columns wrap that same frame.
				if (bodyFrames.Count == 1)
				{
					col2 = new PAColumn(bodyFrames.First(), AdjustmentProps, DocumentPreferences.IsCJKJob);
					col2Save = new PAColumn(bodyFrames.First(), AdjustmentProps, DocumentPreferences.IsCJKJob);
				}
				else
				{
					col2 = new PAColumn(bodyFrames[1], AdjustmentProps, DocumentPreferences.IsCJKJob);
					col2Save = new PAColumn(bodyFrames[1], AdjustmentProps, DocumentPreferences.IsCJKJob);
				}
			}

			colsWereReset = false;
			skipFirstParaIfItSpans = false;
			skipLastParaIfItSpans = false;

			// The note or footer frame, whichever is higher, is the bottom target for the columns.
			upperaryItemAtBottom = GetHighestOfNoteFrameOrFooterFrame(null);

			DetermineColDepths(ref col1Bottom, ref col2Bottom);

			// Shrinking gets up to 3 attempts, expanding 1. Attempt 2 switches to working on the
			// longer column first when column 1 ends lower; otherwise it, like attempt 3, falls
			// back to expanding.
			int numAttempts = byShrinking ? 3 : 1;
			bool increment = false;
			for (int attempts = 1; attempts <= numAttempts; attempts++)
			{
				if (attempts > 1)
				{
					col1.ResetToInitialValues();
					// col2 now refers to the saved column object, which is reset before reuse.
					col2 = col2Save;
					col2.ResetToInitialValues();

					colsWereReset = false;

					DetermineColDepths(ref col1Bottom, ref col2Bottom);

					if (!byShrinking)
						break;
					if (attempts == 2 && IDUtilities.GetAnchorBaseline(col1Bottom) > IDUtilities.GetAnchorBaseline(col2Bottom))
					{
						increment = true; // we prefer to extend a column down by adding lines rather than subtracting them.
					}
					else
					{
						byShrinking = false;
					}
				}

				// Each attempt runs at most 11 passes of try, verify notes and rebuild columns.
				int loopSafety = 0;
				while (true)
				{
					skipToNextLoop = false;

					CancelUtilities.CheckCancel();

					// A null bottom means a column has no lines to measure, so balancing fails.
					if (col1Bottom == null || col2Bottom == null)
						return false;

					bool firstAtLimits = true;
					// In increment mode the longer column is worked on first; if that fails, the
					// normal choice is tried in the same pass.
					success = TryBalance(col1Bottom, col2Bottom, byShrinking, col1, col2,
						ref shrinkAnd1LineWillSucceed, ref expandAnd1LineWillSucceed, upperaryItemAtBottom, oneBlankLineOk,
						ref needToVerifyNotes, ref skipFirstParaIfItSpans, firstParaSpanned,
						skipLastParaIfItSpans, ref firstAtLimits, increment);

					bool secondAtLimits = true;
					if (!success && increment)
					{
						success = TryBalance(col1Bottom, col2Bottom, byShrinking, col1, col2,
							ref shrinkAnd1LineWillSucceed, ref expandAnd1LineWillSucceed, upperaryItemAtBottom,
							oneBlankLineOk, ref needToVerifyNotes, ref skipFirstParaIfItSpans,
							firstParaSpanned,
							skipLastParaIfItSpans, ref secondAtLimits, false);
					}

					// When every try hit its shrink or expand limit, the attempt ends, unless
					// increment mode was on, which is then turned off for the next pass.
					if (firstAtLimits && secondAtLimits)
					{
						if (!increment)
							break;
						increment = false;
					}

					CancelUtilities.CheckCancel();
					// After any change, callers that left the page are looked for;
					// NotesHaveChanged may reset columns and end the attempt.
					if (needToVerifyNotes)
					{
						bool nothingLeftToTry = false;
						if (NotesHaveChanged(col2, ref nothingLeftToTry,
							col1Save, col2Save, firstParaSpanned,
							ref skipLastParaIfItSpans, ref skipFirstParaIfItSpans,
							ref skipToNextLoop, ref colsWereReset, ref needToVerifyNotes, originalNoteCount))
						{
							success = false;
						}

						if (nothingLeftToTry)
							break;
					}

					if (success)
						break;

					// Columns whose boundary paragraphs moved are rebuilt before measuring again.
					ReinitColsIfNecessary(ref col1, ref col2);
					DetermineColDepths(ref col1Bottom, ref col2Bottom);
					if (loopSafety > 9)
						break;
					loopSafety++;
				}

				if (success)
					break;
			}

			CancelUtilities.CheckCancel();

			// If the spanned first paragraph changed the previous page's column, it is restored
			// and the result becomes a failure.
			if (firstParaSpanned != null && !skipFirstParaIfItSpans && firstParaSpanned.PrevPgColHasChanged())
			{
				firstParaSpanned.ResetToInitialValues();
				success = false;
			}

			CancelUtilities.CheckCancel();

			// Commits the kept adjustments. When column 1's last paragraph and column 2's first
			// are the same paragraph and either changed, the duplicate is handled in both commits.
			if (!colsWereReset)
			{
				if ((DocumentPreferences.NumberOfColumns == 2) && (bodyFrames.Count == 2) &&
					!String.IsNullOrWhiteSpace(bodyFrames.First().IDContents()) &&
					!String.IsNullOrWhiteSpace(bodyFrames[1].IDContents()))
				{
					if (col2.FirstParagraph() == null)
					{
						needToVerifyDuplicatePara = false;
					}
					else
					{
						needToVerifyDuplicatePara = col1.LastParagraph().Index == col2.FirstParagraph().Index && (col1.LastParagraphChanged() || col2.FirstParagraphChanged());
						col2.ResetToSuccessfulValues(needToVerifyDuplicatePara, false);
					}
				}
				col1.ResetToSuccessfulValues(skipFirstParaIfItSpans, needToVerifyDuplicatePara);
			}
			else
			{
				// After a full reset only plain commits are done, with no duplicate-paragraph
				// handling.
				if ((DocumentPreferences.NumberOfColumns == 2) && (bodyFrames.Count == 2) &&
					!String.IsNullOrWhiteSpace(bodyFrames.First().IDContents()) &&
					!String.IsNullOrWhiteSpace(bodyFrames[1].IDContents()))
				{
					col2.ResetToSuccessfulValues(false, false);
				}
				col1.ResetToSuccessfulValues(skipFirstParaIfItSpans, false);
			}

			// A balanced page whose spanned paragraph changed which chapter is hidden first may
			// need the previous page's header and footer redone.
			if (success && PAGlobal.AppSettings.UpdateHeaderOnValidate && DocumentPreferences.ShowingHeaderFooterVerses(true, page.Side)
				&& firstParaSpanned != null && firstParaSpanned.FirstHiddenChapterOnPageHasChanged())
			{
				UpdateHeaderFooterPrevPage(options);
			}

			return success;
		}

		/// <summary>
		/// Returns false when the page still has its original note count. Otherwise it marks the
		/// note frame yellow and returns true after trying, in order: restoring the spanned first
		/// paragraph, restoring a changed last paragraph of column 2 that spans columns, or
		/// resetting both columns and setting nothingLeftToTry.
		/// </summary>
		private bool NotesHaveChanged(PAColumn col2, ref bool nothingLeftToTry, PAColumn col1Save, PAColumn col2Save,
			SpannedPara firstParaSpanned, ref bool skipLastParaIfItSpans, ref bool skipFirstParaIfItSpans,
			ref bool skipToNextLoop, ref bool colsWereReset, ref bool needToVerifyNotes, int currentNoteCount)
		{
			// Do we still have all our notes in the page columns?
			if (GatherNotesOnPage("f", "x").Count == currentNoteCount)
			{
				needToVerifyNotes = false;
				return false;
			}

			SetNoteFrameErrorStatus(true);
			if (firstParaSpanned != null && !skipFirstParaIfItSpans)
			{
				if (firstParaSpanned.PrevPgColHasChanged() ||
					ParaContainsNotes(firstParaSpanned.FirstParagraph.Par))
				{
					firstParaSpanned.ResetToInitialValues();
					skipFirstParaIfItSpans = true;
					skipToNextLoop = true;
				}
			}

			if (!skipToNextLoop && col2.LastParagraphSpansColumns() && col2.LastParagraphChanged() && !skipLastParaIfItSpans)
			{
				col2Save.ResetToInitialValues();
				skipLastParaIfItSpans = true;
				SetNoteFrameErrorStatus(false);
				skipToNextLoop = true;
			}

			if (!skipToNextLoop)
			{
				col1Save.ResetToInitialValues();
				col2Save.ResetToInitialValues();
				colsWereReset = true;
				SetNoteFrameErrorStatus(false);
				nothingLeftToTry = true;
			}

			return true;
		}

		/// <summary>
		/// Tests whether the column bottoms already meet the target; if not, shrinks or expands one
		/// column by one step and tests again. shrinkExpandAtMinMaxLimits reports that the step was
		/// impossible.
		/// </summary>
		private bool TryBalance(object col1Bottom, object col2Bottom, bool byShrinking,
			PAColumn col1, PAColumn col2, ref bool shrinkAnd1LineWillSucceed, ref bool expandAnd1LineWillSucceed,
			object pageColumnsBottom, bool oneBlankLineOK, ref bool needToVerifyNotes,
			ref bool skipFirstParaIfItSpans, SpannedPara firstParaSpanned, bool skipLastParaIfItSpans,
			ref bool shrinkExpandAtMinMaxLimits,
			bool tryShrinkingLongestColFirst)
		{
			bool successFlag = false;
			double allowedVariance = 0;
			double allowedVariance2 = 0;
			object bottomMostCol;
			double prefOffset = 0;

			shrinkExpandAtMinMaxLimits = false;
			// One column: success when a balance frame exists or the gap from the last baseline to
			// the bottom object's top (less its wrap) is under one leading.
			if (DocumentPreferences.NumberOfColumns == 1)
			{
				prefOffset = IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(pageColumnsBottom).TextWrapOffset)[0];
				allowedVariance = DocumentPreferences.BodyLeading;
				if (m_ColumnBalanceFrame != null ||
					IDO.GeometricBounds(pageColumnsBottom)[0] - prefOffset - IDUtilities.GetAnchorBaseline(col1Bottom)
					< DocumentPreferences.BodyLeading)
				{
					successFlag = true;
				}
			}
			else
			{
				// Two columns are tested only when their bottoms are within 0.98 leading of each
				// other. Example with leading 12: the lower baseline at 600 and the limit at 615
				// give 15, over the 12 allowed, so there is no success; since 15 is within 18 (1.5
				// leadings), the matching will-succeed flag is set.
				if (MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(col1Bottom), IDUtilities.GetAnchorBaseline(col2Bottom), DocumentPreferences.BodyLeading * 0.98))
				{
					// oneBlankLineOK widens the success tolerance itself to 1.5 leadings, so the
					// second check is skipped.
					if (oneBlankLineOK)
					{
						allowedVariance = DocumentPreferences.BodyLeading * 1.5;
					}
					else
					{
						allowedVariance = DocumentPreferences.BodyLeading;
						allowedVariance2 = DocumentPreferences.BodyLeading * 1.5;
					}

					if (IDUtilities.GetAnchorBaseline(col1Bottom) < IDUtilities.GetAnchorBaseline(col2Bottom))
					{
						bottomMostCol = col2Bottom;
					}
					else
					{
						bottomMostCol = col1Bottom;
					}

					prefOffset = IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(pageColumnsBottom).TextWrapOffset)[0];
					if (m_ColumnBalanceFrame != null || MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(bottomMostCol),
						IDO.GeometricBounds(pageColumnsBottom)[0] - prefOffset,
							allowedVariance))
					{
						successFlag = true;
					}

					if (allowedVariance2 > 0 && !successFlag)
					{
						if (m_ColumnBalanceFrame != null || MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(bottomMostCol),
							IDO.GeometricBounds(pageColumnsBottom)[0] - prefOffset,
								allowedVariance2))
						{
							if (byShrinking)
							{
								shrinkAnd1LineWillSucceed = true;
							}
							else
							{
								expandAnd1LineWillSucceed = true;
							}
						}
					}
				}
			}

			if (!successFlag)
			{
				needToRecalculateGutterRule = true;
				needToVerifyNotes = true;

				IDTextFrame col2Txtfrm = null;
				if (bodyFrames.Count > 1)
				{
					col2Txtfrm = bodyFrames[1];
				}

				// Nothing can be gained when both frames are empty, or when a single column's last
				// line is already within one leading of the bottom object.
				if ((IDUtilities.TextFrameIsEmpty(bodyFrames.First()) &&
					 IDUtilities.TextFrameIsEmpty(col2Txtfrm)) ||
					(DocumentPreferences.NumberOfColumns == 1 &&
					 IDUtilities.GetAnchorBaseline(bodyFrames.First().Lines.IDLast()) + DocumentPreferences.BodyLeading >
					 IDO.GeometricBounds(pageColumnsBottom)[0]))
				{
					return true;
				}

				bool workOnCol1;
				// Works on column 1 when it is not lower than column 2 (within 0.01 pica), when
				// shrinking with a balance frame and it is lower, or, without a balance frame,
				// when two more leadings still fit above the bottom object; otherwise column 2.
				if (IDUtilities.GetAnchorBaseline(col1Bottom) <= IDUtilities.GetAnchorBaseline(col2Bottom) +
					UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document))
				{
					workOnCol1 = true;
				}
				else if (byShrinking && m_ColumnBalanceFrame != null && IDUtilities.GetAnchorBaseline(col1Bottom) > IDUtilities.GetAnchorBaseline(col2Bottom))
				{
					workOnCol1 = true;
				}
				else if (m_ColumnBalanceFrame == null)
				{
					workOnCol1 = IDUtilities.GetAnchorBaseline(col1Bottom) + DocumentPreferences.BodyLeading * 2 <
								 IDO.GeometricBounds(pageColumnsBottom)[0];
				}
				else
				{
					workOnCol1 = false;
				}

				bool columnChanged = false;
				// tryShrinkingLongestColFirst flips the choice; in that mode only shrinking
				// changes a column, and an expand request leaves it as it is.
				if (workOnCol1 && !tryShrinkingLongestColFirst || !workOnCol1 && tryShrinkingLongestColFirst)
				{
					if (byShrinking)
					{
						if (!col1.Shrink(skipFirstParaIfItSpans, false, false))
						{
							shrinkExpandAtMinMaxLimits = true;
						}
						else columnChanged = true;
					}
					else
					{
						if (!tryShrinkingLongestColFirst)
						{
							if (!col1.Expand(skipFirstParaIfItSpans, true, skipLastParaIfItSpans, false))
							{
								shrinkExpandAtMinMaxLimits = true;
							}
							else columnChanged = true;
						}
					}
				}
				else if (!workOnCol1 && !tryShrinkingLongestColFirst || workOnCol1 && tryShrinkingLongestColFirst)
				{
					if (byShrinking)
					{
						// Column 2 passes true for its first argument when it has more than one
						// paragraph.
						if (!col2.Shrink(col2.ParagraphCount() > 1, false, false))
						{
							shrinkExpandAtMinMaxLimits = true;
						}
						else columnChanged = true;
					}
					else
					{
						if (!tryShrinkingLongestColFirst)
						{
							if (!col2.Expand(false, true, skipLastParaIfItSpans, false))
							{
								shrinkExpandAtMinMaxLimits = true;
							}
							else columnChanged = true;
						}
					}
				}

				// Depths are measured again only when a column actually changed.
				if (columnChanged) DetermineColDepths(ref col1Bottom, ref col2Bottom); // Check to see if we're done

				// Either frame could have gotten shorter/taller.
				if (MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(col1Bottom), IDUtilities.GetAnchorBaseline(col2Bottom), DocumentPreferences.BodyLeading * 0.9))
				{
					// After the change the bottoms must agree within 0.9 leading, and the lower
					// one must be within allowedVariance of the bottom object.
					if (IDUtilities.GetAnchorBaseline(col1Bottom) < IDUtilities.GetAnchorBaseline(col2Bottom))
					{
						bottomMostCol = col2Bottom;
					}
					else
					{
						bottomMostCol = col1Bottom;
					}

					if (m_ColumnBalanceFrame != null ||
						IDO.GeometricBounds(pageColumnsBottom)[0] - prefOffset - IDUtilities.GetAnchorBaseline(bottomMostCol) < allowedVariance)
					{
						successFlag = true;
					}
				}

				// A change that moved the previous page's column restores the spanned paragraph
				// and skips it from then on.
				if (firstParaSpanned != null && !skipFirstParaIfItSpans && firstParaSpanned.PrevPgColHasChanged())
				{
					firstParaSpanned.ResetToInitialValues();
					skipFirstParaIfItSpans = true;
				}
			}

			return successFlag;
		}

		// Use this to balance a column if there is only one, including note-free columns on two column pages.
		// This column may or may not contain the page footer frame.
		private bool BalanceOneColWithoutChangingNotes(bool byShrinking, IDTextFrame idCol, bool noteFrameIsInThisCol)
		{
			PAColumn colSave = null;
			return this.BalanceOneColWithoutChangingNotes(byShrinking, idCol, ref colSave, noteFrameIsInThisCol);
		}

		/// <summary>
		/// Target: the note frame's top (less its wrap) when it is in this column and has text or
		/// the page is not first; else the footer top when the intro starts the thread at the top;
		/// else the column's own bottom. A higher balance frame overrides it. Each pass moves one
		/// step, and a failed shrink run retries by expanding.
		/// </summary>
		private bool BalanceOneColWithoutChangingNotes(bool byShrinking, IDTextFrame idCol, ref PAColumn colSave, bool noteFrameIsInThisCol)
		{
			bool successFlag;

			object colBottom = null;

			List<NoteInfo> notes = null;

			bool needToVerifyNotes = false;
			bool bNever;
			bool skippedParaWasIn;
			SpannedPara firstParaSpanned = null;
			double refL = 0;

			CancelUtilities.CheckCancel();

			if (IntroCompletelyFillsPage())
			{
				return true;
			}

			successFlag = false;
			if (IntroFrame != null && !IntroFrameAtTop)
			{
				return true;
			}

			bool skipToNextLoop;
			double targetY;

			// col1 is the working column; colSave keeps the state to restore, and the recursive
			// call shares it.
			PAColumn col1 = new PAColumn(idCol, AdjustmentProps, DocumentPreferences.IsCJKJob);
			if (colSave == null)
			{
				colSave = new PAColumn(idCol, AdjustmentProps, DocumentPreferences.IsCJKJob);

				if (colSave.FirstParagraphSpansColumns())
				{
					firstParaSpanned = new SpannedPara(colSave.ParasInColumn().First(), Document, breakingChanges, DocumentPreferences, false);
				}
			}

			bNever = false;
			skippedParaWasIn = false;

			if (noteFrameIsInThisCol && (m_NoteFrame.IDContents() != "" || page.Id != Document.Pages.IDFirst().Id))
			{
				targetY = m_NoteFrame.IDGeometricBound(0);
				refL = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)[0];
			}
			else
			{
				if (IntroFrame != null && IntroFrameFirstAtTop)
				{
					targetY = footerFrame.IDGeometricBound(0);
				}
				else
				{
					targetY = idCol.IDGeometricBound(2);
				}
			}

			// The balance frame's top less its wrap is compared with the current target less refL;
			// the higher of the two wins.
			if (m_ColumnBalanceFrame != null && m_ColumnBalanceFrame.IDGeometricBound(0) - IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)[0]
				< targetY - refL)
			{
				targetY = m_ColumnBalanceFrame.IDGeometricBound(0);
				refL = IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)[0];
			}

			DetermineColDepth(idCol, ref colBottom);

			while (true)
			{
				skipToNextLoop = false;

				CancelUtilities.CheckCancel();
				if (colBottom == null)
					return false;

				// Success when the last line's baseline is within 0.1 leading of the last
				// leading-grid baseline above the target.
				if (MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(idCol.Lines.IDLast()),
					LastPossibleAnchorBaselineAboveLocation(targetY - refL, idCol),
						DocumentPreferences.BodyLeading * 0.1))
				{
					successFlag = true;
				}

				if (!successFlag)
				{
					needToRecalculateGutterRule = true;
					needToVerifyNotes = true;
					if (MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(idCol.Lines.IDLast()),
						LastPossibleAnchorBaselineAboveLocation(targetY - refL, idCol),
							DocumentPreferences.BodyLeading * 0.1))
					{
						return true;
					}

					// The loop ends when no further shrink or expand step is possible.
					if (byShrinking)
					{
						if (!col1.Shrink(skippedParaWasIn, false, false))
							break;
					}
					else
					{
						if (!col1.Expand(skippedParaWasIn, true, false, false))
							break;
					}

					if (firstParaSpanned != null && !skippedParaWasIn && firstParaSpanned.PrevPgColHasChanged())
					{
						firstParaSpanned.ResetToInitialValues();
						skippedParaWasIn = true;
					}
				}

				CancelUtilities.CheckCancel();
				if (needToVerifyNotes)
				{
					// Compared with m_NotesReferencedInBodyFrames, so this relies on PlaceNotes
					// having filled that list earlier.
					notes = GatherNotesOnPage("f", "x");
					// Do we still have all our notes in the page columns?
					if (m_NotesReferencedInBodyFrames.Count != notes.Count)
					{
						successFlag = false;
						SetNoteFrameErrorStatus(true);
						if (firstParaSpanned != null && !skippedParaWasIn && firstParaSpanned.PrevPgColHasChanged())
						{
							firstParaSpanned.ResetToInitialValues();
							skippedParaWasIn = true;
							skipToNextLoop = true;
						}

						if (!skipToNextLoop)
						{
							colSave.ResetToInitialValues();
							bNever = true;
							SetNoteFrameErrorStatus(false);
							break;
						}
					}
					else
					{
						needToVerifyNotes = false;
					}
				}

				if (successFlag)
					break;

				// For the first body frame the column is passed as both columns. Any other frame
				// is rebuilt from its own frame.
				if (idCol.Id == bodyFrames.First().Id)
					ReinitColsIfNecessary(ref col1, ref col1);
				else
					ReinitColIfNecessary(ref col1, idCol);
				// The column is measured again after any rebuild.
				DetermineColDepth(idCol, ref colBottom);
			}

			CancelUtilities.CheckCancel();

			if (firstParaSpanned != null && !skippedParaWasIn && firstParaSpanned.PrevPgColHasChanged())
			{
				firstParaSpanned.ResetToInitialValues();
			}


			// A failed shrink restores the column and runs once more in expand mode; bNever then
			// stops the final commit below.
			if (!successFlag)
			{
				if (byShrinking)
				{
					if (!bNever)
					{
						col1.ResetToInitialValues();
						col1 = colSave;
					}

					successFlag = this.BalanceOneColWithoutChangingNotes(false, idCol, ref colSave, noteFrameIsInThisCol);
					bNever = true;
				}
				else
				{
					if (MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(idCol.Lines.IDLast()),
						LastPossibleAnchorBaselineAboveLocation(targetY - refL, idCol),
							DocumentPreferences.BodyLeading * 0.1))
					{
						return true;
					}
				}
			}

			CancelUtilities.CheckCancel();

			if (!bNever)
			{
				col1.ResetToSuccessfulValues(false, false);
			}

			return successFlag;
		}

		/// <summary>
		/// Rebuilt only when the first or last paragraph left the column. Paragraphs found in the
		/// old column keep their saved state through ReplaceParagraph, so a later reset restores
		/// them correctly.
		/// </summary>
		private void ReinitColIfNecessary(ref PAColumn col, IDTextFrame idCol)
		{
			if (col.FirstParagraphStillInColumn() && col.LastParagraphStillInColumn())
				return;

			PAColumn colSave = col;
			col = new PAColumn(idCol, AdjustmentProps, DocumentPreferences.IsCJKJob);
			for (int i = 0; i <= col.ParagraphCount() - 1; i++)
			{
				int k = colSave.ParagraphExistsInColumn(col.ParasInColumn()[i]);
				if (k >= 0)
					col.ReplaceParagraph(colSave.ParasInColumn()[k]);
			}
		}

		/// <summary>
		/// Rebuild rules: column 1's first paragraph moved rebuilds column 1; column 1's last or
		/// column 2's first moved rebuilds both; column 2's last moved rebuilds column 2.
		/// Paragraphs are carried over from either old column, since text may have moved between
		/// them.
		/// </summary>
		private void ReinitColsIfNecessary(ref PAColumn col1, ref PAColumn col2)
		{
			PAColumn col1Save;
			PAColumn col2Save;
			bool col1FirstParaOnCol;
			bool col1LastParaOnCol;
			bool col2LastParaOnCol;
			bool needToReinitCol1 = false;
			bool needToReinitCol2 = false;

			col1FirstParaOnCol = col1.FirstParagraphStillInColumn();
			col1LastParaOnCol = col1.LastParagraphStillInColumn();

			// With one column, rebuilding happens when a boundary paragraph is no longer in place,
			// as in the two-column test.
			if (this.DocumentPreferences.NumberOfColumns == 1)
			{
				// With one column only column 1 is ever rebuilt.
				needToReinitCol1 = !col1FirstParaOnCol || !col1LastParaOnCol;
			}
			else
			{
				bool col2FirstParaOnCol = col2.FirstParagraphStillInColumn();
				col2LastParaOnCol = col2.LastParagraphStillInColumn();
				if (!col1FirstParaOnCol)
				{
					needToReinitCol1 = true;
				}

				if (!col1LastParaOnCol)
				{
					needToReinitCol1 = true;
					needToReinitCol2 = true;
				}

				if (!col2FirstParaOnCol)
				{
					needToReinitCol1 = true;
					needToReinitCol2 = true;
				}

				if (!col2LastParaOnCol)
				{
					needToReinitCol2 = true;
				}
			}

			col1Save = col1;
			col2Save = col2;
			int i;
			int k;

			if (needToReinitCol2)
			{
				// Reads bodyFrames[1], so this is reached only with two body frames.
				col2 = new PAColumn(bodyFrames[1], AdjustmentProps, DocumentPreferences.IsCJKJob);
				i = 0;
				while (i <= col2.ParagraphCount() - 1)
				{
					k = col2Save.ParagraphExistsInColumn(col2.ParasInColumn()[i]);
					if (k >= 0)
					{
						col2.ReplaceParagraph(col2Save.ParasInColumn()[k]);
					}
					else
					{
						k = col1Save.ParagraphExistsInColumn(col2.ParasInColumn()[i]);
						if (k >= 0)
						{
							col2.ReplaceParagraph(col1Save.ParasInColumn()[k]);
						}
					}

					i++;
				}
			}

			if (needToReinitCol1)
			{
				col1 = new PAColumn(bodyFrames.First(), AdjustmentProps, DocumentPreferences.IsCJKJob);
				i = 0;
				while (i <= col1.ParagraphCount() - 1)
				{
					k = col1Save.ParagraphExistsInColumn(col1.ParasInColumn()[i]);
					if (k >= 0)
					{
						col1.ReplaceParagraph(col1Save.ParasInColumn()[k]);
					}
					else
					{
						k = col2Save.ParagraphExistsInColumn(col1.ParasInColumn()[i]);
						if (k >= 0)
						{
							col1.ReplaceParagraph(col2Save.ParasInColumn()[k]);
						}
					}

					i++;
				}
			}
		}

		/// <summary>
		/// With one column both references point at the same bottom object, so comparisons between
		/// them always agree.
		/// </summary>
		private void DetermineColDepths(ref object col1Bottom, ref object col2Bottom)
		{
			DetermineColDepth(bodyFrames.First(), ref col1Bottom);
			if (this.DocumentPreferences.NumberOfColumns == 1)
			{
				col2Bottom = col1Bottom;
				return;
			}

			DetermineColDepth(bodyFrames[1], ref col2Bottom);
		}

		/// <summary>
		/// Returns the note frame or footer frame, whichever is higher on the page.
		/// </summary>
		private IDTextFrame GetHighestOfNoteFrameOrFooterFrame(IDTextFrame idCol)
		{
			// A smaller top value is higher on the page; the note frame replaces the footer only
			// when it is higher and (when a column is given) lies in that column.
			IDTextFrame ret = footerFrame;
			double[] gb;
			if (m_NoteFrame != null)
			{
				gb = m_NoteFrame.IDGeometricBounds();
				bool intersectsColumn;
				if (idCol == null)
				{
					intersectsColumn = true; // wide note frames always intersect the column
				}
				else
				{
					intersectsColumn = GeometryUtilities.GbInColumn(gb, idCol.IDGeometricBounds());
				}

				if (intersectsColumn && gb[0] < IDO.GeometricBounds(ret)[0])
				{
					ret = m_NoteFrame;
				}
			}

			return ret;
		}


		/// <summary>
		/// True when no body frame has a last baseline at or below the group's top; empty frames
		/// are ignored.
		/// </summary>
		private bool IllustrationBelowText(InDesign.Group picGrp)
		{
			foreach (IDTextFrame bodyFrame in bodyFrames)
			{
				if (bodyFrame.Lines.Count > 0) // If it is empty, no harm
				{
					if (IDUtilities.GetAnchorBaseline(IDUtilities.GetLastLineInTf(bodyFrame)) >= picGrp.IDGeometricBounds()[0])
						return false;
				}
			}

			return true;
		}

		/// <summary>
		/// The bottom starts as the column's last line. Illustration groups in the column that
		/// start within one leading below the current bottom (less their wrap) and end lower
		/// replace it, so stacked groups chain. If the chain ends up crossing the original bottom,
		/// the last line is kept instead.
		/// </summary>
		private void DetermineColDepth(IDTextFrame col, ref object colBottom)
		{
			InDesign.Line lineAtBottom = null;
			if (col.Lines.Count > 0)
			{
				lineAtBottom = IDUtilities.GetLastLineInTf(col);
				colBottom = lineAtBottom;
			}

			// An empty column measures from its frame top and leaves colBottom as the caller
			// passed it unless a group qualifies.
			double textLineBottom = lineAtBottom == null ? col.IDGeometricBound(0) : IDUtilities.GetAnchorBaseline(colBottom);
			bool passedTop = false;
			double origTop = textLineBottom;
			object origColBottom = colBottom;

			if (page.Groups.Count > 0)
			{
				bool done = false;
				while (!done)
				{
					done = true;
					for (int gc2 = 1; gc2 <= page.Groups.Count; gc2++)
					{
						var group = page.Groups.IDItem(gc2);
						if (IDUtilities.IsIllustrationInColumn(group, col)
							&& IDUtilities.GetAnchorBaseline(group) > textLineBottom
							&& textLineBottom + DocumentPreferences.BodyLeading >=
								group.IDGeometricBound(0) - IDUtilities.MyTextWrapOffset(group.TextWrapPreferences.TextWrapOffset)[0])
						{
							colBottom = group;
							textLineBottom = IDUtilities.GetAnchorBaseline(group);
							// With two or more groups the scan repeats after each match, so a
							// group below another can be reached; it ends after a pass with no
							// match, since a matched group's baseline is then no longer below the
							// bottom.
							done = page.Groups.Count < 2;
							if (origTop > group.IDGeometricBound(0) && origTop < textLineBottom)
							{
								passedTop = true;
							}
						}
					}
				}
			}

			if (passedTop)
			{
				colBottom = origColBottom;
			}
		}

		/// <summary>
		/// Chooses between testing each column against a one-column note frame and testing the
		/// columns as a pair against the page bottom, based on note frame style, the balance frame,
		/// and whether the note frame has text.
		/// </summary>
		private bool ColumnsAreBalanced()
		{
			if (PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences))
			{
				if (m_ColumnBalanceFrame != null)
				{
					// An empty note frame does not limit the columns, so the pair test is used.
					if (m_NoteFrame == null || m_NoteFrame.IDContents().Length == 0)
					{
						return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace());
					}
					else if (m_ColumnBalanceFrame.IDGeometricBound(0) + IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)[0]
						< m_NoteFrame.IDGeometricBound(0) + IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)[0])
					{
						return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace());
					}
					else
					{
						return ColumnsAreBalanced_SingleColNoteFrames(bodyFrames.First()) &&
							ColumnsAreBalanced_SingleColNoteFrames(bodyFrames[1]);
					}
				}
				else if (m_NoteFrame != null && m_NoteFrame.IDContents().Length > 0)
				{
					return ColumnsAreBalanced_SingleColNoteFrames(bodyFrames.First()) &&
						ColumnsAreBalanced_SingleColNoteFrames(bodyFrames[1]);
				}
				else
				{
					return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace());
				}
			}
			else
			{
				return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace());
			}
		}

		/// <summary>
		/// Balanced when the column's bottom baseline comes within one leading of its limit.
		/// Example: with leading 12, limit 700 and offset 0 the baseline must be below 688.
		/// </summary>
		private bool ColumnsAreBalanced_SingleColNoteFrames(IDTextFrame idCol)
		{
			object uAtBottom = null;
			double limit;
			double offset = 0;
			// Tests whether the note frame's left edge matches this column's left edge.
			bool isInThisColumn = MathUtilities.PrettyDarnClose(m_NoteFrame.IDGeometricBound(1), idCol.IDGeometricBound(1));
			bool colBalfrmIsHigherThanNotefrm = false;

			CancelUtilities.CheckCancel();

			if (IntroCompletelyFillsPage())
			{
				return true;
			}

			if (IntroFrame != null && !IntroFrameAtTop)
			{
				return true;
			}

			if (BodyFrames.All(b => b.Lines.Count == 0))
			{
				return true; // nothing to do.
			}


			if (m_ColumnBalanceFrame != null)
			{
				// True when the balance frame's top value is larger than the note frame's, that
				// is, lower on the page.
				colBalfrmIsHigherThanNotefrm = m_ColumnBalanceFrame.IDGeometricBound(0) > m_NoteFrame.IDGeometricBound(0);
			}

			// offset is still 0 here.
			if (m_ColumnBalanceFrame != null && colBalfrmIsHigherThanNotefrm &&
				MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(idCol.Lines.IDLast()),
					LastPossibleAnchorBaselineAboveLocation(m_NoteFrame.IDGeometricBound(0) - offset, idCol),
						DocumentPreferences.BodyLeading * 0.1))
			{
				return true;
			}

			if (m_ColumnBalanceFrame != null)
			{
				if (colBalfrmIsHigherThanNotefrm && isInThisColumn)
				{
					limit = m_NoteFrame.IDGeometricBound(0);
					offset = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)[0];
				}
				else
				{
					limit = m_ColumnBalanceFrame.IDGeometricBound(0);
					offset = IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)[0];
				}
			}
			else
			{
				// Without a balance frame the limit is the higher of the note frame (if in this
				// column) and the footer.
				var irf = this.GetHighestOfNoteFrameOrFooterFrame(idCol);
				limit = IDO.GeometricBounds(irf)[0];
				offset = IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(irf).TextWrapOffset)[0];
			}

			DetermineColDepth(idCol, ref uAtBottom);
			return IDUtilities.GetAnchorBaseline(uAtBottom, true) > limit - offset - DocumentPreferences.BodyLeading;
		}


		/// <summary>
		/// Gap between the top of the highest bottom object and the last grid baseline above it, at
		/// least one leading. With no intro, a frame top of 36, leading 12 and a limit of 700:
		/// floor(664/12) is 55, the baseline is 696, and the gap of 4 is raised to 12.
		/// </summary>
		private double AvailableBlankSpace()
		{
			double limit = IDO.GeometricBounds(GetHighestOfNoteFrameOrFooterFrame(null))[0];
			double ab = limit - LastPossibleAnchorBaselineAboveLocation(limit, null);
			if (ab < DocumentPreferences.BodyLeading)
				ab = DocumentPreferences.BodyLeading;
			return ab;
		}

		/// <summary>
		/// A zero allowance becomes 1.5 leadings plus the descender height; ColumnsAreBalanced
		/// passes AvailableBlankSpace instead.
		/// </summary>
		private bool ColumnsAreBalanced_FullPageNoteFrames(double allowedBlankSpace = 0)
		{
			object col1Bottom = null;
			object col2Bottom = null;

			if (allowedBlankSpace == 0)
				allowedBlankSpace = DocumentPreferences.BodyLeading * 1.5 + DocumentPreferences.DescenderHeight;
			CancelUtilities.CheckCancel();

			if (IntroCompletelyFillsPage())
			{
				return true;
			}

			if (IntroFrame != null && !IntroFrameAtTop)
			{
				return true;
			}

			if (BodyFrames.All(b => b.IDContents().Trim() == ""))
			{
				return true; // nothing to do.
			}

			object footer = HighestObjectAtBalancedPageBottom();
			DetermineColDepths(ref col1Bottom, ref col2Bottom);
			// One column: balanced when a balance frame exists, the text ends near the bottom
			// object, or the next threaded frame starts with a paragraph set to start other than
			// anywhere.
			if (DocumentPreferences.NumberOfColumns == 1)
			{
				if (m_ColumnBalanceFrame != null || MathUtilities.DoubleEquals(IDUtilities.GetAnchorBaseline(col1Bottom),
					IDO.GeometricBounds(footer)[0] -
					    IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(footer).TextWrapOffset)[0],
						allowedBlankSpace))
				{
					return true;
				}

				if (BodyFrames.Count == 1)
				{
					IDTextFrame nextTxtFrame = BodyFrames.First().IDNextTextFrame();
					if (nextTxtFrame != null && nextTxtFrame.Paragraphs.Count > 0 &&
						nextTxtFrame.Paragraphs.IDFirst().StartParagraph !=
						InDesign.idStartParagraph.idAnywhere)
						return true;
				}

			}
			else
			{
				// Two columns: the lower bottom may exceed the other by at most 0.9 leading, or by
				// one leading over the group's baseline (with the true argument) when the other
				// bottom is a group. The lower bottom must then be near the page bottom object.
				double gb1guess1 = IDUtilities.GetAnchorBaseline(col1Bottom, false);
				double gb2guess1 = IDUtilities.GetAnchorBaseline(col2Bottom, false);
				double gbguess1;
				if (gb1guess1 > gb2guess1)
				{
					if (col2Bottom is InDesign.Group)
					{
						if (gb1guess1 > IDUtilities.GetAnchorBaseline(col2Bottom, true) + DocumentPreferences.BodyLeading)
						{
							return false;
						}
					}
					else if (gb1guess1 > gb2guess1 + DocumentPreferences.BodyLeading * 0.9)
					{
						return false;
					}

					gbguess1 = gb1guess1;
				}
				else
				{
					if (col1Bottom is InDesign.Group)
					{
						if (gb2guess1 > IDUtilities.GetAnchorBaseline(col1Bottom, true) + DocumentPreferences.BodyLeading)
						{
							return false;
						}
					}
					else if (gb2guess1 > gb1guess1 + DocumentPreferences.BodyLeading * 0.9)
					{
						return false;
					}

					gbguess1 = gb2guess1;
				}

				// With a balance frame, even bottoms are enough.
				if (m_ColumnBalanceFrame != null)
				{
					return true;
				}

				return MathUtilities.DoubleEquals(gbguess1, IDO.GeometricBounds(footer)[0] -
					IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(footer).TextWrapOffset)[0],
						allowedBlankSpace);
			}

			return false;
		}

		/// <summary>
		/// get the column balance frame if there is one, otherwise the note frame or footer frame, whichever is higher
		/// </summary>
		private IDTextFrame HighestObjectAtBalancedPageBottom()
		{
			return m_ColumnBalanceFrame ?? GetHighestOfNoteFrameOrFooterFrame(null);
		}

		/// <summary>
		/// True when the intro has no characters but is not empty by TextFrameIsEmpty, when there
		/// are no body frames, or when any body frame has no characters but is not empty by that
		/// test. Intro text makes it false.
		/// </summary>
		private bool PageIsEmptyExceptForTables()
		{
			if (IntroFrame != null)
			{
				if (IntroFrame.IDContents().Length > 0)
					return false;
				if (!IDUtilities.TextFrameIsEmpty(IntroFrame))
					return true;
			}

			if (bodyFrames.Count == 0)
				return true;
			return BodyFrames.Any(tf => tf.IDContents().Length == 0 && !IDUtilities.TextFrameIsEmpty(tf));
		}

		/// <summary>
		/// Computed once, after the note story has text; while it is still 0 the converted value is
		/// 0.
		/// </summary>
		private double DefaultNoteLeadingInRulerUnits
		{
			get
			{
				if (m_DefaultNotesLeadingInPoints == 0 && m_NoteFrame.ParentStory.Length > 0)
					m_DefaultNotesLeadingInPoints = IDUtilities.FrameDefaultLeadingInPoints(m_NoteFrame);
				return UnitUtilities.ConvertUnits(m_DefaultNotesLeadingInPoints, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, Document);
			}
		}

		/// <summary>
		/// Tunes the page so each note caller and its note share it. Removes the balance frame,
		/// returns early if notes already validate, fills the note frame, strips trailing notes
		/// until the last caller fits, then shrinks or expands paragraphs to push a caller off.
		/// Returns the final validation result.
		/// </summary>
		public bool AdjustPage(bool appendedParas, ref bool noteWasPushed, OperationOptions options, bool nestedCall = false)
		{
			bool appendedParasMustRemainWhole = false;
			bool balanceIssueArose = false;

			noteWasPushed = false; // We may create a blank page, but we shouldn't touch IntroWasPushed in that case.

			// All this stuff does is interfere with calculations.
			DeleteColBalanceFrame();

			// Column note frames get their inside and outside column margins again before any
			// measuring.
			if (PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences))
			{
				double[] gb = m_NoteFrame.IDGeometricBounds();
				GeometryUtilities.AdjustGbInsideColOutsideColNoteFrameMargins(page, gb, DocumentPreferences, m_NoteFrame);
				m_NoteFrame.GeometricBounds = gb;
			}

			// An empty note frame is shrunk to minimum height and moved to the bottom before
			// validating.
			if (m_NoteFrame.IDContents() == "")
			{
				SizeEmptyNoteFrame();
				PositionNoteFrameAtBottom();
			}

			CancelUtilities.CheckCancel();
			// Already valid without showing status: finish with error color cleared, gutter rule
			// and illustrations adjusted.
			if (ValidateNotes(true, false, options))
			{
				SetNoteFrameErrorStatus(false);
				AdjustNoteGutterRule();
				NudgeIllustrationsToBaseline(options);
				return true;
			}

			CancelUtilities.CheckCancel();
			// Fills the note frame with every referenced note and grows it to full height.
			FillAndSizeNoteFrame(false);

			CancelUtilities.CheckCancel();
			// No referenced notes: leave an empty frame at the bottom and skip the caller pushing.
			if (!m_NotesReferencedInBodyFrames.Any())
			{
				SizeEmptyNoteFrame();
				m_NoteFrame.ParentStory.Contents = "";
				PositionNoteFrameAtBottom();
				balanceIssueArose = true;
			}

			if (!balanceIssueArose)
			{
				m_NoteIdsInNoteFrame = GatherNoteIdsInNoteFrame(NoteFrame);

				CancelUtilities.CheckCancel();
				// Returns the note whose caller came back onto the page once later notes were
				// removed, or null.
				NoteInfo noteToPush = RemoveNotesFromNoteFrameUntilLastNotesCallerPulledOntoPage(options);

				CancelUtilities.CheckCancel();
				// With shrinking preferred, pulling callers back is tried before expanding.
				if (!options.DoNotShrink && PAGlobal.AppSettings.PreferShrinkFirst && noteToPush != null)
				{
					TryShrinkingToAdjustNotes(ref noteToPush, options);
				}

				CancelUtilities.CheckCancel();
				if (noteToPush != null)
				{
					// Expands paragraphs until that caller leaves the page; noteWasPushed is false
					// when nothing on the page changed.
					ExpandParasUntilCallerPushed(noteToPush.NoteText, appendedParas, ref appendedParasMustRemainWhole);
					noteWasPushed = !appendedParasMustRemainWhole;
				}

				CancelUtilities.CheckCancel();
				// Illustrations are skipped here. On failure either the page is reset and adjusted
				// once more with shrinking disabled, or all notes are placed again at full height.
				if (!ValidateNotes(true, false, options.SetDoNotValidateIllustrations(true)))
				{
					if (!options.DoNotShrink && PAGlobal.AppSettings.PreferShrinkFirst)
					{
						ResetPageToDefaults();
						AdjustPage(appendedParas, ref noteWasPushed, options.SetDoNotValidateIllustrations(true).SetDoNotShrink(true), true);
					}
					else
					{
						if (!PlaceNotes(false))
							return false;
						SetMaxNoteFrameHeight(null);
					}
				}
			}

			CancelUtilities.CheckCancel();
			bool ok;
			// Final validation shows status and checks illustrations; a nested call does not log
			// the failure twice.
			if (ValidateNotes(true, true, options))
			{
				ok = true;
				SetNoteFrameErrorStatus(false);
				CancelUtilities.CheckCancel();
			}
			else
			{
				ok = false;
				if (options.LogErrors && !nestedCall)
				{
					options.LogError(Document.Name, page, "Validate notes failed.", Localizer.Str("Validate notes failed."));
				}
			}

			AdjustNoteGutterRule();
			NudgeIllustrationsToBaseline(options);
			return ok;
		}

		/// <summary>
		/// The book id is the first five characters of the note id. The first call loads that book;
		/// a known id does nothing; an unknown id from an already loaded book throws; any other
		/// book is added.
		/// </summary>
		private void LoadExternalNotes(NoteInfo note)
		{
			string bookId = note.NoteID.Substring(0, 5);

			if (m_ExternalNotes == null)
			{
				m_ExternalNotes = GetExternalNotes(bookId, DGCols.DGPrimary);
			}
			else
			{
				if (m_ExternalNotes.ContainsKey(note.NoteID))
					return;

				if (m_ExternalNotes.Any(n => n.Key.Substring(0, 5) == bookId))
				{
					string errMsg = string.Format("This document contains an unknown note Id (\"{0}\"). You need to create this document again.", note.NoteID);
					string details = string.Format(Localizer.Str("This document contains an unknown note Id (\"{0}\"). You need to create this document again."), note.NoteID);
					throw new InvalidPADataException(errMsg, details);
				}

				m_ExternalNotes.AddRange(GetExternalNotes(bookId, DGCols.DGPrimary));
			}
		}

		public override bool PlaceNotes(bool resetValidationStatus)
		{
			if (resetValidationStatus)
				SetNoteFrameErrorStatus(false);

			// Page-level renumbering: footnotes and cross references are numbered together when
			// they share a sequence, otherwise each kind separately. The first and last notes'
			// books are loaded, so a page spanning two books gets both.
			if (DocumentPreferences.FNoteRenumberingOptions == NoteRenumberingOptions.Page && DocumentPreferences.XRefUseFNoteSequence)
			{
				var combined = GatherNotesOnPage("f", "x");
				if (combined.Any())
				{
					LoadExternalNotes(combined.First());
					LoadExternalNotes(combined.Last());
					if (!RenumberNotes("f", m_ExternalNotes, Project, combined, DocumentPreferences, "")) return false;
				}
			}
			else
			{
				if (DocumentPreferences.FNoteRenumberingOptions == NoteRenumberingOptions.Page)
				{
					var fNotes = GatherNotesOnPage("f");
					if (fNotes.Any())
					{
						LoadExternalNotes(fNotes.First());
						LoadExternalNotes(fNotes.Last());
						if (!RenumberNotes("f", m_ExternalNotes, Project, fNotes, DocumentPreferences, "")) return false;
					}
				}

				if (DocumentPreferences.XRefRenumberingOptions == NoteRenumberingOptions.Page)
				{
					var xNotes = GatherNotesOnPage("x");
					if (xNotes.Any())
					{
						LoadExternalNotes(xNotes.First());
						LoadExternalNotes(xNotes.Last());
						if (!RenumberNotes("x", m_ExternalNotes, Project, xNotes, DocumentPreferences, "")) return false;
					}
				}
			}

			// The list drives the note text and later pushing; an empty list clears the note
			// frame.
			m_NotesReferencedInBodyFrames = GatherNotesOnPage("f", "x");
			if (m_NotesReferencedInBodyFrames.Count == 0)
			{
				this.ResetNoteFrame();
			}
			else
			{
				var txt =
					CreateNotePlaceFile(m_NotesReferencedInBodyFrames, DocumentPreferences, DGCols.DGPrimary, ref m_ExternalNotes);
				// Cleared so the placed file replaces the old notes instead of adding to them.
				m_NoteFrame.ParentStory.Contents = "";

				try
				{
					// A COMException with ErrorCode 2 is swallowed; any other is rethrown. The
					// temporary file is deleted either way.
					IDUtilities.MyTextFramePlace(m_NoteFrame, txt);
					if (DocumentPreferences.IsCJKJob)
					{
						var colWidth = DocumentPreferences.NoteFrameStyle == NoteFrameStylesEnum.Nf1ColPageWide
							? DocumentPreferences.UsablePageWidth
							: DocumentPreferences.DefaultColWidth;

						// CJK column width is floored to a whole number of note font sizes: width
						// 200 with size 9 gives 22 × 9 = 198.
						var newColWidth = MathUtilities.PrettyDarnCloseFloor(colWidth / DocumentPreferences.DefaultNoteFontSize) * DocumentPreferences.DefaultNoteFontSize;
						m_NoteFrame.TextFramePreferences.TextColumnFixedWidth = newColWidth;
					}
					else
					{
						IDBreakLineUtilities.FixPotentialNoBreakProblemInNoteFrame(Project, m_NoteFrame,
							this.DefaultNoteLeadingInRulerUnits, this.Document);
					}
				}
				catch (COMException comException)
				{
					if (comException.ErrorCode != 2)
					{
						throw;
					}
				}
				finally
				{
					File.Delete(txt);
				}
			}

			// Changed note text can move the column text, so gutter rules are recalculated.
			needToRecalculateGutterRule = true;
			return true;
		}

		/// <summary>
		/// Empties the note frame, shrinks it to minimum height and removes the error color.
		/// </summary>
		private void ResetNoteFrame()
		{
			m_NoteFrame.ParentStory.Contents = "";
			SizeEmptyNoteFrame();
			SetNoteFrameErrorStatus(false);
		}

		/// <summary>
		/// Keeps the bottom and sets the top to the minimum frame height above it, with zero insets
		/// and zero wrap for bounding-box wrap.
		/// </summary>
		private void SizeEmptyNoteFrame()
		{
			double[] gb = m_NoteFrame.IDGeometricBounds();

			if (DocumentPreferences.IsCJKJob)
			{
				m_NoteFrame.ParentStory.StoryPreferences.IDSetFrameType(1417176692);
			}

			if (IDUtilities.MyGetTextWrapType(m_NoteFrame) == IDUtilities.MyTextWrapTypes("idBoundingBoxTextWrap"))
				m_NoteFrame.TextWrapPreferences.TextWrapOffset = new object[] { "0", "0", "0", "0" };

			m_NoteFrame.TextFramePreferences.InsetSpacing = new object[] { "0", "0", "0", "0" };
			gb[0] = gb[2] - IDUtilities.MinimumFrameHeightInRulerUnits(page);

			GeometryUtilities.AdjustGbLeftRightNoteFrameMargins(page, gb, DocumentPreferences, m_NoteFrame);
			m_NoteFrame.GeometricBounds = gb;
		}

		/// <summary>
		/// Moves the frame so its bottom is at CalculateNoteFrameBottom, keeping its height or the
		/// minimum height if larger.
		/// </summary>
		private void PositionNoteFrameAtBottom()
		{
			double[] gb = m_NoteFrame.IDGeometricBounds();

			// The 0.000000000001 is to avoid a InDesign problem for note frames with only one line but that have
			// auto-grow turned off. There is a validation check for this part also.
			double height = gb[2] - gb[0] + 0.000000000001;

			gb[2] = CalculateNoteFrameBottom();
			height = Math.Max(IDUtilities.MinimumFrameHeightInRulerUnits(page), height);
			gb[0] = gb[2] - height;

			GeometryUtilities.AdjustGbLeftRightNoteFrameMargins(page, gb, DocumentPreferences, m_NoteFrame);
			m_NoteFrame.GeometricBounds = gb;
		}

		private double CalculateNoteFrameBottom()
		{
			bool overlayingFooter;
			// The note frame may overlay the footer only when the footer is empty and the page
			// uses special first-page page numbers: the first page, or one whose intro starts the
			// thread at the top.
			if (DocumentPreferences.FooterNotEmpty)
				overlayingFooter = false;
			else if (page.Id == paDocument.IDDoc.Pages.IDFirst().Id && paDocument.Preferences.NeedSpecialFirstPageFooterPageNumbers)
				overlayingFooter = true;
			else if (IntroFrame != null && DocumentPreferences.NeedSpecialFirstPageFooterPageNumbers)
				overlayingFooter = IntroFrameFirstAtTop;
			else
				overlayingFooter = false;

			// An empty story puts the bottom one minimum height below the body frame bottom;
			// otherwise it is the body bottom, or just above the footer when overlaying it.
			if (string.IsNullOrWhiteSpace(m_NoteFrame.ParentStory.IDContents()))
				return paDocument.Preferences.BodyFrameBottom + IDUtilities.MinimumFrameHeightInRulerUnits(page);
			else if (!overlayingFooter)
				return paDocument.Preferences.BodyFrameBottom;
			else if (PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences))
				return LastPossibleAnchorBaselineAboveLocation(
						this.footerFrame.IDGeometricBound(0) - IDUtilities.MyTextWrapOffset(footerFrame.TextWrapPreferences.TextWrapOffset)[0], null);
			else
				return footerFrame.IDGeometricBound(0) - IDUtilities.MyTextWrapOffset(footerFrame.TextWrapPreferences.TextWrapOffset)[0];
		}

		/// <summary>
		/// Grid mode (no intro or one body frame, no column given): top 36, leading 12, location
		/// 100 gives floor(64/12) = 5 and 96. Line mode steps from the last baseline: from 60 it
		/// goes to 72, 84, 96 and stops because 108 would reach 100. A column with no lines returns
		/// 0.
		/// </summary>
		private double LastPossibleAnchorBaselineAboveLocation(double location, IDTextFrame col = null)
		{
			double ret = 0;

			if (IntroFrame == null || BodyFrames.Count == 1)
			{
				if (col == null)
				{
					col = BodyFrames[0];
					double[] gb = col.IDGeometricBounds();
					int nLinesEnd = Convert.ToInt32(Math.Floor((location - gb[0]) / DocumentPreferences.BodyLeading));
					ret = gb[0] + nLinesEnd * DocumentPreferences.BodyLeading;
					return ret;
				}
			}

			if (col == null)
			{
				// Uses the first body frame unless column note frames are used and the note frame
				// is in it, in which case the second frame is used.
				for (int i = 0; i <= 1; i++)
				{
					col = BodyFrames[i];
					if (!PAUtilities.NoteFrameIsNotPageWide(DocumentPreferences) || !SingleColNoteframeIsInThisCol(col))
						break;
				}
			}

			if (col.Lines.Count > 0)
			{
				ret = IDUtilities.GetAnchorBaseline(col.Lines.IDLast());

				while (true)
				{
					if (ret + DocumentPreferences.BodyLeading >= location)
						break;
					ret += DocumentPreferences.BodyLeading;
				}
			}

			return ret;
		}

		/// <summary>
		/// noResize keeps the current frame size before placing; a failed PlaceNotes leaves the
		/// height unchanged.
		/// </summary>
		private void FillAndSizeNoteFrame(bool noResize = false)
		{
			if (!noResize)
			{
				SizeEmptyNoteFrame();
			}

			if (!PlaceNotes(false))
				return;
			SetMaxNoteFrameHeight(null);
		}

		/// <summary>
		/// Sets yellow for an error, or the object style's fill otherwise, writing the color only
		/// when it differs.
		/// </summary>
		private void SetNoteFrameErrorStatus(bool showError)
		{
			if (showError)
			{
				if (m_NoteFrame.IDFillColorName() != colorYellow.Name)
					m_NoteFrame.FillColor = colorYellow;
			}
			else
			{
				if (m_NoteFrame.IDFillColorName() != m_NoteFrame.AppliedObjectStyle.IDFillColorName())
					m_NoteFrame.FillColor = m_NoteFrame.AppliedObjectStyle.FillColor;
			}
		}


		/// <summary>
		/// With showStatus the note frame is colored to match the result.
		/// </summary>
		private bool DoValidateNotes(bool showStatus, OperationOptions options)
		{
			var isValid = ValidateNotesLocal(showStatus, options);
			if (showStatus)
				SetNoteFrameErrorStatus(!isValid);
			return isValid;
		}

		/// <summary>
		/// Temporarily turns off the wraps of the note, intro, balance and under-intro frames and
		/// strips illustration styles so nothing pushes the notes. It then stretches the note frame
		/// to full body height, fits it, sets it at the bottom, and restores wraps as bounding-box
		/// wraps and styles before moving illustrations above the notes.
		/// </summary>
		public override void SetMaxNoteFrameHeight(IDTextFrame noteFrame = null)
		{
			InDesign.Group picGrp;
			object introWrapOffset = null;
			object cbWrapOffset = null;
			object bodyUnderIntroOffset = null;
			// Sized one larger than images; only indexes 0 to Count-1 are used.
			IllustrationObjectStyle[] savedStyle = new IllustrationObjectStyle[images.Count + 1];
			IDUtilities.MySetTextWrapType(m_NoteFrame, "idNone");

			// Restore the option for text wrapping after we finish. Needed to keep note fitting clean in this method.
			if (IntroFrame != null)
			{
				// The note frame is brought in front only when an intro frame exists.
				m_NoteFrame.BringToFront();
				introWrapOffset = IDUtilities.MyTextWrapOffset(IntroFrame.TextWrapPreferences.TextWrapOffset);
				IDUtilities.MySetTextWrapType(IntroFrame, "idNone");
			}

			if (m_ColumnBalanceFrame != null)
			{
				cbWrapOffset = IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset);
				IDUtilities.MySetTextWrapType(m_ColumnBalanceFrame, "idNone");
			}

			if (m_BodyUnderIntro != null)
			{
				bodyUnderIntroOffset = IDUtilities.MyTextWrapOffset(m_BodyUnderIntro.TextWrapPreferences.TextWrapOffset);
				IDUtilities.MySetTextWrapType(m_BodyUnderIntro, "idNone");
			}

			for (int i = 0; i <= images.Count - 1; i++)
			{
				picGrp = (InDesign.Group)(IDO.Parent(IDO.Parent(images[i])));
				savedStyle[i] = RemoveObjectStylesFromIllustration(picGrp);
			}

			if (DocumentPreferences.IsCJKJob)
			{
				var newTop = MathUtilities.ModulusFit(
					m_NoteFrame.IDGeometricBound(2) + DocumentPreferences.NoteLeading - DocumentPreferences.DefaultNoteFontSize,
					DocumentPreferences.BodyFrameTop, DocumentPreferences.NoteLeading, 1e-10);
				m_NoteFrame.GeometricBounds = new object[]{newTop, m_NoteFrame.IDGeometricBound(1), 
					m_NoteFrame.IDGeometricBound(2), m_NoteFrame.IDGeometricBound(3)};
			}
			else
			{
				// The frame spans from the body top to the note bottom so that all note text can
				// flow before fitting.
				m_NoteFrame.GeometricBounds = new object[]{ DocumentPreferences.BodyFrameTop, m_NoteFrame.IDGeometricBounds()[1],
					CalculateNoteFrameBottom(), m_NoteFrame.IDGeometricBounds()[3]};
			}
			SetNoteFrameInsets();

			IDBreakLineUtilities.FixPotentialNoBreakProblemInNoteFrame(Project, m_NoteFrame,
				this.DefaultNoteLeadingInRulerUnits, this.Document);

			// The frame is put at the bottom before fitting, so FitNoteFrame moves only its top.
			PositionNoteFrameAtBottom();
			if (string.IsNullOrWhiteSpace(m_NoteFrame.ParentStory.IDContents()))
			{
				SizeEmptyNoteFrame();
			}
			else
			{
				IDUtilities.ApplyObjectStyleToObject(Document, m_NoteFrame, m_NoteFrame.AppliedObjectStyle, false, false);
				if (DocumentPreferences.IsCJKJob)
				{
					m_NoteFrame.ParentStory.StoryPreferences.IDSetFrameType(1179087984);
				}

				FitNoteFrame();
			}

			// Keeps the fitted frame's text area inside the body area.
			LimitFrameToPage(m_NoteFrame);
			// Restore 'wrap-related' properties to their original state.
			if (IntroFrame != null)
			{
				IDUtilities.MySetTextWrapType(IntroFrame, "idBoundingBoxTextWrap");
				IntroFrame.TextWrapPreferences.TextWrapOffset = introWrapOffset;
			}

			if (m_ColumnBalanceFrame != null)
			{
				IDUtilities.MySetTextWrapType(m_ColumnBalanceFrame, "idBoundingBoxTextWrap");
				m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = cbWrapOffset;
			}

			if (m_BodyUnderIntro != null)
			{
				IDUtilities.MySetTextWrapType(m_BodyUnderIntro, "idBoundingBoxTextWrap");
				m_BodyUnderIntro.TextWrapPreferences.TextWrapOffset = bodyUnderIntroOffset;
			}

			for (int i = 0; i <= images.Count - 1; i++)
			{
				picGrp = (InDesign.Group)(IDO.Parent(IDO.Parent(images[i])));
				ApplyObjectStylesForIllustration(picGrp, savedStyle[i]);
			}

			// The note frame's wrap type and offset are taken from the "NoteFrame" object style.
			IDUtilities.MySetTextWrapType(m_NoteFrame, IDUtilities.MyGetTextWrapType(Document.ObjectStyles.IDItem("NoteFrame")));
			m_NoteFrame.TextWrapPreferences.TextWrapOffset = Document.ObjectStyles.IDItem("NoteFrame").TextWrapPreferences.TextWrapOffset;

			// Illustrations are moved only after the note frame has its final top.
			AdjustIllustrationsAboveNotes(m_NoteFrame.IDGeometricBounds()[0]);

		}

		private void AdjustIllustrationsAboveNotes(double noteTop)
		{
			foreach (var im in images)
			{
				var grp = (InDesign.Group)IDO.Parent(IDO.Parent(im));
				// Groups reaching below the note frame's top, or styled to sit at the column
				// bottom, are moved above the notes.
				if ((grp.IDGeometricBounds())[2] > noteTop || grp.AppliedObjectStyle.Name == "ImageGroupAtBottomOfColumn")
				{
					AdjustIllustrationJustAboveNotes(grp);
				}
			}
		}

		private void AdjustIllustrationJustAboveNotes(InDesign.Group grp)
		{
			var picGb = grp.IDGeometricBounds();
			var noteGb = m_NoteFrame.IDGeometricBounds();
			var noteTop = noteGb[0];
			var bottomTarget = IllustrationLocationJustAboveNotes(grp, noteTop);
			// Already at the target within tolerance, so no move is made.
			if (MathUtilities.PrettyDarnClose(bottomTarget, picGb[2]))
				return;
			// Shifts both edges so the height is unchanged: bounds 500..620 with target 600 become
			// 480..600.
			picGb[0] += bottomTarget - picGb[2];
			picGb[2] = bottomTarget;

			// Move takes the horizontal coordinate first, then the vertical one.
			double[] wantsToMoveTo = new double[2];
			wantsToMoveTo[1] = picGb[0];
			wantsToMoveTo[0] = picGb[1];

			grp.Move(wantsToMoveTo, Type.Missing);
		}

		private bool IsIllustrationJustAboveNotes(InDesign.Group grp)
		{
			var picGb = grp.IDGeometricBounds();
			var noteGb = m_NoteFrame.IDGeometricBounds();
			var noteTop = noteGb[0];
			var bottomTarget = IllustrationLocationJustAboveNotes(grp, noteTop);
			return MathUtilities.PrettyDarnClose(bottomTarget, picGb[2]);
		}

		/// <summary>
		/// Bottom target for a group on the leading grid above bottom, less its bottom wrap. Top
		/// margin 36, leading 12, bottom 700 and wrap 6 give floor(658/12) = 54 lines and 36 + 648
		/// - 6 = 678; with the IllustrationBaseLine breaking change the wrap is 0, giving 55 lines
		/// and 696.
		/// </summary>
		private double IllustrationLocationJustAboveNotes(InDesign.Group group, double bottom)
		{
			var wrapOffset = IDUtilities.MyTextWrapOffset(group.TextWrapPreferences.TextWrapOffset)[2];
			if (DocumentPreferences.BreakingChangeValue(BreakingChangesEnum.IllustrationBaseLine))
				wrapOffset = 0;
			var adjustableTop = (double)this.page.MarginPreferences.IDTop();
			var linesThatFit = Math.Floor((bottom - wrapOffset - adjustableTop) / DocumentPreferences.BodyLeading);
			return this.page.MarginPreferences.IDTop() + linesThatFit * DocumentPreferences.BodyLeading - wrapOffset;
		}

		private List<NoteFrameNote> GatherNotesInNoteFrame(IDTextFrame tf)
		{
			// Markers are read from the note frame's story while the text ranges come from tf's
			// story.
			var txtMetadata =
				TextMetadataUtilities.ExtractTextMetadata(m_NoteFrame.ParentStory, "HiddenNote", breakingChanges);
			List<NoteFrameNote> notes = new List<NoteFrameNote>();
			for (int ccc = 0; ccc <= txtMetadata.Count - 1; ccc++)
			{
				NoteFrameNote nfn = new NoteFrameNote();
				var txtMd = txtMetadata[ccc];
				nfn.NoteID = txtMd.Data;
				InDesign.InsertionPoint ip2;
				// Each note runs from its marker to the next marker, or to the story end for the
				// last note.
				if (ccc == txtMetadata.Count - 1)
				{
					ip2 = tf.ParentStory.InsertionPoints.IDLast();
				}
				else
				{
					ip2 = txtMetadata[ccc + 1].StartOffset;
				}

				nfn.NoteText = tf.ParentStory.Texts.IDItemByRange(txtMetadata[ccc].StartOffset, ip2).First();
				notes.Add(nfn);
			}

			return notes;
		}

		private void SetNoteInArray(string noteid, string value, string[,] noteArray)
		{
			// An 11-character id keeps only its last five characters (Substring(6)).
			if (noteid.Length == 11)
			{
				noteid = noteid.Substring(6);
			}

			// Sets the value of the first row whose id matches; with no match the array is
			// unchanged.
			for (int i = noteArray.GetLowerBound(0); i <= noteArray.GetUpperBound(0); i++)
			{
				if (noteArray[i, 0] == noteid)
				{
					noteArray[i, 1] = value;
					return;
				}
			}
		}

		/// <summary>
		/// Expands page paragraphs one step at a time until the caller's text leaves the page. If
		/// expansion runs out first, the last paragraph is restored and a larger note frame wrap is
		/// tried. pageNeverChanged stays true only when nothing moved.
		/// </summary>
		private void ExpandParasUntilCallerPushed(TextMetadata textMetadata, bool onlyAppendedParas, ref bool pageNeverChanged)
		{
			PageParas pp = new PageParas(page, this.AdjustmentProps, onlyAppendedParas, this.DocumentPreferences, breakingChanges);
			pageNeverChanged = true;
			// No paragraphs on the page means nothing to expand.
			if (pp.ParasOnPage.Count == 0)
			{
				return;
			}

			while (true)
			{
				CancelUtilities.CheckCancel();

				if (!pp.Expand(false, 90, false))
					break;
				pageNeverChanged = false;
				// Success: the caller moved to another page, so only the unsuccessful changes are
				// undone.
				if (IDUtilities.MyParentPage(textMetadata.StartOffset).Id != page.Id)
				{
					pp.ResetUnsuccessfulToInitialValues();
					return; // Last call pushed our last line down!
				}
			}

			CancelUtilities.CheckCancel();
			pp.ParasOnPage.Last().ResetToInitialValues();
			if (this.TryEnlargingNoteFrameToPushCaller(textMetadata))
			{
				pageNeverChanged = false;
			}

			pp.ResetUnsuccessfulToInitialValues();
		}

		/// <summary>
		/// Raises the note frame's top wrap by one leading, up to twice (offset 0 with leading 12
		/// gives 12, then 24), until the caller leaves the page. If it never leaves, the original
		/// offset is restored; a caller with no parent page counts as pushed and keeps the larger
		/// wrap.
		/// </summary>
		private bool TryEnlargingNoteFrameToPushCaller(TextMetadata textMetadata)
		{
			double[] noteFrameInsets = null;
			bool gotPushed = false;
			double min = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)[0];
			for (int i = 1; i <= 2; i++)
			{
				noteFrameInsets = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset);
				noteFrameInsets[0] = noteFrameInsets[0] + DocumentPreferences.BodyLeading;
				m_NoteFrame.TextWrapPreferences.TextWrapOffset = noteFrameInsets;
				WaitForPageToSettle();
				var p = IDUtilities.MyParentPage(textMetadata.StartOffset);
				if (p == null)
					return true;
				if (p.Id != page.Id)
				{
					gotPushed = true;
					break;
				}
			}

			if (!gotPushed)
			{
				noteFrameInsets[0] = min;
				m_NoteFrame.TextWrapPreferences.TextWrapOffset = noteFrameInsets;
			}

			return gotPushed;
		}

		/// <summary>
		/// False when the frame overflows; otherwise compares the line count with the count the
		/// height allows. Two columns, height 100, note leading 10 and a rule give 10 × 2 + 1 = 21,
		/// and 20 or 21 lines pass. One column subtracts the rule style's spacing and leading first
		/// and needs an exact match.
		/// </summary>
		private bool NoteFrameFitIsOK()
		{
			int nLines;

			bool ret = false;

			if (m_NoteFrame.Overflows)
				return false;
			var textRule = DocumentPreferences.NoteRule ? 1 : 0;
			double frameH = m_NoteFrame.IDGeometricBound(2) - m_NoteFrame.IDGeometricBound(0) - m_NoteFrame.TextFramePreferences.IDInsetSpacing()[2];

			// A frame shorter than one note leading with a default leading near 0 (empty note
			// story) counts as fitting.
			if (frameH < DocumentPreferences.NoteLeading && MathUtilities.PrettyDarnClose(this.DefaultNoteLeadingInRulerUnits, 0))
				return true;

			if (m_NoteFrame.TextFramePreferences.TextColumnCount != 1)
			{
				nLines = Convert.ToInt32(Math.Floor(frameH / DocumentPreferences.NoteLeading) * (double)m_NoteFrame.TextFramePreferences.TextColumnCount + textRule);
				ret = m_NoteFrame.Lines.Count == nLines || m_NoteFrame.Lines.Count == nLines - 1;
			}
			else
			{
				InDesign.ParagraphStyle pStl = Document.ParagraphStyles.IDItem("note frame rule");
				double extra;
				if (textRule == 1)
				{
					extra = pStl.IDSpaceBefore() + pStl.IDSpaceAfter() + pStl.IDActualLeading();
				}
				else
				{
					extra = 0;
				}

				nLines = Convert.ToInt32(Math.Floor((frameH - extra) / DocumentPreferences.NoteLeading) + (double)textRule);
				ret = m_NoteFrame.Lines.Count == nLines;
			}

			return ret;

		}

		/// <summary>
		/// Fits the frame top to its content only when the line-count check fails.
		/// </summary>
		private void FitNoteFrame()
		{
			if (NoteFrameFitIsOK())
				return;

			IDUtilities.FitFrameTopToContent(m_NoteFrame, this.page, this.DocumentPreferences);
		}

		/// <summary>
		/// Bottom inset is the gap between the bottom margin line and the last grid baseline above
		/// it, except on the first page when it has an intro, where it is 0. Skipped for CJK jobs,
		/// frames whose style sets general options, or frames without lines.
		/// </summary>
		private void SetNoteFrameInsets()
		{
			double amtToPlusMinusOneLine = 0;

			if (DocumentPreferences.IsCJKJob)
				return;

			if (m_NoteFrame.AppliedObjectStyle.EnableTextFrameGeneralOptions)
				return;

			if (m_NoteFrame.Lines.Count == 0)
				return;

			// Vertical justification or an empty story gets zero insets.
			if (DocumentPreferences.VerticalJustify || String.IsNullOrWhiteSpace(m_NoteFrame.ParentStory.IDContents()))
			{
				m_NoteFrame.TextFramePreferences.InsetSpacing = new object[] { "0", "0", "0", "0" };
				return;
			}

			if (IntroFrame == null || page.Id != Document.Pages.IDFirst().Id)
			{
				double lastLineLoc = LastPossibleAnchorBaselineAboveLocation(page.IDBounds()[2] - page.MarginPreferences.IDBottom(), null);
				amtToPlusMinusOneLine = page.IDBounds()[2] - page.MarginPreferences.IDBottom() - lastLineLoc;
			}

			if (amtToPlusMinusOneLine < 0)
				amtToPlusMinusOneLine = 0;

			m_NoteFrame.TextFramePreferences.InsetSpacing = new object[] { 0, 0, amtToPlusMinusOneLine, 0 };

		}

		/// <summary>
		/// A caller in overflow (no parent frame) on the last page gets a new page threaded from
		/// the last body frame, so it has somewhere to land.
		/// </summary>
		private void AddAPageIfMissingCallerIsPastEndOfDoc(NoteInfo note, OperationOptions options)
		{
			if (IDUtilities.MyParentTextFrame(note.NoteText.StartOffset) == null
				&& 
				page.Id == Document.Pages.IDLast().Id)
			{
				parentBBDocument.AddPage(options, BodyFrames.Last(), null);
			}
		}

		/// <summary>
		/// True when the caller is not in overflow text and sits on this page.
		/// </summary>
		private bool NoteCallerOnPage(NoteInfo note)
		{
			var ip = note.NoteText.StartOffset;
			return !IDUtilities.InOverflow(ip) && IDUtilities.MyParentPage(ip).Id == page.Id;
		}

		/// <summary>
		/// Walks the referenced notes from last to first and stops at the first whose caller is
		/// already on the page. For each earlier off-page note found in the note frame, that note
		/// and every later one are removed, the frame is refitted, and the note is returned if its
		/// caller came back. Returns null otherwise.
		/// </summary>
		private NoteInfo RemoveNotesFromNoteFrameUntilLastNotesCallerPulledOntoPage(OperationOptions options)
		{
			foreach (NoteInfo note in ListUtilities.ListReverse(m_NotesReferencedInBodyFrames))
			{
				CancelUtilities.CheckCancel();
				WaitForPageToSettle();
				AddAPageIfMissingCallerIsPastEndOfDoc(note, options);
				if (NoteCallerOnPage(note))
					break;

				var foundCaller = m_NoteIdsInNoteFrame.FirstOrDefault(x => x.NoteID == note.NoteID);
				if (foundCaller != null)
				{
					RemoveNoteFromNoteFrame(foundCaller);
					if (m_NotesReferencedInBodyFrames.Count <= 1) // the list hasn't been rebuilt
						m_NoteFrame.ParentStory.Contents = "";

					// An emptied frame is reset to minimum height; otherwise it is fitted to its
					// content.
					if (string.IsNullOrWhiteSpace(m_NoteFrame.IDContents()))
					{
						m_NoteFrame.Contents = "";
						SizeEmptyNoteFrame();
					}
					else if (DocumentPreferences.NoteFrameStyle != NoteFrameStylesEnum.Nf2ColPageWide && !IDUtilities.CJKIdInstalled())
						this.m_NoteFrame.Fit(InDesign.idFitOptions.idFrameToContent);
					else
						FitNoteFrame();

					// After resizing, the frame goes back to the bottom and illustrations are
					// moved above it.
					PositionNoteFrameAtBottom();
					AdjustIllustrationsAboveNotes(m_NoteFrame.IDGeometricBounds()[0]);
					LimitFrameToPage(m_NoteFrame);
					WaitForPageToSettle();
					if (NoteCallerOnPage(note))
						return note;
				}
			}

			return null;
		}

		/// <summary>
		/// Places only the notes before the given one in reference order, so later notes go too:
		/// with a, b, c, d and note c, only a and b remain.
		/// </summary>
		private void RemoveNoteFromNoteFrame(NoteInfo note)
		{
			var notes = m_NotesReferencedInBodyFrames.TakeWhile(x => x.NoteID != note.NoteID).ToList();
			var txt = CreateNotePlaceFile(notes, DocumentPreferences, DGCols.DGPrimary, ref m_ExternalNotes);
			m_NoteFrame.ParentStory.Contents = "";
			try
			{
				IDUtilities.MyTextFramePlace(m_NoteFrame, txt);
			}
			catch (COMException comException)
			{
				if (comException.ErrorCode != 2)
				{
					throw;
				}
			}
			finally
			{
				File.Delete(txt);
			}

			IDBreakLineUtilities.FixPotentialNoBreakProblemInNoteFrame(Project, m_NoteFrame,
				this.DefaultNoteLeadingInRulerUnits, this.Document);
		}

		/// <summary>
		/// Shrinks page paragraphs until more notes are counted on the page than at the start.
		/// Returns true when a caller was pulled back; when shrinking runs out, returns true only
		/// if the count grew, marking the last paragraph as successful.
		/// </summary>
		private bool TryPullingACallerBack(ref PageParas pp)
		{
			SpannedPara parCol1Last = null;
			bool ret;
			if (pp.ParasOnPage.Count == 0)
			{
				// This call only succeeds if it pulls a caller off the page.
				return false;
			}

			List<NoteInfo> noteInf = GatherNotesOnPage("f", "x");
			// A first paragraph holding notes is skipped while shrinking.
			bool skip = this.ParaContainsNotes(this.BodyFrames[0].Paragraphs.IDFirst());
			// The first paragraph's first line in another frame means it spans from the previous
			// page, so changes to it are tracked.
			if (IDUtilities.MyParentTextFrame(this.BodyFrames[0].Paragraphs.IDFirst().Lines.IDFirst()).Id !=
				this.BodyFrames[0].Id)
			{
				parCol1Last = new SpannedPara(pp.ParasOnPage.First(), Document, breakingChanges, DocumentPreferences, false);
			}

			do
			{
				if (!pp.Shrink(skip, false, false))
				{
					ret = noteInf.Count < GatherNotesOnPage("f", "x").Count;
					if (!ret)
						return ret;

					pp.ParasOnPage.Last().SuccessHappened = true;
					return ret;
				}

				if (parCol1Last != null && !skip && parCol1Last.PrevPgColHasChanged())
				{
					parCol1Last.ResetToInitialValues();
					skip = true;
				}

				// If the last paragraph changed identity, unsuccessful changes are undone and the
				// paragraph list is rebuilt.
				if (pp.LastParaIsDiff())
				{
					pp.ResetUnsuccessfulToInitialValues();
					pp = new PageParas(page, this.AdjustmentProps, false, DocumentPreferences, breakingChanges);
				}

			} while (noteInf.Count >= GatherNotesOnPage("f", "x").Count);
			
			ret = true;
			
			return ret;
		}

		/// <summary>
		/// Empty paragraphs hold no note markers; the page settles before the markers are read.
		/// </summary>
		private bool ParaContainsNotes(InDesign.Paragraph p)
		{
			if (p.IDContents().Length == 0)
				return false;

			this.WaitForPageToSettle();
			return TextMetadataUtilities.ExtractTextMetadata(p, "HiddenNote", breakingChanges)
				.Any();
		}

		/// <summary>
		/// Repeats refilling the note frame, pulling a caller back and stripping trailing notes
		/// while a note remains to push and the previous pull succeeded. A final successful pull
		/// keeps the successful changes; otherwise all changes are undone.
		/// </summary>
		private void TryShrinkingToAdjustNotes(ref NoteInfo noteToPush, OperationOptions options)
		{
			PageParas pp = new PageParas(page, this.AdjustmentProps, false, DocumentPreferences, breakingChanges);
			bool gotpushed = true;
			while (noteToPush != null & gotpushed)
			{
				FillAndSizeNoteFrame(true);
				m_NoteIdsInNoteFrame = GatherNoteIdsInNoteFrame(NoteFrame);
				gotpushed = TryPullingACallerBack(ref pp);
				noteToPush = RemoveNotesFromNoteFrameUntilLastNotesCallerPulledOntoPage(options);
			}

			if (gotpushed)
			{
				pp.ResetUnsuccessfulToInitialValues();
			}
			else
			{
				pp.ResetToInitialValues();
			}
		}

		/// <summary>
		/// Clamps the frame's text area (bounds less insets) into the body area: too tall fills it
		/// exactly, above the top moves down, below the bottom moves up. Body 36..700 with a text
		/// area 20..120 becomes 36..136. Skipped for CJK jobs and when the note frame is empty.
		/// </summary>
		private void LimitFrameToPage(IDTextFrame tf)
		{
			if (DocumentPreferences.IsCJKJob)
				return;

			if (m_NoteFrame.IDContents().Length == 0)
				return;

			double[] noteFrameGb = tf.IDGeometricBounds();
			double noteTop = 0;
			double noteBottom = 0;

			if (tf.TextFramePreferences.InsetSpacing is Array)
			{
				noteTop = tf.TextFramePreferences.IDInsetSpacing()[0];
				noteBottom = tf.TextFramePreferences.IDInsetSpacing()[2];
				noteFrameGb[0] += noteTop;
				noteFrameGb[2] -= noteBottom;
			}

			var pgBodyTop = DocumentPreferences.BodyFrameTop;
			var pgBodyBottom = DocumentPreferences.BodyFrameBottom;

			// A tiny tolerance in ruler units keeps rounding noise from triggering a move.
			double fudgeFactor = UnitUtilities.ConvertUnits(0.00001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, Document);

			if (noteFrameGb[2] - noteFrameGb[0] > pgBodyBottom - pgBodyTop)
			{
				noteFrameGb[0] = pgBodyTop;
				noteFrameGb[2] = pgBodyBottom;
			}
			else if (noteFrameGb[0] < pgBodyTop && !MathUtilities.DoubleEquals(noteFrameGb[0], pgBodyTop, fudgeFactor))
			{
				noteFrameGb[2] = noteFrameGb[2] + (pgBodyTop - noteFrameGb[0]);
				noteFrameGb[0] = pgBodyTop;
			}
			else if (noteFrameGb[2] > pgBodyBottom && !MathUtilities.DoubleEquals(noteFrameGb[2], pgBodyBottom, fudgeFactor))
			{
				noteFrameGb[0] = noteFrameGb[0] - (noteFrameGb[2] - pgBodyBottom);
				noteFrameGb[2] = pgBodyBottom;
			}
			else
			{
				return;
			}

			noteFrameGb[0] = noteFrameGb[0] - noteTop;
			noteFrameGb[2] = noteFrameGb[2] + noteBottom;

			tf.GeometricBounds = noteFrameGb;
		}

		/// <summary>
		/// Only for two-column note frames with the note gutter rule option. Old "notegutter" lines
		/// are deleted from the highest index down so indexes stay valid, then a 0.5-weight
		/// vertical line is added between the note columns if the frame has text.
		/// </summary>
		public override void AdjustNoteGutterRule()
		{
			if (m_NoteFrame.TextFramePreferences.TextColumnCount != 2 || !DocumentPreferences.NoteGutterRule)
				return;

			InDesign.GraphicLine lin;
			double[] gb;
			double[] noteFrameGb;
			double pos;
			for (int gc = page.GraphicLines.Count; gc >= 1; gc--)
			{
				lin = page.GraphicLines.IDItem(gc);
				if (lin.Label == "notegutter")
				{
					lin.Delete();
				}
			}

			if (m_NoteFrame.IDContents() == "")
				return;

			InDesign.GraphicLine ret = page.GraphicLines.Add(Type.Missing, InDesign.idLocationOptions.idUnknown, Type.Missing);
			ret.Label = "notegutter";
			ret.StrokeWeight = 0.5;
			gb = ret.IDGeometricBounds();
			noteFrameGb = m_NoteFrame.IDGeometricBounds();
			gb[0] = noteFrameGb[0];
			gb[2] = noteFrameGb[2];

			// Left-hand pages measure from the right margin value, others from the left.
			if (page.Side == InDesign.idPageSideOptions.idLeftHand)
			{
				pos = page.MarginPreferences.IDRight();
			}
			else
			{
				pos = page.MarginPreferences.IDLeft();
			}

			// The line's x is the margin value plus half the note frame's width, with top and
			// bottom matching the frame.
			gb[1] = pos + (noteFrameGb[3] - noteFrameGb[1]) / 2;
			gb[3] = gb[1];
			ret.GeometricBounds = gb;
		}

		/// <summary>
		/// Logs a wrong-column note frame and returns false so ValidateNotes can stop.
		/// </summary>
		private bool ValidateSingleColNoteFramePosition(OperationOptions options)
		{
			bool isInCorrectColumn = SingleColNoteframeIsInThisCol(m_NoteFrame);
			if (!isInCorrectColumn)
			{
				LogError("The note frame on this page is in the wrong column. This can happen if pages have been added or removed. You can fix this by clicking 'Adj Page'",
					Localizer.Str("The note frame on this page is in the wrong column. This can happen if pages have been added or removed. You can fix this by clicking 'Adj Page'"), Localizer.Str("Publishing Assistant"), options);
			}

			return isInCorrectColumn;
		}

		/// <summary>
		/// Computes the left edge a column note frame would get from the given frame and compares
		/// it with that frame's left edge.
		/// </summary>
		private bool SingleColNoteframeIsInThisCol(IDTextFrame col)
		{
			double[] gb = new double[4];
			GeometryUtilities.AdjustGbInsideColOutsideColNoteFrameMargins(page, gb, DocumentPreferences, col);
			return MathUtilities.PrettyDarnClose(gb[1], col.IDGeometricBound(1));
		}
	}
}
