/*
 * Implements the click handlers behind the form's page, header, notes, validation, metadata and
 * text-adjust commands, each turning the shift, control and alt states into flags on an
 * OperationOptions object before acting on the active InDesign document. Many handlers share one
 * path: return null when InDesign is not running, throw InvalidPADataException when no document is
 * open, resolve the active PADocument and PABook through ActiveCacheUtilities, record usage, then
 * hand the selected page to a PADocument method. The header-update and validate-all handlers can
 * walk on through the book's documents one at a time via CloseCurrentAndOpenNextDocInBook. The
 * text-adjust handlers share KeepSelectionValidatePage, which re-validates the current page after
 * an adjustment while restoring the user's selection. Results are the page or document worked on,
 * a list of file paths, or null.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using InDesign;
using PublishingAssistant.Utilities;
using System.Net.NetworkInformation;
using NetLoc;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PtxUtils;

// ReSharper disable LocalizableElement

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Form providing a window to start every function of Publishing Assistant.
	/// </summary>
	public partial class PublishingAssistantForm : Form
	{
		/// <summary>
		/// ClickAdjustSelected
		/// </summary>
		/// <returns></returns>
		public static object ClickAdjustSelected(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			// Control starts by resetting the pages (ResetPagesFirst) and shift forbids shrinking
			// (DoNotShrink); headers are always handled and the work is limited to the one
			// selected page.
			options.ResetPagesFirst = controlKey;
			options.DoNotShrink = shiftKey;
			options.HandleHeaders = true;
			options.OnePageOnly = true; // Added 27-Nov-2023 Issue #1081
			options.InAdjust = true; // Issue 1384

			bool alt = altKey;

			DebugUtilities.LogKeys("ClickAdjustSelected", options.DoNotShrink, options.ResetPagesFirst, alt);

			// Returning null here, before any document is touched, means no page was adjusted.
			if (!IDUtilities.IsIDAppRunning()) return null;
			InDesign.Page selectedPage = null;
			// With no document open the else branch throws instead of returning, so the caller
			// gets an InvalidPADataException carrying both the English and the localized message.
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				// When the active document cannot be resolved, selectedPage stays null and null is
				// returned without any adjustment.
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "AdjustPage");
					selectedPage = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
					doc.DebugSave();
					if (selectedPage != null)
					{
						// Alt moves on to the next page only when DoAdjustNotes reports success
						// and the page is not the last; pages are compared by Id against IDLast,
						// and the "body" frame on the new active page is then selected if one is
						// found.
						if (doc.DoAdjustNotes(selectedPage, options) 
							&& alt
							&& selectedPage.Id != doc.IDDoc.Pages.IDLast().Id)
						{
							IDUtilities.MySetActivePage(doc.IDDoc.Pages.IDNext(selectedPage));
							IDUtilities.GetFrameByLabel("body", PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage, true)?.Select();
						}

						// If the book's automatic pagination is off, it is switched back on after
						// the page work, behind a two-step progress bar set to step 1; the book
						// name is shown without its ".indb" suffix.
						if (!book.AutomaticPagination) // Issue 1098:  If user has paginated, then turn it back on now.
						{
							PAGlobal.ProgressForm.ProgressSetMax(2, book.Name().EnsureNotEndsWith(".indb", StringComparison.Ordinal) + ": Repaginating! Please wait...",
								book.Name().EnsureNotEndsWith(".indb", StringComparison.Ordinal) + ": " + "Repaginating! Please wait...".Localize());
							PAGlobal.ProgressForm.ProgressSetValue(1, true);
							book.AutomaticPagination = true;
						}
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to adjust a page.", "You must have an InDesign document open in order to adjust a page.".Localize());
			}

			// Returns the adjusted page, or null when no page was selected or the document could
			// not be resolved.
			return selectedPage;
		}

		/// <summary>
		/// ClickRebuildGutterRuleSelected - Function to rebuild the gutter rule for selected page.
		/// </summary>
		/// <returns></returns>
		static private object ClickRebuildGutterRuleSelected(OperationOptions options)
		{
			// Only the selected page is processed, and null is returned even after a successful
			// rebuild.
			options.OnePageOnly = true;
			DebugUtilities.LogKeys("ClickRebuildGutterRuleSelected", false, false, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "RebuildRulePage");
					var selectedPage = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
					if (selectedPage != null)
					{
						doc.DoRebuildGutterRules(selectedPage, options);
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to rebuild the gutter rules.", "You must have an InDesign document open in order to rebuild the gutter rules.".Localize());
			}
			return null;
		}

		/// <summary>
		/// ClickImportIllustrations
		/// </summary>
		/// <returns></returns>
		static private object ClickImportIllustrations(OperationOptions options)
		{
			DebugUtilities.LogKeys("ClickImportIllustrations", false, false, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					// Diglot jobs are rejected with an exception before usage is recorded, so no
					// PlaceIllustrations usage is logged for them.
					if (doc.Preferences.Diglot)
					{
						throw new InvalidPADataException("Publishing Assistant can not import illustrations into a diglot job.", "Publishing Assistant can not import illustrations into a diglot job.".Localize());
					}

					UsageUtilities.TrackProjectUsage(doc.Preferences, "PlaceIllustrations");
					var selectedPage = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
					if (selectedPage != null)
					{
						doc.InsertIllustrations(selectedPage, options);
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to import illustrations.", "You must have an InDesign document open in order to import illustrations.".Localize());
			}
			return null;
		}

		/// <summary>
		/// Place library items and notes on the selected page, or on the whole document.
		/// </summary>
		/// <returns></returns>
		public static object ClickPlaceNotes(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			// Alt widens placement from the selected page to the whole document, shift clears the
			// all flag and control sets the keyword flag passed to
			// PlaceLibraryItemsAndNotesOnPages.
			options.OnePageOnly = !altKey;
			var all = !shiftKey;
			var WithKeyword = controlKey;

			// LogKeys receives the raw key states back: !all equals shift, WithKeyword equals
			// control and !OnePageOnly equals alt.
			DebugUtilities.LogKeys("ClickPlaceNotes", !all, WithKeyword, !options.OnePageOnly);

			if (!IDUtilities.IsIDAppRunning()) return null;
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "PlaceNotes");
					var selectedPage = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
					doc.DebugSave();
					if (selectedPage != null)
					{
						// Shift and control together form a separate command: only NoteFrameResize
						// runs on the selected page, and the page is returned without placing
						// anything or showing progress.
						if (shiftKey && controlKey)
						{
							doc.NoteFrameResize(selectedPage);
							return selectedPage;
						}

						// The progress form is reinitialized and shown just for the placement call
						// and closed straight after it.
						ProgressForm.Reinitialize();
						PAGlobal.ProgressForm.Show();

						doc.PlaceLibraryItemsAndNotesOnPages(selectedPage, all, WithKeyword, options);
					
						PAGlobal.ProgressForm.Close();
					
						// The return value matches the scope of the run: the page for a one-page
						// run, the whole InDesign document when alt was held.
						return options.OnePageOnly ? (System.Object)selectedPage : (System.Object)doc.IDDoc;
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to place notes.", "You must have an InDesign document open in order to place notes.".Localize());
			}

			return null;
		}


		/// <summary>
		/// AdvancedEditDocumentMetadata
		/// </summary>
		/// <returns></returns>
		public static object AdvancedEditDocumentMetadata()
		{
			// Works on InDesign's ActiveDocument directly rather than going through
			// ValidateAndGetActiveDocumentLocation, and records no usage.
			DebugUtilities.LogKeys("EditDocXmpData", false, false, false);
			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				var doc = PAGlobal.IDApp.ActiveDocument;
				if (doc != null)
				{
					using (var dlg = new AdvancedEditDocumentMetadataForm(doc))
						FormUtilities.PAShowDialog(dlg);
					// After the dialog closes, the metadata is checked for changes by the
					// document's full path, and the cached ActiveDocument is then set to null.
					DocumentMetadata.CheckForChangedMetadata(doc.FullName, true);
					ActiveCacheUtilities.ActiveDocument = null;
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to edit the metadata.", "You must have an InDesign document open in order to edit the metadata.".Localize());
			}

			return null;
		}

		/// <summary>
		/// HighlightViolations
		/// </summary>
		/// <returns></returns>
		public static object HighlightViolations()
		{
			DebugUtilities.LogKeys("HighlightViolations", false, false, false);
			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				var doc = PAGlobal.IDApp.ActiveDocument;
				if (doc != null)
				{
					// Six text highlight preferences are switched on; this method never switches
					// any of them off, so running it again changes nothing.
					doc.TextPreferences.HighlightCustomSpacing = true;
					doc.TextPreferences.HighlightHjViolations = true;
					doc.TextPreferences.HighlightKeeps = true;
					doc.TextPreferences.HighlightKinsoku = true;
					doc.TextPreferences.HighlightSubstitutedFonts = true;
					doc.TextPreferences.HighlightSubstitutedGlyphs = true;
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to highlight the violations.", "You must have an InDesign document open in order to highlight the violations.".Localize());
			}
			return null;
		}

		/// <summary>
		/// Display a form that allows the user to edit the metadata of a PA synchronized InDesign document.
		/// </summary>
		/// <returns></returns>
		public static object UserEditDocumentMetadata()
		{
			// Developers skip the warning; anyone else must press OK, or null is returned before
			// logging or touching the document.
			if (!PADeveloper.IsDeveloper && System.Windows.Forms.DialogResult.OK != UI.TestableMessageBox(@"WARNING! Editing the metadata of a document can seriously damage the document. Please do not continue unless you understand the consequences.", @"WARNING! Editing the metadata of a document can seriously damage the document. Please do not continue unless you understand the consequences.".Localize(), "Edit Metadata".Localize(), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation))
				return null;

			DebugUtilities.LogKeys("EditDocumentMetadata", false, false, false);
			if (!IDUtilities.IsIDAppRunning())
				return null;

			ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book);
			// Both a book and a document are required; when either is missing the user gets a
			// message box rather than the exception the other handlers throw.
			if (book == null || doc == null)
			{
				UI.TestableMessageBox(@"You must have a document open in InDesign before you can edit the metadata.", @"You must have a document open in InDesign before you can edit the metadata.".Localize(), "Edit Metadata".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return null;
			}

			UsageUtilities.TrackProjectUsage(doc.Preferences, "EditDocumentMetadata");
			using (var dlg = new UserEditDocMetadataForm(doc, book)) // 7.0# R2 1191
			{
				// After the modal dialog, InDesign is checked again, the dialog's own change check
				// runs while it is still undisposed, and the active-document cache is set to null
				// before disposal.
				FormUtilities.PAShowDialog(dlg);
				IDUtilities.WarnIfIDAppNotRunning();
				dlg.CheckForChangedMetadata();
				ActiveCacheUtilities.ActiveDocument = null; // Issue 1373
			}
			return null;
		}


		/// <summary>
		/// ProduceAugmentedRealityJSON
		/// </summary>
		/// <returns></returns>
		public static object ProduceAugmentedRealityJSON()
		{
			// All the work is delegated to a new AugmentedReality instance; nothing is checked
			// here and null is always returned.
			var ar = new AugmentedReality();
			ar.ProduceAugmentedRealityJSON();
			return null;
		}

		#region User Selections
		#region Document Menu Selections
		/// <summary>
		/// Create and open the document for the next book of the project after the active document.
		/// </summary>
		public object ClickNextBook(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			// An instance method because AddDocsToJob is given this form; shift is forwarded to
			// AddDocsToJob as its all flag.
			var all = shiftKey;
			DebugUtilities.LogKeys("ClickNextBook", all, false, false);

			if (!IDUtilities.IsIDAppRunning()) return null;
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job job))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "NextDocument");
					if (job != null)
					{
						// The current book is converted to its canon number, and NextSelected's
						// result is compared with it; an equal number is taken to mean no later
						// book exists, and the warning is shown instead.
						var curBook = SIL.Scripture.Canon.BookIdToNumber(doc.BookId);
						var nextBook = job.ScrText.Settings.BooksPresentSet.NextSelected(curBook);

						if (nextBook == curBook)
						{
							UI.TestableMessageBox(@"The last book in this project is already open. There is no ""next"" book for creating.",
								@"The last book in this project is already open. There is no ""next"" book for creating.".Localize(),
								@"Publishing Assistant".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Warning);
							return null;
						}

						// A BookSet running from nextBook to nextBook holds that single book.
						var bookSelect = new SIL.Scripture.BookSet(nextBook, nextBook);
						job.AddDocsToJob(bookSelect, this, all, false, false);

						// The location is resolved again after the new document is added, and the
						// returned IDDoc comes from this second lookup rather than the original
						// doc.
						ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book, out job);
						return doc.IDDoc;
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to create the next book.", "You must have an InDesign document open in order to create the next book.".Localize());
			}

			return null;
		}


		/// <summary>
		/// ClickUpdateHeader
		/// </summary>
		/// <returns></returns>
		static public object ClickUpdateHeader(OperationOptions options)
		{
			InDesign.Page selectedPage = null;
			// The header update is limited to the selected page, which is also the return value.
			options.OnePageOnly = true;
			DebugUtilities.LogKeys("ClickUpdateHeader", false, false, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "UpdateHeaderPage");
					selectedPage = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
					if (selectedPage != null)
					{
						doc.DoUpdateHeaders(selectedPage, true, options);
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to update the header.", "You must have an InDesign document open in order to update the header.".Localize());
			}
			return selectedPage;
		}

		/// <summary>
		/// ClickUpdateHeaderAll
		/// </summary>
		/// <returns></returns>
		public static object ClickUpdateHeaderAll(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			var modifiedList = new List<string>();
			// Alt turns this into a multi-document run; OnePageOnly is cleared so DoUpdateHeaders
			// is not limited to a single page.
			options.ContinueToNextBook = altKey;
			options.OnePageOnly = false;

			DebugUtilities.LogKeys("ClickUpdateHeaderAll", false, false, options.ContinueToNextBook);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "UpdateHeaderPages");
					// One pass per document: update headers, record the file path, check for
					// cancellation, then, only with alt held, close this document and open the
					// next in the book. The loop ends when DoUpdateHeaders returns false, when alt
					// was not held, or when no next document opens.
					for (;;)
					{
						var page = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
						if (page != null)
						{
							if (!doc.DoUpdateHeaders(page, true, options))
								break;
							IDUtilities.MySetActivePage(page);
							// Paths are added only after DoUpdateHeaders succeeds, so a document
							// with no selected page or a failed update is not listed.
							modifiedList.Add(doc.FilePath);
						}
						CancelUtilities.CheckCancel();
						if (!options.ContinueToNextBook)
							break;
						// The ref call works on a copy, so doc takes the next document only when
						// CloseCurrentAndOpenNextDocInBook reports success.
						var tempDoc = doc;
						if (!IDUtilities.CloseCurrentAndOpenNextDocInBook(ref tempDoc, ref book))
							break;
						doc = tempDoc;
					}
					// The list is returned even when empty; null comes back only when InDesign is
					// not running or the document could not be resolved.
					return modifiedList;
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to update the headers.", "You must have an InDesign document open in order to update the headers.".Localize());
			}
			return null;
		}

		
		/// <summary>
		/// ClickValidateAll
		/// </summary>
		/// <returns></returns>
		static private object ClickValidateAll(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			// Control turns column validation off, alt continues through the book's documents and
			// shift logs errors; nudging illustrations to the baseline follows the
			// AutoAdjustImages app setting.
			bool validateColumns = !controlKey;
			options.ContinueToNextBook = altKey;
			options.LogErrors = shiftKey;
			options.NudgeIllustrationsToBaseline = PAGlobal.AppSettings.AutoAdjustImages;

			DebugUtilities.LogKeys("ClickValidateAll", options.LogErrors, !validateColumns, options.ContinueToNextBook);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			// The global FixSwappedDiglotColumns flag is reset to false at the start of each run
			// that gets past the InDesign check, before any document is examined.
			PAGlobal.FixSwappedDiglotColumns = false;
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job job))
				{
					if (options.LogErrors)
					{
						// The logged error list is initialized once for the job before the loop,
						// not once per document.
						options.InitializeLoggedErrorList(job);
					}
					UsageUtilities.TrackProjectUsage(doc.Preferences, "ValidatePages");
					// Same loop shape as ClickUpdateHeaderAll, except nothing is collected and a
					// failed DoValidatePage ends the run.
					for (;;)
					{
						var page = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
						if (page != null)
						{
							if (!doc.DoValidatePage(page, validateColumns, options))
								break;
							IDUtilities.MySetActivePage(page);
						}
						CancelUtilities.CheckCancel();
						if (!options.ContinueToNextBook)
							break;
						var tempDoc = doc;
						if (!IDUtilities.CloseCurrentAndOpenNextDocInBook(ref tempDoc, ref book))
							break;
						doc = tempDoc;
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to validate pages.", "You must have an InDesign document open in order to validate pages.".Localize());
			}
			return null;
		}

		/// <summary>
		/// ClickValidateSelected
		/// </summary>
		/// <returns></returns>
		public static object ClickValidateSelected(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			bool validateColumns = !controlKey;
			bool alt = altKey;
			options.LogErrors = shiftKey;
			options.NudgeIllustrationsToBaseline = PAGlobal.AppSettings.AutoAdjustImages;

			DebugUtilities.LogKeys("ClickValidateSelected", options.LogErrors, !validateColumns, alt);

			if (!IDUtilities.IsIDAppRunning())
				return false;
			InDesign.Page selectedPage = null;
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job job))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "ValidatePage");
					// The page is fetched up front only when header or gutter-rule updating on
					// validation is enabled; otherwise selectedPage stays null and null is
					// returned even though validation ran.
					if (PAGlobal.AppSettings.UpdateHeaderOnValidate || PAGlobal.AppSettings.UpdateGutterRuleOnValidate)
					{
						selectedPage = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
						doc.DebugSave();
					}

					// OnePageOnly and NoChanges are forced on after the key flags are read, so
					// this single-page check runs with both set.
					options.OnePageOnly = true;
					options.NoChanges = true;
					if (options.LogErrors)
					{
						options.InitializeLoggedErrorList(job);
					}

					// Alt is passed as goToNextPageIfSuccessful; the boolean result of
					// ValidatePage is not used here.
					ValidatePage(doc, validateColumns, options, alt);
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to validate a page.", "You must have an InDesign document open in order to validate a page.".Localize());
			}

			return selectedPage;
		}
		/// <summary>
		/// Validates the page currently selected and returns the result, false when no page is
		/// selected; on success with goToNextPageIfSuccessful set and a page that is not the last
		/// (by Id), it makes the next page active and selects its "body" frame if one exists.
		/// </summary>
		static private bool ValidatePage(PADocument doc, bool validateColumns, OperationOptions options, bool goToNextPageIfSuccessful)
		{
			bool success = false;
			InDesign.Page selectedPage = (InDesign.Page)IDUtilities.GetSelectedPage(doc, true);
			if (selectedPage != null)
			{
				success = doc.DoValidatePage(selectedPage, validateColumns, options);
				if (success && goToNextPageIfSuccessful
							&& selectedPage.Id != doc.IDDoc.Pages.IDLast().Id)
				{
					IDUtilities.MySetActivePage(doc.IDDoc.Pages.IDNext(selectedPage));
					IDUtilities.GetFrameByLabel("body", PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage, true)?.Select();
				}
			}
			return success;
		}
		#endregion
		#region Adjust Text Menu Selections
		/// <summary>
		/// ClickColumnExpand
		/// </summary>
		/// <returns></returns>
		public static object ClickColumnExpand(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			// Shift (keep) skips the follow-up validation and control clears the all flag given to
			// AdjustText. success becomes true only inside the branch that assigns doc, so doc is
			// set whenever validation runs.
			PADocument doc = null;
			bool success = false;
			var keep = shiftKey;
			var all = !controlKey;

			DebugUtilities.LogKeys("ClickColumnExpand", keep, !all, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out _))
			{
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ExpandColumn");
				success = doc.AdjustText(AdjustTextTypes.ExpandCol, all);
			}
			if (success && !keep && PAGlobal.AppSettings.ValidateAfterShrinkExpand)
			{
				KeepSelectionValidatePage(doc, options);
			}
			return null;
		}

		/// <summary>
		/// Remembers the first selected object, validates the current page with column validation
		/// off and OnePageOnly set through SetOnePageOnly, then reselects that object with
		/// idReplaceWith. The validation result is returned, and ClickPageReset uses it to stop its
		/// loop.
		/// </summary>
		private static bool KeepSelectionValidatePage(PADocument doc, OperationOptions options)
		{
			object id = null;
			if (doc.IDDoc.IDSelection().Count > 0)
			{
				id = doc.IDDoc.IDSelection().IDFirst();
			}
			bool success = ValidatePage(doc, false, options.SetOnePageOnly(true), false);
			if (id != null)
			{
				doc.IDDoc.Select(id,
					InDesign.idSelectionOptions.idReplaceWith);
			}

			return success;
		}

		/// <summary>
		/// ClickColumnReset
		/// </summary>
		/// <returns></returns>
		public static object ClickColumnReset(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;
			bool success = false;
			var keep = shiftKey;
			// Unlike expand and shrink, control is not inverted here: a diglot job with control
			// held resets column heights (ResetColHeight), any other case uses ResetCol, and
			// AdjustText always receives true.
			var all = controlKey;

			DebugUtilities.LogKeys("ClickColumnReset", keep, all, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out _))
			{
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ResetColumn");
				var type = doc.Preferences.Diglot && all ? AdjustTextTypes.ResetColHeight : AdjustTextTypes.ResetCol;
				success = doc.AdjustText(type, true);
			}
			if (success && !keep && PAGlobal.AppSettings.ValidateAfterShrinkExpand)
			{
				KeepSelectionValidatePage(doc, options);
			}

			return null;
		}

		/// <summary>
		/// ClickColumnShrink
		/// </summary>
		/// <returns></returns>
		public static object ClickColumnShrink(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;
			bool success = false;
			var keep = shiftKey;
			// As in expand, control clears the all flag, and validation follows only on success,
			// without shift, and with ValidateAfterShrinkExpand enabled.
			var all = !controlKey;

			DebugUtilities.LogKeys("ClickColumnShrink", keep, !all, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out _))
			{
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ShrinkColumn");
				success = doc.AdjustText(AdjustTextTypes.ShrinkCol, all);
			}
			if (success && !keep && PAGlobal.AppSettings.ValidateAfterShrinkExpand)
			{
				KeepSelectionValidatePage(doc, options);
			}

			return null;
		}

		/// <summary>
		/// ClickParaExpand
		/// </summary>
		/// <returns></returns>
		public static object ClickParaExpand(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;
			bool success = false;
			var keep = shiftKey;

			DebugUtilities.LogKeys("ClickParaExpand", keep, false, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out _))
			{
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ExpandParagraph");
				// Paragraph expansion always passes true to AdjustText; control and alt have no
				// effect on this command.
				success = doc.AdjustText(AdjustTextTypes.ExpandPara, true);
			}
			if (success && !keep && PAGlobal.AppSettings.ValidateAfterShrinkExpand)
			{
				KeepSelectionValidatePage(doc, options);
			}

			return null;
		}

		/// <summary>
		/// ClickPageExpand
		/// </summary>
		/// <returns></returns>
		public static object ClickPageExpand(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;
			bool success = false;
			var keep = shiftKey;

			DebugUtilities.LogKeys("ClickPageExpand", keep, false, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out _))
			{
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ExpandPage");
				success = doc.AdjustText(AdjustTextTypes.ExpandPage, true);
			}
			// Validation here depends only on success and shift; the ValidateAfterShrinkExpand
			// setting is not consulted.
			if (success && !keep)
			{
				KeepSelectionValidatePage(doc, options);
			}

			return null;
		}

		/// <summary>
		/// ClickPageReset
		/// </summary>
		/// <returns></returns>
		public static object ClickPageReset(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			ProgressForm progressForm = ProgressForm.Reinitialize();
			var keep = shiftKey; // turn off validation
			var colHeight = controlKey;
			var some = altKey; // adjust until something can no longer be done

			DebugUtilities.LogKeys("ClickPageReset", keep, colHeight, some);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
			{
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ResetPage");
				var page = (InDesign.Page)IDUtilities.GetSelectedPage(doc, false);
				// firstPage is the starting page value, the base from which progress is counted.
				int firstPage = page.PageValue();
				// Progress is shown only when repeating across pages (alt) with validation turned
				// off (shift).
				if (some && keep)
				{
					progressForm.Show();
					// The maximum is the number of pages from the selected page to the end: with
					// 20 pages numbered from 1 and page 5 selected, 20 - (5 - 1) = 16. checked
					// makes an overflow throw instead of wrapping.
					progressForm.ProgressSetMax(checked((doc.IDDoc.Pages.Count - (page.PageValue() - doc.IDDoc.Pages.IDFirst().PageValue()))),
						doc.IDDoc.Name.EnsureNotEndsWith(".indd", StringComparison.Ordinal) + ": " + "Resetting pages",
						doc.IDDoc.Name.EnsureNotEndsWith(".indd", StringComparison.Ordinal) + ": " + "Resetting pages".Localize());
				}

				// A diglot job with control held uses ResetPageColsHeight; anything else uses
				// ResetPage.
				var type = doc.Preferences.Diglot && colHeight ? AdjustTextTypes.ResetPageColsHeight : AdjustTextTypes.ResetPage;
				// Each pass resets the current page and stops when AdjustText fails, when enabled
				// validation fails, after one page without alt, or at the last page; otherwise the
				// next page is made active and reset on the following pass.
				for (;;)
				{
					if (!doc.AdjustText(type, true))
						break;
					if (!keep && PAGlobal.AppSettings.ValidateAfterShrinkExpand && !KeepSelectionValidatePage(doc, options))
						break;
					if (!some)
						break;
					if (keep)
						progressForm.ProgressSetValue(checked(page.PageValue() - firstPage));
					CancelUtilities.CheckCancel();
					if (page.Id == doc.IDDoc.Pages.IDLast().Id)
						break;
					page = doc.IDDoc.Pages.IDNext(page);
					IDUtilities.MySetActivePage(page);
				}
			}
			
			// The progress form is closed whether or not any reset ran.
			progressForm?.Close();
			return null;
		}

		/// <summary>
		/// ClickPageShrink
		/// </summary>
		/// <returns></returns>
		public static object ClickPageShrink(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;
			bool success = false;
			var keep = shiftKey;

			DebugUtilities.LogKeys("ClickPageShrink", keep, false, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;

			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out _))
			{
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ShrinkPage");
				// Page shrinking always passes true to AdjustText, and validation follows only on
				// success, without shift, and with ValidateAfterShrinkExpand enabled.
				success = doc.AdjustText(AdjustTextTypes.ShrinkPage, true);
			}
			if (success && !keep && PAGlobal.AppSettings.ValidateAfterShrinkExpand)
			{
				KeepSelectionValidatePage(doc, options);
			}

			return null;
		}

		#endregion
		#endregion


	}
}
