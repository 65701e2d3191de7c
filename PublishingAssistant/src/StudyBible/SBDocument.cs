/*
 * Manages a study Bible or custom layout InDesign document, keeping two InDesign libraries in step
 * with the sidebars and illustrations in the document. One library holds available items and the
 * other holds used items. Setup collects manual insertion items from the first page's body story
 * and the notes import file, then builds library assets for them on temporary pages.
 * UpdateLibraries then matches used-library assets against groups and text frames in the document.
 * Page operations run from a start page through PerformPageFunction or AdjustPages, which rebuild
 * the shared ActiveSBPage for each page; the per-page lambdas act on that object. InDesign place
 * and delete events only set NeedLibraryUpdate, and the next library getter does the actual
 * update.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using InDesign;
using Newtonsoft.Json;
using NetLoc;
using PtxUtils;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.PAForms;
using PublishingAssistant.PALibraries;
using PublishingAssistant.PAStories;
using PublishingAssistant.Utilities;
using static PublishingAssistant.EventFilter;
using static PublishingAssistant.Utilities.NoteUtilities;
using static PublishingAssistant.Extensions.IDCollectionExtensions;
using static PublishingAssistant.Extensions.IDDocumentExtensions;
using static PublishingAssistant.Extensions.IDExtensionsForSBAssets;
using static PublishingAssistant.Extensions.IDGroupExtensions;
using static PublishingAssistant.Extensions.IDLibraryExtensions;
using static PublishingAssistant.Extensions.IDObjectExtensions;
using static PublishingAssistant.Extensions.IDPageExtensions;
using static PublishingAssistant.Utilities.CacheUtilities;
using static PublishingAssistant.Utilities.CancelUtilities;
using static PublishingAssistant.Utilities.ConditionalTextMetadataUtilities;
using static PublishingAssistant.Utilities.DebugUtilities;
using static PublishingAssistant.Utilities.FileUtilities;
using static PublishingAssistant.Utilities.IDUtilities;
using static PublishingAssistant.Utilities.LibraryUtilities;
using static PublishingAssistant.Utilities.MathUtilities;
using static PublishingAssistant.Utilities.PAUtilities;
using static PublishingAssistant.Utilities.ParseUtilities;
using static PublishingAssistant.Utilities.SBUtilities;
using static PublishingAssistant.Utilities.TaggedTextUtilities;
using static PublishingAssistant.Utilities.TextMetadataUtilities;
using static PublishingAssistant.Utilities.UnitUtilities;

namespace PublishingAssistant.StudyBible
{
	/// <summary>
	/// Specializes PADocument for the study Bible page type. Operations this layout does not use
	/// either throw or show a message.
	/// </summary>
	public class SBDocument : PADocument
	{
		/// <summary>
		/// Created lazily by ShowLibraryManager. Later calls show the same form again, and the
		/// finalizer closes it.
		/// </summary>
		private LibraryManagerForm libraryManagerForm;

		// Definitive Libraries
		protected Library availableItemsLibrary;
		/// <summary>
		/// Cached library handles filled by AvailableItemsLibrary and UsedItemsLibrary. They stay
		/// null until a library is found or created, and CloseLibrary is handed them by ref.
		/// </summary>
		protected Library usedItemsLibrary;
		// Known Library Names
		private const string availableItemsLibName = "Available Items Lib";
		/// <summary>
		/// These names are passed with the job and DocFileName to
		/// LibraryUtilities.FindOrCreateLibrary to locate this document's two libraries.
		/// </summary>
		private const string usedItemsLibName = "Used Items Lib";

		/// <summary>
		/// The page wrapper that the per-page lambdas operate on. PerformPageFunction, AdjustPages,
		/// DoSBAddPage and DoSbRefreshNoteFrameOnPage replace it as they move between pages, so it
		/// must be set before any lambda reads it.
		/// </summary>
		private SBPage ActiveSBPage { get; set; }

		/// <summary>
		/// Lazily loads the layout definition from StudyBibleLayout.xml in the job directory. If
		/// the user declines to supply a layout file it throws, so every caller can abort here.
		/// </summary>
		public SBPageDefinition SBPageDefinition
		{
			get
			{
				var path = Path.Combine(Job.JobDirectory, "StudyBibleLayout.xml");

				// When SBUtilities reports no usable layout file, the user is asked whether to
				// write one. isStudyBible is false only when the ppJobType spec ends with
				// "Extended", compared without regard to case.
				if (!SBUtilities.DeserializableFileExists(this.Job.JobDirectory))
				{
					var isStudyBible = !Job.JobSpecs.GetValue("ppJobType").EndsWith("Extended", StringComparison.InvariantCultureIgnoreCase);
					if (SBUtilities.PromptUserToOverwriteCustomLayoutFile(Job, isStudyBible) == false)
					{
						throw new InvalidPADataException(
							$"Publishing Assistant cannot use the open document without a custom layout specification.",
							Localizer.Str("Publishing Assistant cannot use the open document without a custom layout specification."));
					}
				}

				// Reloads when nothing is cached or the file's last write time differs from the
				// stored one. Editing the XML between calls therefore takes effect on the next
				// access, and DateTime.MinValue means never loaded.
				if (SBPageDefs == null || SBPageDefsFileDateTime == DateTime.MinValue || SBPageDefsFileDateTime != File.GetLastWriteTime(path))
				{
					SBPageDefs = PublishingAssistant.StudyBible.SBPageDefinition.InitializeFromFile(Job.JobDirectory);
					SBPageDefsFileDateTime = File.GetLastWriteTime(path);
				}

				return SBPageDefs;
			}
		}

		/// <summary>
		/// Backing cache for SBPageDefinition. SetupSBObjectStyles reads it directly, so the getter
		/// must have run before that call.
		/// </summary>
		private SBPageDefinition SBPageDefs { get; set; }

		/// <summary>
		/// Set only after the frame definitions pass validation in AdjustPages. Nothing in this
		/// class clears it, so validation runs once per instance.
		/// </summary>
		private bool AlreadyValidated { get; set; }

		/// <summary>
		/// Cache of the notes import file, keyed by document name, note type and note id. An empty
		/// dictionary counts as not loaded, so GetExternalNotes reads the file again.
		/// </summary>
		private Dictionary<string, string> ExternalNotes { get; set; }

		public override PageTypeClass PageType
		{
			get
			{
				return PageTypeClass.StudyBible;
			}
		}

		/// <summary>
		/// Last write time of the layout XML when it was last loaded. MinValue forces a load on
		/// first access.
		/// </summary>
		private DateTime SBPageDefsFileDateTime { get; set; } = DateTime.MinValue;

		protected SBDocument()
		{
		}

		/// <summary>
		/// Turns preflight off, then sets up the libraries when the document has text frames, a
		/// library is missing, and AreLibrariesEmpty does not report this document GUID. Event
		/// listeners are registered only on that path, after both libraries exist.
		/// </summary>
		public SBDocument(Document idDocValue, Job jobValue, BreakingChanges breakingChanges)
			: base(idDocValue, jobValue, breakingChanges)
		{
			if (idDocValue is not null)
			{
				if (idDocValue.PreflightOptions.PreflightOff == false)
				{
					idDocValue.PreflightOptions.PreflightOff = true;
				}

				if (idDocValue.TextFrames.Count > 0)
				{
					if (UsedItemsLibrary() is null || AvailableItemsLibrary() is null)
					{
						if (AreLibrariesEmpty(Preferences.DocumentGuid) == false)
						{
							SetupManualItemsLibrary(new OperationOptions());
							// Setup can still leave a library missing. In that case
							// LibrariesAreEmpty is called for this GUID and the constructor
							// returns without registering listeners.
							if (UsedItemsLibrary() is null || AvailableItemsLibrary() is null)
							{
								LibrariesAreEmpty(Preferences.DocumentGuid);
								return;
							}
							// Only afterPlace and afterDelete listeners are registered here.
							// SBDocEventHandler also recognizes afterMove cases.
							SetupEventListener(idDocValue, "afterPlace", SBDocEventHandler);
							SetupEventListener(idDocValue, "afterDelete", SBDocEventHandler);
						}
					}
				}
			}
		}

		/// <summary>
		/// Delegates to DoSBMoveNote, which asks the user to pick the new location interactively.
		/// </summary>
		public override void MoveNote(IDTextFrame tf, InsertionPoint idSel, OperationOptions options)
		{
			DoSBMoveNote(tf, idSel, options);
		}

		/// <summary>
		/// Places nothing. It only tells the user that illustrations come from libraries in this
		/// layout.
		/// </summary>
		public override void InsertIllustrations(Page startPage, OperationOptions options)
		{
			UI.TestableMessageBox("Publishing Assistant 5.0 (and later) uses libraries to place illustrations into custom layouts.",
				Localizer.Str("Publishing Assistant 5.0 (and later) uses libraries to place illustrations into custom layouts."),
				Localizer.Str("Publishing Assistant"),
				MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		public override bool Append(string docNameValue, OperationOptions options)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// The frame must be on a page. The SBPage wrapper is built with default options, while the
		/// threading call receives the caller's options.
		/// </summary>
		public override void ThreadNoteFrames(IDTextFrame tf, ThreadingActionType threadingAction, OperationOptions options)
		{
			var page = tf.ParentPage;
			if (page is null)
			{
				throw new InvalidPADataException(@"It appears that this frame is not on a page so it cannot be threaded.",
					Localizer.Str("It appears that this frame is not on a page so it cannot be threaded."));
			}
			var sbPage = SBPage.Create(this, page, false, false, new OperationOptions());
			switch (threadingAction)
			{
				case ThreadingActionType.Thread:
					sbPage.ThreadNoteFrames(tf, options);
					break;
				case ThreadingActionType.Unthread:
					sbPage.UnthreadNoteFrames(tf, options);
					break;
				default:
					// Only Thread and Unthread are handled; any other enum value throws.
					throw new ArgumentOutOfRangeException(nameof(threadingAction), threadingAction, null);
			}
		}

		/// <summary>
		/// Takes one of three paths. A selected note frame on startPage is refreshed alone. A
		/// selected sidebar on the pasteboard with identifying text is refreshed against the active
		/// page. Otherwise every page from startPage onward gets notes and library items placed,
		/// and is validated when validate is true.
		/// </summary>
		public override void PlaceLibraryItemsAndNotesOnPages(Page startPage, bool validate, bool bothLanguages, OperationOptions options)
		{
			ProgressFormSetMax(5, $@"{DocFileName}: Updating libraries",
				$@"{DocFileName}: {Localizer.Str("Updating libraries")}");
			ProgressFormSetValue(1);
			UpdateLibraries();
			// Returns null unless the selected note frame's parent page is startPage.
			var tf = GetSelectedNoteFrameOnPage(startPage);
			if (tf is not null)
			{
				DoSbRefreshNoteFrameOnPage(tf, true, false, true, options);
			}
			else
			{
				// Support the hidden option of refreshing a sidebar on the pasteboard if one is selected.
				tf = GetSelectedNoteFrame(this, true);
				if (tf is not null && tf.MyParentPage() is null && GetSideBarIdentifyingText(tf) != "")
				{
					DoSbRefreshNoteFrameOnPage(tf, true, true, true, options);
				}
				else
				{
					// Each page callback passes options.SetOnePageOnly(true), so the nested
					// PerformPageFunction calls handle just that page while this outer walk
					// advances. The caller's OnePageOnly value becomes resetValidationStatus.
					PerformPageFunction(startPage, options, null, null, false, false, page =>
					{
						PlaceLibraryItemsAndNotesOnPage(page, options.OnePageOnly, options.SetOnePageOnly(true));
						if (validate)
						{
							DoSBValidateAllFrames(page, true, options.SetOnePageOnly(true));
						}
						return true;
					});
				}
			}
		}

		/// <summary>
		/// Validates every frame, not just notes, starting at startPage.
		/// </summary>
		public override bool ValidatePages(Page startPage, bool validateColumns, OperationOptions options)
		{
			return DoSBValidateAllFrames(startPage, false, options);
		}

		/// <summary>
		/// Always throws, because this layout has no gutter rules to rebuild.
		/// </summary>
		public override bool RebuildGutterRules(Page startPage, OperationOptions options)
		{
			throw new InvalidPADataException("Study Bibles and custom layout documents do not have gutter rules.",
				Localizer.Str("Study Bibles and custom layout documents do not have gutter rules."));
		}

		/// <summary>
		/// Returns both libraries in one call. Each getter may first run UpdateLibraries if an
		/// event flagged a change.
		/// </summary>
		public (Library available, Library used) Libraries(bool createIfDoesNotExist = false)
		{
			return (AvailableItemsLibrary(createIfDoesNotExist), UsedItemsLibrary(createIfDoesNotExist));
		}

		/// <summary>
		/// Set by SBDocEventHandler and consumed by the next call to either library getter.
		/// </summary>
		private bool NeedLibraryUpdate { get; set; }
		/// <summary>
		/// Clearing the flag before UpdateLibraries matters because UpdateLibraries calls this
		/// getter again; without the reset it would recurse. A null lookup result is stored as
		/// null, so the next call searches again.
		/// </summary>
		public Library AvailableItemsLibrary(bool createIfDoesNotExist = false)
		{
			if (NeedLibraryUpdate)
			{
				// Reset first as an anti-loop measure
				NeedLibraryUpdate = false;
				UpdateLibraries();
			}
			return availableItemsLibrary ?? (availableItemsLibrary = FindOrCreateLibrary(availableItemsLibName, createIfDoesNotExist));
		}

		/// <summary>
		/// Same lazy lookup and deferred update as AvailableItemsLibrary, for the used items
		/// library.
		/// </summary>
		public Library UsedItemsLibrary(bool createIfDoesNotExist = false)
		{
			if (NeedLibraryUpdate)
			{
				// Reset first as an anti-loop measure
				NeedLibraryUpdate = false;
				UpdateLibraries();
			}
			return usedItemsLibrary ?? (usedItemsLibrary = FindOrCreateLibrary(usedItemsLibName, createIfDoesNotExist));
		}

		public override void SaveCaptionEdits()
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// Adds a page at the end. The halt flag from DoSBAddPage is not consulted here; when
		/// adjustAfterInsert is true, adjustment runs from the new page.
		/// </summary>
		public override void AddPage(bool adjustAfterInsert, OperationOptions options)
		{
			var pg = DoSBAddPage(out var haltAutoAdj, adjustAfterInsert, options);
			if (adjustAfterInsert)
			{
				AdjustPages(pg, options);
			}
		}

		/// <summary>
		/// Adjusts pages from startPage onward, adding pages while body text overflows the last
		/// page. It returns true only if every adjusted page succeeded and column balancing, when
		/// enabled, also succeeded.
		/// </summary>
		protected override bool AdjustPages(Page startPage, OperationOptions options)
		{
			// With library content in use, libraries are reconciled first so page adjustment sees
			// current asset statuses.
			if (options.UseLibraryContent)
			{
				UpdateLibraries();
			}
			// Clears adjust-cycle statuses so decisions from an earlier pass do not carry into
			// this one. The reset is repeated after the loop.
			ResetLibraryItemsAdjustCycleStatus();
			// Make sure that custom frame definitions are valid. If not, throw an exception to abort.
			if (AlreadyValidated == false)
			{
				// The page definition's validation gives its problems in the user's language only.
				var details = SBPageDefinition.ValidateFrameDefinitions(Preferences.PageWidth - Preferences.OutsideMargin - Preferences.InsideMargin,
					Preferences.BodyFrameBottom - Preferences.BodyFrameTop,
					IDUnitsToMeasuringUnits(IDDoc.ViewPreferences.HorizontalMeasurementUnits),
					IDUnitsToMeasuringUnits(IDDoc.ViewPreferences.VerticalMeasurementUnits));
				// The frame definitions are checked against the body area: page width minus
				// outside and inside margins, by body bottom minus body top. For example, a 150
				// wide page with margins of 15 and 20 leaves 115 for the frame widths.
				var msg = details;
				if (string.IsNullOrWhiteSpace(msg) == false)
				{
					var errorString = $@"There were errors in the custom page layout definition: {msg}";
					var localizedString = Localizer.Str("There were errors in the custom page layout definition:") + "\r\n" + details;
					throw new InvalidPADataException(errorString, localizedString);
				}
				AlreadyValidated = true;
			}

			// pg tracks the page being adjusted, and after the loop it is the page reported in the
			// column-balance error.
			Page pg = startPage;
			// We only care about column balance failures if it was on when this call was made.
			var columnsBalanceSuccessful = !PAGlobal.AppSettings.AutoColumnBalance;
			bool success;
			while (true)
			{
				// Each iteration rebuilds ActiveSBPage for pg and clears ProgressCancel before
				// adjusting.
				ActiveSBPage = SBPage.Create(this, pg, false, false, options);
				ProgressCancel = false;
				ProgressFormSetMax(-1, $@"{DocFileName}: Adjusting note frames",
					$@"{DocFileName}: {Localizer.Str("Adjusting note frames")}");
				ProgressFormSetValue(-1);
				if (options.ResetPagesFirst)
				{
					ActiveSBPage.ResetPageToDefaults(options);
				}

				// External notes come from the cached import file and are loaded on first use.
				success = ActiveSBPage.AdjustPage(GetExternalNotes(), ref columnsBalanceSuccessful, options);
				CheckCancel();
				if (success)
				{
					// Position anchored objects (there may be marginal verses in the document)
					MarginAnchoredObjects.AnchorMarginalVersesForPage(
						ActiveSBPage.BodyFrames,
						IDDoc,
						Preferences,
						ScrText.Settings,
						PageTypeClass.StudyBible,
						ActiveSBPage.Page,
						this.SBPageDefinition
					);
				}
				// Headers are updated only for pages that adjusted successfully.
				if (success && options.HandleHeaders)
				{
					ActiveSBPage.UpdateSBHeader(options);
				}

				// After adjusting, empty pages that follow the active page are removed so
				// pulled-back text leaves no blank trailing pages.
				DeleteEmptyPagesFromEnd();
				CheckCancel();

				// && binds tighter than ||. The loop stops for one-page runs, for a failure when
				// ContinueAfterErrors is false, or when nothing overflows and this is the last
				// page.
				if (options.OnePageOnly || ((success && columnsBalanceSuccessful) == false && options.ContinueAfterErrors == false) ||
					ActiveSBPage.BodyFrameOverflows() == false && pg.Id == IDDoc.Pages.IDLast().Id)
				{
					break;
				}

				// Overflow on the last page creates a new page. DoSBAddPage may prompt for library
				// items and can halt the loop through cancelLoop.
				if (pg.Id != IDDoc.Pages.IDLast().Id)
				{
					pg = IDDoc.Pages.IDNext(pg); // next page
				}
				else
				{
					pg = DoSBAddPage(out var cancelLoop, false, options); // new page
					if (cancelLoop)
					{
						break;
					}
				}

				CheckCancel();
				MySetActivePage(pg);
				CheckCancel();
			}

			CheckCancel();
			// A single error is logged after the loop, against the last page reached, when
			// balancing was requested and failed on any page.
			if (PAGlobal.AppSettings.AutoColumnBalance && !columnsBalanceSuccessful)
			{
				LogError(@"Failed to balance columns in body frame.", Localizer.Str("Failed to balance columns in body frame."),
					Localizer.Str("Publishing Assistant"), pg, options);
			}
			ResetLibraryItemsAdjustCycleStatus();
			return success && columnsBalanceSuccessful;
		}

		/// <summary>
		/// Runs only when the active page is not last and its body does not overflow. It deletes
		/// the page right after the active page repeatedly until a non-empty one appears. For
		/// example, with active page 5 of 8, pages 6 and 7 empty and 8 filled, pages 6 and 7 are
		/// deleted.
		/// </summary>
		private void DeleteEmptyPagesFromEnd()
		{
			if (ActiveSBPage.Page.Id != IDDoc.Pages.IDLast().Id && !ActiveSBPage.BodyFrameOverflows())
			{
				while (ActiveSBPage.Page.Id != IDDoc.Pages.IDLast().Id)
				{
					var lastPage = IDDoc.Pages.IDNext(ActiveSBPage.Page);
					var pg = SBPage.Create(this, lastPage, false, false, new OperationOptions());
					CheckCancel();
					if (pg.PageIsEmpty() == false)
					{
						break;
					}
					// After a deletion, the next IDNext call returns the page that followed the
					// deleted one.
					lastPage.Delete();
				}
			}
		}

		/// <summary>
		/// Builds a new document in order. Libraries are emptied, then preferences, styles, object
		/// styles and masters are set. Body text is placed on page 1, header and footer frames are
		/// added to every page, the libraries are rebuilt from the placed text, and page 1 is
		/// populated.
		/// </summary>
		protected override void Create(string docName, OperationOptions options)
		{
			DocCanonName = docName;
			CheckCancel();
			ProgressFormSetMax(3, $@"{DocFileName}: Initializing",
				$@"{DocFileName}: {Localizer.Str("Initializing")}");
			var baseFileName = Path.Combine(Job.ImportDirectory, docName);
			// Empties the existing libraries before anything is placed, so assets from an earlier
			// build cannot match the new content.
			ResetLibraries();
			ProgressFormSetValue(1);
			CheckCancel();
			SetupDocumentPreferences(options);
			ProgressFormSetValue(2);
			CheckCancel();
			// Styles must be loaded before text is placed so the tagged text finds its styles.
			LoadAllStyles(baseFileName + "_styles.txt");
			IDDoc.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset;
			SetupObjectStyles();
			// Reading SBPageDefinition here loads the layout, or prompts or throws, before its
			// frame definitions are used for object styles.
			SetupSBObjectStyles(SBPageDefinition.FrameDefs);
			SetupMasterPages();
			ProgressFormSetValue(3);
			CheckCancel();
			// ActiveSBPage must point at page 1 before SetupCreatedPages, which uses it to create
			// text variable frames.
			ActiveSBPage = SBPage.Create(this, IDDoc.Pages.IDFirst(), false, false, options);
			var myBodyFrame = GetFrameByLabel("body", IDDoc.Pages.IDFirst(), false);
			var tfFileName = Path.Combine(Job.ImportDirectory, docName + ".txt");
			// The placed story is labeled with the document name and "_body".
			var idText = MyTextFramePlace(myBodyFrame, tfFileName);
			idText.Label = docName + "_body";

			SetupHiddenIntroFrame(ActiveSBPage.Page, tfFileName, Preferences, myBodyFrame.IDGeometricBounds());
			CreateHeaderFrame(IDDoc.Pages.IDFirst());
			CreateFooterFrame(IDDoc.Pages.IDFirst());
			CheckCancel();
			// Walks every page in the document from page 1, using the header import file.
			SetupCreatedPages(baseFileName + "_header.txt", options);
			ProgressFormSetMax(-1, $@"{DocFileName}: Setting Up InDesign Document Libraries",
				$@"{DocFileName}: {Localizer.Str("Setting Up InDesign Document Libraries")}");
			// Must follow text placement, because CreateManualInsertionItems reads the body story
			// on the first page.
			SetupManualItemsLibrary(options);
			ProgressFormSetMax(1, $@"{DocFileName}: Initializing first page",
				$@"{DocFileName}: {Localizer.Str("Initializing first page")}");
			// Insert items into the page as needed.
			PlaceLibraryItemsAndNotesOnPage(IDDoc.Pages.IDFirst(), true, options.SetOnePageOnly(false));
			// When marginal anchored verses are enabled, their styles are set up and the verses
			// are hidden in the document.
			if (Preferences.MarginalAnchoredVerses)
			{
				MarginAnchoredObjects.SetupAllAnchoredMarginalVersesStyles(Preferences, IDDoc);
				MarginAnchoredObjects.HideVersesInDocument(Preferences, this.IDDoc, PageTypeClass.StudyBible);
			}
		}

		/// <summary>
		/// Uses the library getters without creating anything, so only libraries that already exist
		/// are emptied.
		/// </summary>
		protected void ResetLibraries()
		{
			// Empty the available items library
			availableItemsLibrary = AvailableItemsLibrary();
			EmptyLibrary(availableItemsLibrary);
			// Empty the used items library. This will blow away user sidebars.
			usedItemsLibrary = UsedItemsLibrary();
			EmptyLibrary(usedItemsLibrary);
		}

		/// <summary>
		/// Adds to the available library only the manual insertion items that have no asset in
		/// either library, then reconciles both libraries.
		/// </summary>
		public void RefreshLibraries(OperationOptions options)
		{
			availableItemsLibrary = AvailableItemsLibrary();
			usedItemsLibrary = UsedItemsLibrary();

			// Start with all ManualInsertionItems for notes and illustrations. Subtract the ones that are already in the document's libraries.
			// What remains are available items to put into the library
			var miis = CreateManualInsertionItems();
			// Each item's value is used as an asset name for lookup, and items found in either
			// library are removed before population.
			foreach (var keyValuePair in miis.ToKvpList()) {
				if ((availableItemsLibrary?.AssetGet(keyValuePair.Value) is not null) ||
					usedItemsLibrary?.AssetGet(keyValuePair.Value) is not null) {
					// The Asset was already in one of our libraries! We do not need to put it back in either library
					miis.Remove(keyValuePair.Key);
				}
			}
			// PopulateAvailableItemsLibrary creates scratch pages, so it is skipped when nothing
			// remains to add.
			if (miis.Count > 0) {
				PopulateAvailableItemsLibrary(miis, options);
			}
			UpdateLibraries();
		}

		/// <summary>
		/// Creates any missing object style for each frame definition. An existing style with fewer
		/// than three columns has its column count and gutter brought in line with the definition;
		/// styles with three or more columns are left as they are.
		/// </summary>
		private void SetupSBObjectStyles(Dictionary<string, SBFrameProperties> frameDefs)
		{
			foreach (var sbFrameProperties in frameDefs.Values)
			{
				var styleObject = IDDoc.ObjectStyles.IDItemOrNull(sbFrameProperties.SbfName);
				if (styleObject is null)
				{
					CreateNewSBFrameObjectStyle(sbFrameProperties.SbfName, IDDoc, false, SBPageDefs.FrameDefs, Preferences);
				}
				else if (styleObject.TextFramePreferences.TextColumnCount < 3) // not Multi
				{
					// Records whether any field changed, because a changed style needs
					// EnableTextFrameGeneralOptions set again.
					var resetEnableTextFrameGeneralOptions = false;
					// Update only if it will make something this column count because the text frame may not be designated as multi-column in the InDesign user interface
					if (sbFrameProperties.SbfCols != styleObject.TextFramePreferences.TextColumnCount)
					{
						styleObject.TextFramePreferences.TextColumnCount = sbFrameProperties.SbfCols;
						resetEnableTextFrameGeneralOptions = true;
					}
					// Gutter is only meaningful for multi-column frames. The definition's gutter
					// string is converted using the document's horizontal units and page width.
					if (sbFrameProperties.SbfCols != 1)
					{
						var newGutter = ConvertStringValueToUnits(sbFrameProperties.Gutter,
							IDUnitsToMeasuringUnits(IDDoc.ViewPreferences.HorizontalMeasurementUnits), Convert.ToDouble(IDDoc.DocumentPreferences.PageWidth), MeasuringUnits.MuMillimeters);
						// The tolerance comparison avoids rewriting the style when the values
						// differ only by rounding.
						if (!PrettyDarnClose(newGutter, styleObject.TextFramePreferences.IDTextColumnGutter()))
						{
							styleObject.TextFramePreferences.TextColumnGutter = newGutter;
							resetEnableTextFrameGeneralOptions = true;
						}
					}
					if (resetEnableTextFrameGeneralOptions)
					{
						styleObject.EnableTextFrameGeneralOptions = true; // Changing any object style field requires that we do this to get it to stick.
					}
				}
			}
		}

		/// <summary>
		/// The listener key combines the document's full path with the event type, so each document
		/// and event pair gets its own key.
		/// </summary>
		protected void SetupEventListener(Document document, string eventType, EventCallback eventHandler)
		{
			//// More information from https://blogs.adobe.com/CCJSScripting/2013/05/indesign-cs6-object-model-id-event.html
			string key = CreateIdEventKey(document.FullName, eventType);
			PAGlobal.PAEventFilter.RegisterIdEventListener(document, key, eventType, eventHandler);
		}

		/// <summary>
		/// Does no library work during the InDesign event. Matching events only set
		/// NeedLibraryUpdate, and the next library getter performs the update.
		/// </summary>
		protected void SBDocEventHandler(IdEvent idev)
		{
			CatchEventExceptions(() =>
			{
				// Matches on "eventType|targetType". For example, "afterDelete|[object Link]" sets
				// the flag, while any unlisted pair does nothing.
				switch (idev.EventType + "|" + idev.TargetType)
				{
					case "afterPlace|[object Image]":
					case "afterPlace|[object Link]":
					case "afterDelete|[object Document]":
					case "afterDelete|[object Image]":
					case "afterDelete|[object Link]":
					case "afterMove|[object Image]":
					case "afterMove|[object Link]":
						NeedLibraryUpdate = true;
						break;
					default:
						break;
				}
			});
		}

		/// <summary>
		/// Looks the library up by name for this job and document file, and creates it only when
		/// createIfDoesNotExist is true.
		/// </summary>
		private Library FindOrCreateLibrary(string libraryName, bool createIfDoesNotExist)
		{
			return LibraryUtilities.FindOrCreateLibrary(libraryName, Job, DocFileName, createIfDoesNotExist, PAGlobal.IDApp);
		}

		/// <summary>
		/// Does nothing without job specs. With no manual insertion items, both libraries are
		/// closed. Otherwise both are created, filled from every collected item, closed again if
		/// the available library ends up with no assets, and reconciled.
		/// </summary>
		protected void SetupManualItemsLibrary(OperationOptions options)
		{
			if (Job.JobSpecs is null)
			{
				return;
			}
			// Reading the items uses the body story of page 1 and can throw if that page has no
			// body frame.
			var miis = CreateManualInsertionItems();
			if (miis.Count == 0)
			{
				availableItemsLibrary = AvailableItemsLibrary();
				CloseLibrary(ref availableItemsLibrary);
				usedItemsLibrary = UsedItemsLibrary();
				CloseLibrary(ref usedItemsLibrary);
				return;
			}
			// Both libraries are created if needed, and a null result throws before any population
			// begins.
			usedItemsLibrary = UsedItemsLibrary(true);
			availableItemsLibrary = AvailableItemsLibrary(true);

			if (usedItemsLibrary is null)
			{
				throw NoUsedItemsLibraryException();
			}

			if (availableItemsLibrary is null)
			{
				throw NoAvailableItemsLibraryException();
			}

			PopulateAvailableItemsLibrary(miis, options);

			// An available library with no assets after population means nothing could be turned
			// into an asset, so both libraries are closed.
			if (availableItemsLibrary.Assets.Count == 0)
			{
				CloseLibrary(ref availableItemsLibrary);
				CloseLibrary(ref usedItemsLibrary);
			}

			UpdateLibraries();
		}

		/// <summary>
		/// Builds a library asset for each sidebar or illustration item on a scratch page at the
		/// end of the document. The finally block deletes the scratch pages even if asset creation
		/// throws. Other item types are skipped.
		/// </summary>
		public void PopulateAvailableItemsLibrary(ManualInsertionItemCollection miis, OperationOptions options)
		{
			Page lastPage = null;
			bool lastPageWasAddedArtificially = false;
			try
			{
				// Need to create pages so we can create a group with an anchored note item
				if (Book is not null)
				{
					// Alternates between being automatic and manual when using an InDesign Book Document.
					Book.AutomaticPagination = false; // This cannot be done until the InDesign document is saved.
				}
				// Assets are made from page items, so a real page is needed to build groups that
				// contain anchored note items.
				lastPage = IDDoc.Pages.Add(idLocationOptions.idAtEnd);

				// If the new page is right-hand, it gets an SBPage wrapper and a second page is
				// added to serve as the work page. Both pages are deleted in the finally block.
				if (lastPage.Side == idPageSideOptions.idRightHand)
				{
					lastPage.AppliedMaster = IDDoc.MasterSpreads.IDFirst();
					SBPage.Create(this, lastPage, false, true, options);
					lastPage = IDDoc.Pages.Add(idLocationOptions.idAtEnd);
					lastPageWasAddedArtificially = true;
				}

				lastPage.AppliedMaster = IDDoc.MasterSpreads.IDFirst();


				// The wrapper is created with the first master applied, so the page carries the
				// layout's frames.
				var sbPage = SBPage.Create(this, lastPage, false, true, options);
				foreach (var miItem in miis.Values)
				{
					// Fetched on every item with create enabled, which also runs any pending
					// library update that an event flagged.
					availableItemsLibrary = AvailableItemsLibrary(true);
					switch (miItem.ItemType)
					{
						case ManualInsertionItem.ManualInsertionItemType.SidebarNote:
							CreateSideBarLibraryItem(miItem, availableItemsLibrary, sbPage, options);
							break;
						case ManualInsertionItem.ManualInsertionItemType.Illustration:
							IllustrationUtilities.CreateIllustrationLibraryItem(miItem, availableItemsLibrary, sbPage, options);
							break;
						default:
							break;
					}
				}
				// The library panel is sorted oldest first, so assets appear in creation order.
				LibraryPanel availItemsPanel = availableItemsLibrary?.IDAssociatedPanel();
				if (availItemsPanel is not null)
					availItemsPanel.SortOrder = idSortAssets.idByOldest;
			}
			finally
			{
				// lastPage is the work page, and when a second page was added, the remaining last
				// page is the first scratch page.
				if (lastPage is not null)
				{
					lastPage.Delete();
				}
				if (lastPageWasAddedArtificially)
				{
					IDDoc.Pages.IDLast().Delete();
				}
			}
		}

		/// <summary>
		/// Collects manual insertion items from the body story on page 1. When page 1 has EF note
		/// frames, it adds "ef" illustrations from the notes import file, plus "esb" illustrations
		/// unless the IllustrationsInSidebars breaking change is set.
		/// </summary>
		public ManualInsertionItemCollection CreateManualInsertionItems()
		{
			var pg = IDDoc.Pages.IDFirst();
			var bodyFrame = pg.GetFrameByLabel("body", true);
			// Frames are looked up by the EF note frame names from the layout definition, so this
			// reads or loads SBPageDefinition.
			var efNotesFrames = pg.GetNonGroupedFramesByLabels(SBPageDefinition.EFNoteFrameNames);

			if (bodyFrame is null)
			{
				throw NoBodyFramesException(pg);
			}

			var sbbs = new SBBodyStory(bodyFrame.ParentStory, this);
			var sbMiis = sbbs.GetAllManualInsertionItems();
			// Without EF note frames, the notes file is not read and conditional text visibility
			// is left unchanged.
			if (efNotesFrames.Length == 0)
			{
				return sbMiis;
			}

			// The notes file path is built from the job directory's import folder and the document
			// file name.
			var importFileName = Path.Combine(Job.JobDirectory, @"import\" + DocFileName + @"_notes.txt");
			var sbefsNoteTextCollection = NoteTaggedTextCollection.FromFile(importFileName, Job).FindIllustrations("ef");
			var sbefsMiis = sbefsNoteTextCollection.ToManualInsertionItems(sbbs);
			var sbMiisWithEfsMiis = sbMiis.Extend(sbefsMiis);

			if (!BreakingChanges[BreakingChangesEnum.IllustrationsInSidebars])
			{
				var sbsbsNoteTextCollection = NoteTaggedTextCollection.FromFile(importFileName, Job).FindIllustrations("esb");
				var sbsbsMiis = sbsbsNoteTextCollection.ToManualInsertionItems(sbbs);
				sbMiisWithEfsMiis = sbMiisWithEfsMiis.Extend(sbsbsMiis);
			}

			// Visibility is applied only on the EF notes path, after the notes file has been read.
			IDDoc.SetConditionalTextVisibility(BreakingChanges);

			return sbMiisWithEfsMiis;
		}

		/// <summary>
		/// The header frame is created with the development option that selects text variable
		/// headers.
		/// </summary>
		public IDTextFrame CreateHeaderFrame(Page pg, string headerFileName = "")
		{
			return PAPage.CreateHeaderFrame(pg, IDDoc, Preferences, Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders), headerFileName);
		}

		public IDTextFrame CreateFooterFrame(Page pg)
		{
			return PAPage.CreateFooterFrame(pg, IDDoc, Preferences, Job.JobSettings.GetDevelopmentOption(DevelopmentOption.UseTextFrameVariablesForHeaders));
		}

		/// <summary>
		/// Visits pages by 1-based index from startPage through the last page, adding header and
		/// footer frames. It then sets up the body1 frame on the start page and makes that page
		/// active.
		/// </summary>
		private void SetupCreatedPages(string headerFileName, OperationOptions options, int startPage = 1)
		{
			ProgressFormSetMax(IDDoc.Pages.Count, $@"{DocFileName}: Adding Header/Note frames to each page",
				$@"{DocFileName}: {Localizer.Str("Adding Header/Note frames to each page")}");
			Page pg;
			var i = startPage;
			// The loop leaves i at Count + 1. For example, with 4 pages starting at 1, the final
			// progress value is 5.
			for (; i <= IDDoc.Pages.Count; i++)
			{
				ProgressFormSetValue(i);
				CheckCancel();
				pg = IDDoc.Pages.IDItem(i);
				CreateHeaderFrame(pg, headerFileName);
				CreateFooterFrame(pg);
				if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
				{
					ActiveSBPage.CreateTextVariableTextFrame(pg, IDDoc, Preferences, Job, options);
				}
			}
			// Reports the completed count after the loop.
			ProgressFormSetValue(i);
			CheckCancel();
			// Only the start page's body1 frame gets SetupOMA.
			pg = IDDoc.Pages.IDItem(startPage);
			var myTextFrame = GetFrameByLabel("body1", pg, true);
			if (myTextFrame is not null)
			{
				SetupOMA(myTextFrame, Preferences, IDDoc);
			}
			MySetActivePage(pg);
		}

		protected override void WhiteSpaceReport(WhiteSpaceData data)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// When the instance is finalized, any open library manager form is closed and the
		/// reference released.
		/// </summary>
		~SBDocument()
		{
			if (libraryManagerForm is not null)
			{
				libraryManagerForm.Close();
				libraryManagerForm = null;
			}
		}

		/// <summary>
		/// For each page, places notes in every note-bearing frame and validates them, then prompts
		/// for available sidebar library items. The lambda ignores its page argument and uses
		/// ActiveSBPage, which PerformPageFunction sets for each page.
		/// </summary>
		protected void PlaceLibraryItemsAndNotesOnPage(Page startPage, bool resetValidationStatus, OperationOptions options)
		{
			PerformPageFunction(startPage, options, @"Refreshing All Frames on Page",
				Localizer.Str("Refreshing All Frames on Page"), true, true, idPage =>
				{
					var externalNotes = GetExternalNotes();
					// All frames that have notes (sidebars and EF notes) need to have notes placed in them and
					// verified to be correct.
					ActiveSBPage.PlaceNotesInAllFramesAndValidate(externalNotes, resetValidationStatus, false, options);
					// Do sidebars after placing notes because automatic insert/delete sidebars must follow Placed and Used rules.
					ActiveSBPage.PromptUserToPlaceAvailableLibraryItemsOnPage(options, new[] { AssetTypes.Sidebar });
					return true;
				});
		}

		/// <summary>
		/// Moves an illustration group to the target page. If one of that page's EF notes frames
		/// has a figure field for the group's FullLinkID, the group is inserted there and the
		/// EFNote context is returned with the group InsertGroup gave back. Otherwise the Page
		/// context is returned with the original group.
		/// </summary>
		public (IllustrationContext destinationContext, IllustrationGroup group) MoveIllustrationGroupToPage(IllustrationGroup group, SBPage targetPage, IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options)
		{
			group.Group.MoveToPage(targetPage.IDPage, Preferences.RTL);
			// Only the first matching EF notes frame is used.
			var containingEFNote = targetPage.EFNotesFrames.FirstOrDefault(frame => frame.FindFigFields().Keys.Contains(group.FullLinkID));
			return containingEFNote is not null ? (IllustrationContext.EFNote, (IllustrationGroup)containingEFNote.InsertGroup(group, null, adjustCycleStatus, options)) : (IllustrationContext.Page, group);
		}

		/// <summary>
		/// Refreshes one note frame. The page is the frame's parent page, or, for a pasteboard
		/// sidebar, the active layout page, falling back to page 1.
		/// </summary>
		public void DoSbRefreshNoteFrameOnPage(IDTextFrame tf, bool resetValidationStatus, bool sidebarOnPasteBoard, bool forcePlace, OperationOptions options)
		{
			Page pg;
			if (sidebarOnPasteBoard)
			{
				// use active page rather than page parent
				var layoutWindow = PAGlobal.IDApp.IDActiveLayoutWindow();
				pg = layoutWindow.ActivePage ?? IDDoc.Pages.IDFirst();
			}
			else
			{
				pg = tf.MyParentPage();
			}

			// See if the active page changed
			if (ActiveSBPage?.IDPage?.Id != pg?.Id)
			{
				// A different page needs a new wrapper. The same page only has its frames
				// repopulated, and manual sidebars are left as they are.
				ActiveSBPage = SBPage.Create(this, pg, false, false, options);
			}
			else
			{
				ActiveSBPage.PopulateSBFramesExceptManualSidebars(options);
			}

			ProgressFormSetMax(-1, $@"{DocFileName}: Refreshing selected note frame",
				$@"{DocFileName}: {Localizer.Str("Refreshing selected note frame")}");
			ProgressFormSetValue(-1);
			CheckCancel();
			// External notes come from the cached import file and are loaded on first use.
			ActiveSBPage.RefreshNoteFrame(tf, GetExternalNotes(), resetValidationStatus, forcePlace, options);
		}

		/// <summary>
		/// Appends a page using the first master, places notes in its frames, and optionally
		/// prompts for library items. haltAutoAdj is true only when that prompt asks to stop
		/// automatic adjustment.
		/// </summary>
		protected Page DoSBAddPage(out bool haltAutoAdj, bool adjustAfterInsert, OperationOptions options)
		{
			// Adjust-cycle statuses are cleared before the new page is populated, so earlier
			// decisions do not carry over.
			ResetLibraryItemsAdjustCycleStatus();
			if (options.UseLibraryContent) {
				UpdateLibraries();
			}

			if (Book is not null)
			{
				// Alternates between being automatic and manual when using an InDesign Book Document.
				Book.AutomaticPagination = false; // This cannot be done until the InDesign document is saved.
			}
			// Pages are always appended at the end, so calling this mid-loop adds the page after
			// the last page.
			var pg = IDDoc.Pages.Add(idLocationOptions.idAtEnd);
			pg.AppliedMaster = IDDoc.MasterSpreads.IDFirst();
			ActiveSBPage = SBPage.Create(this, pg, false, false, options);
			if (ActiveSBPage is null)
			{
				throw SBPageCreateException(pg);
			}
			ActiveSBPage.PlaceNotesInAllFramesAndValidate(GetExternalNotes(), false, false, options);
			// The prompt runs only when adjustment will not follow immediately. AdjustPages calls
			// this with adjustAfterInsert false, so the loop can be halted from here.
			if (options.UseLibraryContent && !adjustAfterInsert)
			{
				haltAutoAdj = ActiveSBPage.PromptUserToPlaceAvailableLibraryItemsOnPage(options);
			}
			else
			{
				haltAutoAdj = false;
			}
			return pg;
		}

		/// <summary>
		/// Returns the cached notes when that cache is non-empty. Otherwise it reads the notes file
		/// from the import directory, and throws if the file is missing.
		/// </summary>
		public Dictionary<string, string> GetExternalNotes()
		{
			// An empty cache, for example after a failed read, is treated as not loaded, so the
			// file is read again on the next call.
			if (ExternalNotes is not null && ExternalNotes.Any())
			{
				return ExternalNotes;
			}

			var path = Path.Combine(Job.ImportDirectory, DocFileName + "_notes.txt");
			if (File.Exists(path) == false)
			{
				var errorString = $@"{path} is missing from your computer.";
				var localizedString = string.Format(Localizer.Str("{0} is missing from your computer."), path);
				throw new InvalidPADataException(errorString, localizedString);
			}

			try
			{
				var text = File.ReadAllText(path, Encoding.UTF8);
				// Lines are split only on "\r\n", and blank lines are dropped.
				var fileContents = text.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
				ExternalNotes = SBNoteArrayToDictionary(fileContents, DocFileName);
			}
			catch (Exception exception)
			{
				// On a read or parse error, the exception is logged, an empty dictionary is
				// cached, and the user is shown the message. The empty result is returned, so
				// callers continue with no notes.
				ErrorUtils.LogException(exception);
				ExternalNotes = new Dictionary<string, string>();
				var message = $@"Problem importing notes from file ""{path}"": {exception.Message}";
				var localizedMessage = string.Format(Localizer.Str("Problem importing notes from file \"{0}\": {1}"), path, exception.Message);
				UI.TestableMessageBox(message, localizedMessage,
					Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			return ExternalNotes;
		}


		/// <summary>
		/// Adds one entry per non-empty line, keyed as docName + "_" + note type + note id, with
		/// the whole line as the value. For example, document "GEN" with type "X" and id "7" gives
		/// key "GEN_X7". A repeated key makes Dictionary.Add throw, which GetExternalNotes catches.
		/// </summary>
		private static Dictionary<string, string> SBNoteArrayToDictionary(string[] arr, string docName, Dictionary<string, string> col = null)
		{
			var collection = col ?? new Dictionary<string, string>();
			for (var i = 0; i < arr.Length; i++)
			{
				if (arr[i].Length > 0)
				{
					var ntype = GetNoteType(arr[i]);
					var nid = GetNoteId(arr[i]);
					collection.Add(docName + "_" + ntype + nid, arr[i]);
				}
			}
			return collection;
		}

		/// <summary>
		/// Reconciles the libraries, scans them for problems, and validates every page from
		/// startPage, collecting messages in errorList. The result reflects page validation only;
		/// library warnings are shown but do not change it.
		/// </summary>
		private bool DoSBValidateAllFrames(Page startPage, bool validateNotesOnly, OperationOptions options)
		{
			UpdateLibraries();

			var errorList = new LocalizedString("", "");

			// First, try to find any problems with sidebars in the library (duplicates, overflows, etc.)
			var problemLibItemsWarning = ScanForProblemLibraryItems();

			// The lambda uses ActiveSBPage, which PerformPageFunction rebuilds for each page
			// before calling it.
			var returnCode = PerformPageFunction(startPage, options, @"Validating note frames",
				Localizer.Str("Validating note frames"), true, true, idPage =>
				{
					// The header is validated only for a full validation, with the
					// UpdateHeaderOnValidate setting on, during a one-page run.
					var validateHeader = validateNotesOnly == false && PAGlobal.AppSettings.UpdateHeaderOnValidate && options.OnePageOnly;
					// Columns are checked on full validation, or on notes-only validation when
					// ValidateHeadersWithPage is set.
					var validateColumns = !validateNotesOnly || PAGlobal.AppSettings.ValidateHeadersWithPage;
					var isValid = ActiveSBPage.ValidateAllFrames(errorList, validateHeader, validateColumns, options);
					return isValid;
				});
			// If the user doesn't need real time warnings, gather up the messages and show them if anything needs attention
			if (options.LogErrors == false)
			{
				// When errors are not logged as they occur, page and library messages are joined
				// into one message box, shown only if either has text.
				if (errorList.English.Length > 0 || problemLibItemsWarning.English.Length > 0)
				{
					UI.TestableMessageBox(errorList.English + problemLibItemsWarning.English, errorList.Localized + problemLibItemsWarning.Localized,
						Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
			}
			return returnCode;
		}

		// When the Used Items Library has a problem we need to tell the user about it.
		private LocalizedString ScanForProblemLibraryItems()
		{
			// Builds matching English and localized warning texts. Each message ends with "\r\n",
			// every message after the first is preceded by another "\r\n", and a non-empty result
			// gets a leading "\r\n".
			var en = "";
			var loc = "";

			// Nothing is reported when the used items library does not exist.
			if (UsedItemsLibrary() is not null)
			{
				foreach (InDesign.Group idGroup in IDDoc.Groups.IDToEnumerable())
				{
					// Groups without a name cannot correspond to library assets.
					if (string.IsNullOrWhiteSpace(idGroup.Name)) { continue; } // Skip caller drawn squiggles

					// The group name is used as the asset key, so a named group matches its
					// used-library asset directly.
					var asset = UsedItemsLibrary()?.AssetGet(idGroup.Name); // Name is the reference, so we can do this

					if (asset is not null)
					{
						// Examine the reference to guess where this item belongs.
						var parts = asset.ReferenceGet().Split('|');
						// The asset reference is split on '|' and reordered as third part, space,
						// first part, colon, second part. For example, "3|16|JHN" becomes "JHN
						// 3:16". A reference with fewer than three parts throws.
						var reference = parts[2] + " " + parts[0] + ":" + parts[1];
						var itemType = asset.TypeGet() == AssetTypes.Fig ? Localizer.Str("Illustration") : Localizer.Str("Sidebar");

						// If an item is on a pasteboard, it may have been pasted into the library by mistake. Alert the user to consider removing it.
						// The alert has the unfortunate side-effect of letting InDesign users know that something is going on in managed libraries,
						// but there isn't much we can do about that.
						if (idGroup.MyParentPage() is null)
						{
							// A group with no parent page sits on a pasteboard. Its parent is cast
							// to a Spread to name that spread's first page.
							var pasteboardSpread = (Spread)idGroup.Parent;
							loc += (loc.Length == 0 ? "" : "\r\n")
								+ string.Format(Localizer.Str(@"""{0}"" {1}: ""{2}"" is on the pasteboard near page {3}."),
									itemType, reference, asset.IdentifyingTextGet(), pasteboardSpread.Pages.IDFirst().Name) + "\r\n";

							en += (en.Length == 0 ? "" : "\r\n")
								+ string.Format(@"""{0}"" {1}: ""{2}"" is on the pasteboard near page {3}.",
									itemType, reference, asset.IdentifyingTextGet(), pasteboardSpread.Pages.IDFirst().Name) + "\r\n";
						}
						else
						{
							// Perform an overflow check on library items
							var itemLastFrame = idGroup.TextFrames.IDLast();
							// If the item's last frame links on to another frame, only a linked
							// frame off the page is reported. The overflow check applies only when
							// there is no next frame.
							var itemNextFrame = itemLastFrame.IDNextTextFrame();
							if (itemNextFrame is not null)
							{
								// A next frame with no parent page is reported as an unused linked
								// frame on the pasteboard.
								if (itemNextFrame.ParentPage is null)
								{
									loc += (loc.Length == 0 ? "" : "\r\n") +
										string.Format(Localizer.Str(@"""{0}"" {1}: ""{2}"" has an unused linked frame on the pasteboard."),
											itemType, reference, asset.IdentifyingTextGet()) + "\r\n";
									en += (en.Length == 0 ? "" : "\r\n") +
										string.Format(@"""{0}"" {1}: ""{2}"" has an unused linked frame on the pasteboard.",
											itemType, reference, asset.IdentifyingTextGet()) + "\r\n";
								}
							}
							else if (itemLastFrame.Overflows)
							{
								// Overflow is reported against the page that holds the item's last
								// frame.
								loc += (loc.Length == 0 ? "" : "\r\n") +
									string.Format(Localizer.Str(@"""{0}"" {1}: ""{2}"" has an overflow condition on page {3}."),
										itemType, reference, asset.IdentifyingTextGet(), itemLastFrame.MyParentPage().Name) + "\r\n";
								en += (en.Length == 0 ? "" : "\r\n") +
									string.Format(@"""{0}"" {1}: ""{2}"" has an overflow condition on page {3}.",
										itemType, reference, asset.IdentifyingTextGet(), itemLastFrame.MyParentPage().Name) + "\r\n";
							}
						}
					}
				}
			}
			if (en.Length > 0) {
				en = "\r\n" + en;
			}
			if (loc.Length > 0) {
				loc = "\r\n" + loc;
			}
			return new LocalizedString(en, loc);
		}

		/// <inheritdoc />
		public override bool UpdateHeaders(Page startPage, bool withProgressBar, OperationOptions options, PAPage pageClass)
		{
			// Libraries are reconciled before headers are rebuilt page by page through
			// ActiveSBPage.
			UpdateLibraries();
			return PerformPageFunction(startPage, options, @"Updating Headers",
				Localizer.Str("Updating Headers"), withProgressBar, false, idPage =>
				{
					ActiveSBPage.UpdateSBHeader(options);
					return true;
				});
		}

		/// <summary>
		/// Reuses the single form if it exists, showing and selecting it; otherwise it creates and
		/// shows one bound to this document.
		/// </summary>
		public override void ShowLibraryManager()
		{
			if (libraryManagerForm is not null)
			{
				libraryManagerForm.Visible = true;
				libraryManagerForm.Select();
			}
			else
			{
				libraryManagerForm = new LibraryManagerForm(this);
				libraryManagerForm.Show();
			}
		}

		/// <summary>
		/// Accepts the selected note frame only when it sits on a page and that page has the same
		/// Id as pg.
		/// </summary>
		private IDTextFrame GetSelectedNoteFrameOnPage(Page pg)
		{
			var tf = GetSelectedNoteFrame(this, true);
			if (tf is not null && tf.MyParentPage() is not null && tf.MyParentPage().Id == pg.Id)
			{
				return tf;
			}
			return null;
		}

		/// <summary>
		/// Moves a note from a note frame to a body location the user picks. The note text is
		/// inserted there as HiddenNote conditional text, the checksum links of the neighboring
		/// text metadata are rewired, the old note is deleted, and the affected frames are
		/// refreshed.
		/// </summary>
		private void DoSBMoveNote(IDTextFrame tf, InsertionPoint idSel, OperationOptions options)
		{
			var pg = tf.ParentPage;
			if (pg is null)
			{
				throw new InvalidPADataException(@"The selected note frame is on the pasteboard. It needs to be located on a page.",
					Localizer.Str("The selected note frame is on the pasteboard. It needs to be located on a page."));
			}
			var sbPage = SBPage.Create(this, pg, false, false, new OperationOptions());
			// Selects the whole note under the selection and returns its metadata, whose
			// FullContents are copied to the new location.
			var noteMetadata = sbPage.SelectEntireNote(tf, idSel);
			// The dialog stays open while the user clicks in the document. Cancel returns before
			// anything is changed.
			if (UI.TestableMessageBoxWithAction(
					"Click with the InDesign text cursor in the body frame location where you wish to move the note. Click OK when finished.",
					Localizer.Str(
						"Click with the InDesign text cursor in the body frame location where you wish to move the note. Click OK when finished."),
					Localizer.Str("Publishing Assistant"),
					MessageBoxButtons.OKCancel, MessageBoxIcon.Question) == DialogResult.Cancel)
			{
				return;
			}
			var sel = IDDoc.IDSelection().IDFirst();
			InsertionPoint newIp;
			// The first insertion point of the selection must lie in a frame labeled "body".
			// Anything else shows an error and aborts before any change.
			if (sel is not null && IDO.InsertionPoints(sel).Count > 0 && IDO.InsertionPoints(sel).IDFirst().MyParentTextFrame().Label == "body")
			{
				newIp = IDO.InsertionPoints(sel).IDFirst();
			}
			else
			{
				UI.TestableMessageBox(@"You must click the text tool in a body frame on any page",
					Localizer.Str("You must click the text tool in a body frame on any page"), Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			// The note contents are written at the target, then marked hidden with the HiddenNote
			// condition, which is created if it does not exist.
			newIp.Contents = noteMetadata.FullContents;
			newIp.ApplyCondition(IDUtilities.EnsureConditionExists(IDDoc, "HiddenNote"));
			// The inserted hidden text is read back as text metadata so its checksum can be linked
			// into the chain.
			var newMetadata = ConvertConditionalTextToTextMetadata(newIp.HiddenTexts.IDFirst(), BreakingChanges).First();

			// Update the checksums to reflect the move we've done in the review file.
			// The metadataToCurrentLocation checksum is the metadata we are moving the note from.
			// The metadataAtTargetLocation is the note we are moving to. For the old
			// metadata, we want both neighbors, and we will take them both to turn into one.
			// For the new metadata, we want its neighbors to turn into one.

			var oldMetadataNeighbors = GetAdjacentTextMetadata(sbPage.BodyFrame.ParentStory, noteMetadata, BreakingChanges);
			// Each entry's PreviousChecksum names the checksum before it. For old chain A, N, B
			// and target C, D, the links become B.Prev = A, N'.Prev = C and D.Prev = N'. All of
			// this is skipped when either old neighbor's checksum already equals the new note's.
			var newMetadataNeighbors = GetAdjacentTextMetadata(sbPage.BodyFrame.ParentStory, newMetadata, BreakingChanges);

			// If the previous text metadata is already correct there's nothing to do for the review file.
			if (oldMetadataNeighbors.Item2?.Checksum != newMetadata.Checksum)
			{
				// the note metadata exist in the file somewhere but not immediately before us.
				if (oldMetadataNeighbors.Item1?.Checksum != newMetadata.Checksum)
				{
					// If we are wedged between the previous and next checksum entries in the review file just update.
					// This function assumes every pair of TextMetadata has at least a 0000 checksum and a checksum.
					if (oldMetadataNeighbors.Item1 is not null && oldMetadataNeighbors.Item2 is not null)
					{
						// Closes the gap left by the moved note, so its old successor points at
						// its old predecessor.
						oldMetadataNeighbors.Item2.PreviousChecksum = oldMetadataNeighbors.Item1.Checksum;
					}
					else if (oldMetadataNeighbors.Item2 is not null)
					{
						// this shouldn't ever be triggered because every existing note should be preceded
						// by the simulated checksum of "000000"
						oldMetadataNeighbors.Item2.PreviousChecksum = "000000";
					}
					else if (oldMetadataNeighbors.Item1 is null)
					{
						// this also shouldn't ever execute because all notes exist in pairs
						ErrorUtils.FirstTimeTraceFail("This should be unreachable. We should have created two texts in the file.");
					}

					// this one also fires most of the time.
					if (newMetadataNeighbors.Item1 is not null)
					{
						// The new note points back at whatever now precedes it, with "000000" as
						// the fallback when nothing does.
						newMetadata.PreviousChecksum = newMetadataNeighbors.Item1.Checksum;
					}
					else
					{
						// This case shouldn't ever happen because of the presence of the simulated checksum.
						newMetadata.PreviousChecksum = "000000";
					}

					if (newMetadataNeighbors.Item2 is not null)
					{
						// this is correct, but hardly ever happens because this checksum is usually topped by the
						// pre-body text metadata.
						newMetadataNeighbors.Item2.PreviousChecksum = newMetadata.Checksum;
					}
				}
			}
			// The old note is removed only after the links are rewired, and the notes cache is
			// cleared so later lookups see the change.
			noteMetadata.Delete();
			NoteUtilities.ResetNotesCache();

			// The source frame is refreshed first. If the target lies on another page, the frame
			// with the same label on that page is refreshed too.
			DoSbRefreshNoteFrameOnPage(tf, false, false, false, options);
			var newParent = MyParentPage(sel);
			if (newParent.Id != pg.Id)
			{
				var newSbPage = SBPage.Create(this, newParent, false, false, new OperationOptions());
				DoSbRefreshNoteFrameOnPage(newSbPage.GetSBFrame(tf.Label).IDTextFrame, false, false, false, options);
			}
			// The earlier of the two pages by PageValue becomes active.
			MySetActivePage(PageValue(pg) > PageValue(newParent) ? newParent : pg);
		}

		/// <summary>
		/// Lazily yields every text frame in the document whose label is one of the layout's EF
		/// note frame names.
		/// </summary>
		private IEnumerable<IDTextFrame> FindEfNotesFrameTextFrames()
		{
			foreach (IDTextFrame idtf in IDDoc.TextFrames.IDToEnumerable())
			{
				if (SBPageDefinition.EFNoteFrameNames.Contains(idtf.Label))
				{
					yield return idtf;
				}
			}
		}

		/// <summary>
		/// Searches groups inside EF notes text frames and returns the first with the given name,
		/// or null.
		/// </summary>
		public InDesign.Group FindGroupInDocumentEFNoteTextFrames(string groupNameToFind)
		{
			foreach (var IDTextFrame in FindEfNotesFrameTextFrames())
			{
				foreach (InDesign.Group idgrp in IDTextFrame.IDGroups)
				{
					if (idgrp.Name == groupNameToFind)
					{
						return idgrp;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Checks the document's groups first, then groups inside EF notes frames, returning the
		/// first name match or null.
		/// </summary>
		public InDesign.Group FindGroupInDocument(string groupNameToFind)
		{
			foreach (InDesign.Group idgrp in IDDoc.Groups.IDToEnumerable())
			{
				if (idgrp.Name == groupNameToFind)
				{
					return idgrp;
				}
			}
			return FindGroupInDocumentEFNoteTextFrames(groupNameToFind);
		}

		/// <summary>
		/// Matches on the frame's Name property, not its Label, and returns the first match or
		/// null.
		/// </summary>
		public IDTextFrame FindTextFrameInDocument(string label)
		{
			foreach (IDTextFrame idtf in IDDoc.TextFrames.IDToEnumerable())
			{
				if (idtf.Name == label)
				{
					return idtf;
				}
			}
			return null;
		}

		/// <summary>
		/// Creates the available library if it is missing, then updates each of its assets, walking
		/// them last to first.
		/// </summary>
		private void UpdateAvailableItemsLibrary()
		{
			if (AvailableItemsLibrary() is null)
			{
				availableItemsLibrary = AvailableItemsLibrary(true);
			}


			// An empty array is substituted when the library is still null, so the loop simply
			// does nothing.
			foreach (var asset in (AvailableItemsLibrary())?.Assets.IDToEnumerableReversed() ?? new Asset[0])
			{
				UpdateAvailableItemsLibraryAsset(asset, this);
			}
		}

		/// <summary>
		/// Checks every used-library asset against the document. An asset whose item is gone and
		/// whose status is not NotUsing is deleted if the available library already has it, or
		/// moved back to the available library otherwise. Every remaining asset gets a refreshed
		/// description.
		/// </summary>
		private void UpdateUsedItemsLibrary(UserActionType userAction)
		{
			if (UsedItemsLibrary() is null)
			{
				usedItemsLibrary = UsedItemsLibrary(true);
			}

			// Reading Assets.Count detects a library that was closed underneath the program. Only
			// that specific COM error code becomes the user message; any other COM error is
			// rethrown.
			try
			{
				// Touch this only once, as this getter seems to get removed. Not completely reliable.
				UseVariable(usedItemsLibrary.Assets.Count);
			}
			catch (COMException exception)
			{
				if (exception.ErrorCode != 30476)
					throw;
				throw new InvalidPADataException(
					"It appears that you closed the libraries while Publishing Assistant was running. You can validate the page to create them again.",
					Localizer.Str("It appears that you closed the libraries while Publishing Assistant was running. You can validate the page to create them again."));
			}

			// Assets are visited last to first while some are deleted or moved out during the
			// loop.
			foreach (var asset in usedItemsLibrary.Assets.IDToEnumerableReversed())
			{
				var keyname = asset.KeyGet();
				// Assets without a key cannot be matched to a document item and are left alone.
				if (string.IsNullOrEmpty(keyname))
				{
					continue;
				}

				var itemStatus = asset.StatusGet();
				var element = FindTextFrameInDocument(keyname);
				InDesign.Group group = null;
				if (element is null)
				{
					// Groups are searched only when no text frame has that name.
					group = FindGroupInDocument(keyname);
				}
				// Delete old, render asset obsolete.
				if (group is null && element is null && itemStatus != AssetStatusTypes.NotUsing)
				{
					// A duplicate already in the available library means this used copy can simply
					// be deleted.
					if ((AvailableItemsLibrary()?.AssetGet(asset.KeyGet())) is not null)
					{
						asset.Delete();
					}
					else
					{
						// Items that an automatic action put back are marked InsertWithoutAsking.
						// After an explicit user action, the status is left unchanged.
						var newAsset = MoveAssetByPlacing(asset, UsedItemsLibrary(), AvailableItemsLibrary());
						if (userAction == UserActionType.Unspecified) // Callstack determined automatic action
						{
							newAsset.AdjustCycleStatusSet(AdjustCycleStatusType.InsertWithoutAsking);
						}
						// else we keep the custom item until the user decides on something else.
						UpdateAssetDescription(newAsset);
					}
				}
				else
				{
					UpdateAssetDescription(asset);
				}
			}
		}

		/// <summary>
		/// Does nothing unless both libraries already exist, because the getters are called without
		/// creation. Used items are processed before available items.
		/// </summary>
		public void UpdateLibraries(UserActionType userAction = UserActionType.Unspecified)
		{
			// These getters may themselves run a pending update. The flag is cleared first, so
			// that nested update does not repeat.
			if (AvailableItemsLibrary() is null)
			{
				return;
			}
			if (UsedItemsLibrary() is null)
			{
				return;
			}

			// Identify unknown items first

			UpdateUsedItemsLibrary(userAction);

			// Identify unknown items last so it isn't gobbled up.
			UpdateAvailableItemsLibrary();
		}

		/// <summary>
		/// This identifies where an item is, and whether it can be added or deleted
		/// </summary>
		public void UpdateAssetDescription(Asset asset)
		{
			// Starts from the asset's identifying text and appends a status line based on the
			// library it belongs to. An asset in neither library keeps just the identifying text.
			var description = asset.IdentifyingTextGet();
			usedItemsLibrary = UsedItemsLibrary();
			availableItemsLibrary = AvailableItemsLibrary();
			// For the used library, NotUsing and NoWarning each get a fixed note. Other assets
			// report where the matching group or text frame is placed.
			if (asset.Parent.Name == usedItemsLibrary?.Name)
			{
				if (asset.StatusGet() == AssetStatusTypes.NotUsing)
				{
					description = description + "\r\n" + Localizer.Str("Not Using Item");
				}
				else if (asset.StatusGet() == AssetStatusTypes.NoWarning)
				{
					description = description + "\r\n" + Localizer.Str("*item available - don't warn again has been set");
				}
				else
				{
					// The placed item is found by the asset key, among groups first and then text
					// frames.
					var usedItem = (object)IDDoc.Groups.IDItemOrNull(asset.KeyGet()) ?? IDDoc.TextFrames.IDItemOrNull(asset.KeyGet());
					if (usedItem is not null)
					{
						if (MyParentPage(usedItem) is null)
						{
							// An item with no parent page is on a pasteboard, described by the
							// first page of its spread.
							var pasteboardSpread = (Spread)IDO.Parent(usedItem);
							description = description + "\r\n" + string.Format(Localizer.Str("Placed on pasteboard near page {0}."), pasteboardSpread.Pages.IDFirst().Name);
						}
						else
						{
							description = description + "\r\n" + string.Format(Localizer.Str("Placed on page {0}."), MyParentPage(usedItem).Name);
						}
					}
					else
					{
						if (asset.StatusGet() == AssetStatusTypes.NotUsing)
						{
							description = description + "\r\n" + Localizer.Str("Not Using Item");
						}
					}
				}
			}
			else if (asset.Parent.Name == availableItemsLibrary?.Name)
			{
				if (asset.StatusGet() == AssetStatusTypes.NoWarning)
				{
					description = description + "\r\n" + Localizer.Str("*item available - don't warn again has been set");
				}
				else
				{
					description = description + "\r\n" + Localizer.Str("*item available");
				}
			}

			// The description is written only when it changed, to avoid touching the asset
			// needlessly.
			if (asset.Description != description)
			{
				asset.Description = description;
			}
		}


		/// <summary>
		/// Rebuilds ActiveSBPage for startPage and calls action once when OnePageOnly is set.
		/// Otherwise it walks to the last page, rebuilding ActiveSBPage and making each page active
		/// before the call. Returns false at the first failure unless ContinueAfterErrors is set;
		/// with that set, it returns false after the walk if any page failed.
		/// </summary>
		private bool PerformPageFunction(Page startPage, OperationOptions options, string englishActionName, string localizedActionName, bool withProgressBar, bool onePageProgressBar, Func<Page, bool> action)
		{
			// startPg advances through the pages while startPage stays fixed as the reference for
			// progress values.
			var startPg = startPage;
			ActiveSBPage = SBPage.Create(this, startPage, false, false, options);
			if (ActiveSBPage is null)
			{
				return false;
			}
			ProgressCancel = false;
			// One-page runs show an indeterminate progress bar only when onePageProgressBar is
			// true.
			if (options.OnePageOnly)
			{
				if (onePageProgressBar)
				{
					ProgressFormSetMax(-1, $@"{DocFileName}: {englishActionName}", $@"{DocFileName}: {localizedActionName}");
					ProgressFormSetValue(-1);
				}
				return action(startPg);
			}
			if (withProgressBar)
			{
				// The maximum is the count of pages from the start page to the end. For example,
				// with 10 pages, first page value 1 and start page value 4, it is 10 - (4 - 1) =
				// 7.
				ProgressFormSetMax((IDDoc.Pages.Count - (PageValue(startPg) - PageValue(IDDoc.Pages.IDFirst()))),
					$@"{DocFileName}: {englishActionName}", $@"{DocFileName}: {localizedActionName}");
			}

			var success = true;
			// The loop ends only by returning, either on the last page or at the first failure
			// when ContinueAfterErrors is off.
			while (true)
			{
				CheckCancel();
				if (ActiveSBPage == null)
				{
					if (options.ContinueAfterErrors == false)
					{
						return false;
					}
				}
				else if (!action(startPg))
				{
					if (options.ContinueAfterErrors == false)
					{
						return false;
					}

					success = false;
				}

				// The last page is detected by comparing its Id with IDLast, after the action has
				// run on it.
				if (startPg.Id == IDDoc.Pages.IDLast().Id)
				{
					return success;
				}

				// The next page is wrapped and made active before the following action call, since
				// actions read ActiveSBPage.
				startPg = IDDoc.Pages.IDNext(startPg);
				ActiveSBPage = SBPage.Create(this, startPg, false, false, options);
				if (ActiveSBPage is null)
				{
					return false;
				}
				MySetActivePage(startPg);
				if (withProgressBar)
				{
					// Progress is the offset from the original start page. For example, start page
					// value 4 and current page value 6 give 2.
					ProgressFormSetValue(PageValue(startPg) - PageValue(startPage));
				}
				CheckCancel();
			}
		}

		/// <summary>
		/// Clears the adjust-cycle status in both libraries, and does nothing if either library
		/// does not exist.
		/// </summary>
		public void ResetLibraryItemsAdjustCycleStatus()
		{
			// These locals hide the fields. The getters do not create libraries, but they may run
			// a pending library update first.
			Library availiableItemsLibrary = AvailableItemsLibrary();
			Library usedItemsLibrary = UsedItemsLibrary();
			if (availiableItemsLibrary is null)
			{
				return;
			}
			if (usedItemsLibrary is null)
			{
				return;
			}
			availiableItemsLibrary.ResetAdjustCycleStatus();
			usedItemsLibrary.ResetAdjustCycleStatus();
		}

		/// <summary>
		/// Clears the in-note-frame threading status in both libraries, and does nothing if either
		/// library does not exist.
		/// </summary>
		public void ResetLibraryItemsInNoteFrameThreadingStatus()
		{
			Library availiableItemsLibrary = AvailableItemsLibrary();
			Library usedItemsLibrary = UsedItemsLibrary();
			if (availiableItemsLibrary is null)
			{
				return;
			}
			if (usedItemsLibrary is null)
			{
				return;
			}
			availiableItemsLibrary.ResetInNoteFrameThreadingStatus();
			usedItemsLibrary.ResetInNoteFrameThreadingStatus();
		}

		#region Helper Methods
		/// <summary>
		/// Returns rather than throws the exception, so callers write "throw". The message names
		/// the first page as the one without body frames.
		/// </summary>
		private InvalidPADataException NoBodyFramesException(Page firstPage)
		{
			var errorString = $@"There are no body frames on page {firstPage.Name}. You should close the open document. You may need to create it again.";
			var localizedString = string.Format(Localizer.Str("There are no body frames on page {0}. You should close the open document. You may need to create it again."), firstPage.Name);
			return new InvalidPADataException(errorString, localizedString);
		}

		/// <summary>
		/// Returns rather than throws the exception for a page whose SBPage wrapper could not be
		/// created, naming that page.
		/// </summary>
		private InvalidPADataException SBPageCreateException(Page page)
		{
			var errorString = $@"There is no body frame on page {page.Name}.";
			var localizedString = string.Format(Localizer.Str("There is no body frame on page {0}."), page.Name);
			return new InvalidPADataException(errorString, localizedString);
		}
		#endregion Helper Methods
	} // class SBDocument
} // namespace PublishingAssistant.StudyBible
