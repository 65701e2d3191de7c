// ---------------------------------------------------------------------------------------------
// File: frmProtoScr.cs
// <remarks>
// Implementation of the PublishingAssistantForm class
// </remarks>
// ---------------------------------------------------------------------------------------------

using System;
using System.IO;
using System.Diagnostics;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Utilities;
using System.Text;
using PtxUtils.Progress;
using PublishingAssistant.Documents;
using PublishingAssistant.Interfaces;
using Paratext.Data;
using System.Linq;
using System.IO.Compression;
using IO = System.IO;
using Microsoft.Win32;
using System.Drawing;
using PublishingAssistant.StudyBible;
using ParatextText = Paratext.Data;
using SIL.Scripture;
using System.ComponentModel;
using PublishingAssistant.Extensions;
using OpenFileDialog = System.Windows.Forms.OpenFileDialog;

namespace PublishingAssistant.PAForms
{
	public partial class PublishingAssistantForm
	{
		#region static methods
	

		/// ------------------------------------------------------------------------------------
		private static object ClickSBMoveNote() 
		{
			// doc stays null unless validation below succeeds, and that decides whether the
			// InDesign document or null is returned at the end.
			PADocument doc = null;
			DebugUtilities.LogKeys("ClickSBMoveNote", false, false, false);
		if (IDUtilities.IsIDAppRunning())
		{
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				// The document, book and job come back together; when validation fails nothing is
				// done and doc remains null.
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out PABook book, out Job job))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "MoveNote");
					// Move Note works only for jobs whose preferences mark them as Study Bible
					// (Custom Layout); any other job gets a stop message and null is returned
					// before anything changes.
					if (doc.Preferences.StudyBible==false)
					{
						UI.TestableMessageBox("Function available for Custom Layout jobs only",
							Localizer.Str("Function available for Custom Layout jobs only"), Localizer.Str("Publishing Assistant"),
							MessageBoxButtons.OK, MessageBoxIcon.Stop);
						return null;
					}
					// These default messages are shown when no usable note frame or insertion
					// point is found; the sidebar branch below may replace them with its own text.
					string message = @"Before you click on the ""Move Note"" icon you must use the text tool to click on the note in a note frame.";
					string messageLoc = Localizer.Str(@"Before you click on the ""Move Note"" icon you must use the text tool to click on the note in a note frame.");
					// frame is the note frame holding the current text selection, or null when
					// there is none.
					IDTextFrame frame = IDUtilities.GetSelectedNoteFrame(doc, true);
					// An unlabelled frame was not placed by the program, so it is rejected with an
					// exception instead of a message box.
					if ((frame != null) && (frame.Label == ""))
					{
						message = "Publishing Assistant does not recognise this frame. You may move it yourself in InDesign.";
						messageLoc = Localizer.Str("Publishing Assistant does not recognise this frame. You may move it yourself in InDesign.");
						throw new InvalidPADataException(message, messageLoc);
					}
					// Frames labelled "sbar" are sidebars. When the job's page definition says
					// sidebars are manual, frame is cleared so the move below is skipped and the
					// sidebar message is shown; with automatic sidebars frame is kept and the move
					// goes ahead.
					if ((frame != null) && (frame.Label == "sbar"))
					{
						//If it is a manual sidebar then we should abandon.
						if (SBPageDefinition.InitializeFromFile(job.JobDirectory).ManualSideBars)
							frame = null;
						message = "If you want to move a manual sidebar just drag it to the new location.";
						messageLoc = Localizer.Str("If you want to move a manual sidebar just drag it to the new location.");

					}
						
					// A debug copy is saved before the document is changed.
					doc.DebugSave();
					// Try to insert note at selected location in InDesign
					object selected = doc.IDDoc.IDSelection().Count > 0 ? doc.IDDoc.IDSelection().IDFirst() : null;
					// The move needs a note frame and a selected object that has insertion points;
					// a selected TextFrame itself is excluded, so the user must place a text
					// cursor rather than select a whole frame.
					if (frame != null && selected != null && IDO.InsertionPoints(selected).Count > 0
						&& !(selected is InDesign.TextFrame))
					{
						
						// The note is moved to the first insertion point of the selection, using
						// default options.
						doc.MoveNote(frame, IDO.InsertionPoints(selected).IDFirst(), new OperationOptions());
						//this might be weird, but we not only may be moving the note to a different page but
						//we may have to move to a spread, and the working of it all seems highly corrupt
						if (!book.AutomaticPagination)
						{
							// The progress display is set to two steps with one done, then
							// automatic pagination is turned back on so the book repaginates;
							// ".indb" is stripped from the book name for display. When pagination
							// is already automatic, nothing more is done.
							PAGlobal.ProgressForm.ProgressSetMax(2, book.Name().Replace(".indb","") + ": Repaginating! Please wait...",
								book.Name().Replace(".indb","" ) +": "+ Localizer.Str("Repaginating! Please wait..."));
							PAGlobal.ProgressForm.ProgressSetValue(1, true);
							book.AutomaticPagination = true;
						}
					}
					else
					{
						// Reached whenever any move condition fails, showing whichever message
						// pair was last chosen above.
						UI.TestableMessageBox(message, messageLoc, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Stop);
					}
				}
				}
			else
			{
				// Thrown only when InDesign is running but has no document open.
				throw new InvalidPADataException("You must have an InDesign document open in order to move note frames.",
					Localizer.Str("You must have an InDesign document open in order to move note frames."));
			}
				// The InDesign document is returned even when no move happened. If the validation
				// above fails, doc is still null here and null is returned.
				return doc?.IDDoc;
			}
			// Null is also returned when InDesign is not running.
			return null;
		}
		/// ------------------------------------------------------------------------------------
		public static void ClickLibraryManager()
		{
			// When InDesign is not running, the method does nothing and shows no message.
			DebugUtilities.LogKeys("ClickLibraryManager", false, false, false);
			if (IDUtilities.IsIDAppRunning())
			{
				if (PAGlobal.IDApp.Documents.Count > 0)
				{
					// This overload is used because no job is needed to open the library manager.
					if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
					{
						// This method takes care of initializing everything needed in the application
						// to get the work done.
						if (doc.Preferences.StudyBible == false)
						{
							// Jobs that are not Custom Layout get a stop message, and the method
							// returns before usage is tracked.
							UI.TestableMessageBox("Function available for Custom Layout jobs only",
								Localizer.Str("Function available for Custom Layout jobs only"), Localizer.Str("Publishing Assistant"),
								MessageBoxButtons.OK, MessageBoxIcon.Stop);
							return;
						}
						UsageUtilities.TrackProjectUsage(doc.Preferences, "LibraryManager");
						doc.ShowLibraryManager();
					}
				}
			else
				throw new InvalidPADataException("You must have an InDesign document open in order to manage the libraries.",
					Localizer.Str("You must have an InDesign document open in order to manage the libraries."));
			}
		}
		/// ------------------------------------------------------------------------------------
		private static void ClickOpenPAJob()
		{
			// Any result other than Cancel refreshes the main form's buttons, so the commands for
			// a newly opened job appear.
			DialogResult result;
			using (OpenJobForm dlg = new OpenJobForm())
			{
				result = dlg.PAShowDialog();
			}
			if (result != DialogResult.Cancel)
				PAGlobal.PublishingAssistantForm.ShowHideButtons(null);
		}

		/// ------------------------------------------------------------------------------------
		private static void GoToReference()
		{ 
		// Despite their prefix, m_Doc and m_Refs are locals; m_Refs holds the chapter at index 0
		// and the verse at index 1, exactly as typed.
		PADocument m_Doc = null;
        string[] m_Refs = new string[2];


		// With no InDesign application object, this returns silently instead of throwing.
		if(PAGlobal.IDApp == null)
			return;
		if (PAGlobal.IDApp.Documents.Count > 0)
		{
				// The validation result is ignored; only whether m_Doc was filled matters for the
				// check below.
				ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out m_Doc, out PABook book);
		}
		if (m_Doc == null)
			throw new InvalidPADataException("You must have an InDesign document open in order to go to a reference.",
				Localizer.Str("You must have an InDesign document open in order to go to a reference."));

			UsageUtilities.TrackProjectUsage(m_Doc.Preferences, "GoTo");

			using (ChapterVerseForm dlg = new ChapterVerseForm())
			
			{
				// Cancel ends the command before any search or progress display.
				if (dlg.PAShowDialog() == DialogResult.Cancel)
				{
					return;
				}
				// The text is not parsed here; GoToRefWithProgress does all matching and verse
				// parsing.
				m_Refs[0] = dlg.TextBoxChapter.Text;
				m_Refs[1] = dlg.TextBoxVerse.Text;
				Trace.TraceInformation("~~~ Go to: {0}:{1}", m_Refs[0], m_Refs[1]);
			}
			// The search runs under a progress display with cancellation disabled, after the
			// dialog has been disposed.
			ProgressUtils.Execute(Localizer.Str("Searching..."), CancelModes.None, () => GoToRefWithProgress(m_Doc, m_Refs), false);
		}
		
		/// ------------------------------------------------------------------------------------
		public static void ClickRestoreDebugBackup()
		{
			// In test mode the archive path comes from the scripted input-box response, and both
			// the warning and the file dialog are skipped.
			if (UI.TestMode)
			{ BackupRestorer.Restore(UI.InputBoxResponse, null);
				return;
			}
			// Developers skip the overwrite warning; everyone else sees it before the file dialog
			// opens.
			if (!PADeveloper.IsDeveloper)
			{
				if (UI.TestableMessageBox("" +
				   "WARNING! The restore function does not validate file overwrites. Please do not " +
				   "continue unless you understand the consequences.",
				   Localizer.Str("WARNING! The restore function does not validate file overwrites. Please do not continue unless you understand the consequences."),
				   Localizer.Str("Publishing Assistant"),
				   MessageBoxButtons.OK, MessageBoxIcon.Stop) == DialogResult.Cancel)
				{ 
					
					return; 
				
				}

            }
			
			// The dialog accepts only existing zip files and starts in the last folder used for a
			// restore, or the settings directory when none is saved.
			using (OpenFileDialog fileDlg = new OpenFileDialog())
			{
				fileDlg.CheckFileExists = true;
				fileDlg.CheckPathExists = true;
				fileDlg.DefaultExt = "zip";
				fileDlg.Filter = "Zip Files|*.zip";
				string folder = PAGlobal.AppSettings.GetSetting("General", "lastRestoreFolder", PAGlobal.SettingsDirectory);
				fileDlg.InitialDirectory = folder;
				fileDlg.Title = Localizer.Str("Select File to Restore");

				// When a file is chosen it is restored and its folder is saved for next time; on
				// Cancel neither happens.
				if (fileDlg.PAShowDialog(PAGlobal.PublishingAssistantForm) != DialogResult.Cancel)
				{
					BackupRestorer.Restore(fileDlg.FileName, null);
					PAGlobal.AppSettings.SaveSetting("General", "lastRestoreFolder", FileUtils.GetFolderName(fileDlg.FileName));
				}
			}
			Cursor.Current = Cursors.Default;
		}

		/// ------------------------------------------------------------------------------------
		private static object ClickDebugBackup(bool isArchive)
		{
			// All three stay null when InDesign is not set or has no documents, and the backup
			// dialog is still opened with those nulls.
			PADocument doc = null;
			PABook book = null;
			Job job = null;
			if (PAGlobal.IDApp != null)
			{
				if (PAGlobal.IDApp.Documents.Count > 0)
					ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book, out job);
			}
			
			using (var dlg = new BackupJobForm(book, doc, job, isArchive))
			{
				// The hook exposes the open dialog to test code only while it is shown and is
				// cleared once the dialog closes.
				UI.BackupJobHook = dlg;
				dlg.PAShowDialog();
				UI.BackupJobHook = null;
			}
			Cursor.Current = Cursors.Default;
			return null;
		}

		/// ------------------------------------------------------------------------------------
		public object ResetIllustrationTags()
		{
			// This method takes care of initializing everything needed in the application
			// to get the work done.
			PADocument doc = null;
			// The document is looked up only when an InDesign application object exists and has
			// documents open; otherwise doc stays null and the check below throws.
			if (PAGlobal.IDApp != null)
			{
				if (PAGlobal.IDApp.Documents.Count > 0)
					ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out PABook book, out Job job);
			}
			if (doc == null)
				throw new InvalidPADataException("You must have a document open in order to reset the illustration tags.",
					Localizer.Str("You must have a document open in order to reset the illustration tags."));

			// Clear the label of rectangles marked "ok"
			var pageItems = doc.IDDoc.AllPageItems.IDToList();
			// Only rectangles labelled exactly "ok" are cleared; other page items and labels are
			// left unchanged.
			foreach (InDesign.Rectangle rect in pageItems.OfType<InDesign.Rectangle>().Where(rect => rect.Label == "ok"))
				rect.Label = "";
			Cursor.Current = Cursors.Default;
			return null;
		}

		#endregion

		#region Static Private Methods
		/// ------------------------------------------------------------------------------------
		private static void GoToRefWithProgress(PADocument m_Doc, string[] m_Refs)
		{
			// Only the first page's body frame is used, because its parent story holds the hidden
			// chapter markers searched below.
			InDesign.Page firstPage = m_Doc.IDDoc.Pages.IDFirst();
			IDTextFrame textFrame = IDUtilities.GetFrameByLabel("body", firstPage, true);
			if (textFrame == null)
			{
				var message = string.Format(
					"There needs to be a body frame on page {0}. You could try deleting the page or creating the document again.",
					firstPage.Name);
				var messageLoc = string.Format(
					Localizer.Str(
						"There needs to be a body frame on page {0}. You could try deleting the page or creating the document again."),
					firstPage.Name);
				throw new InvalidPADataException(message,messageLoc);
			}
			// Hidden chapter metadata entries are first narrowed to those whose contents contain
			// ":" followed by the chapter and "|".
			var tagList = textFrame.ParentStory
				.ExtractTextMetadata("HiddenChapter", new BreakingChanges(m_Doc.Preferences))
				.Where(x => x.Contents.Contains(":" + m_Refs[0] + "|")).ToList();
			TextMetadata found = null;
			foreach (var tm in tagList)
			{
				string data = tm.Data; // like 1|1|1
				// This is an exact match: for chapter 3, verse 16, data such as "3|16|1" contains
				// "3|16|".
				if (data.Contains(m_Refs[0] + "|" + m_Refs[1] + "|"))
				{
					found = tm;
					break;
				}
				// For a verse range, data "3|14-17|1" gives the field "14-17", so first is 14 and
				// last is 17, and verse 16 matches. The first matching entry in story order wins.
				if (data.Contains("-"))
				{
					int firstVerse = data.Split('|')[1].ParseFirstVerse();
					int lastVerse = data.Split('|')[1].ParseLastVerse();
					if (m_Refs[1].ParseInteger() >= firstVerse && m_Refs[1].ParseInteger() <= lastVerse)
					{
						found = tm;
						break;
					}
				}
			}
			if (found != null)
			{
				// A match with no parent page lies in text that is not placed on a page, so the
				// message below is shown instead of a selection.
				InDesign.Page page = found.StartOffset.MyParentPage();
				if (page != null)
				{
					// The page is made active and the marker's start offset replaces the current
					// selection, bringing the reference into view.
					page.MySetActivePage();
					IDO.Select(found.StartOffset, idSelectionOptions.idReplaceWith);
					return;
				}

				UI.TestableMessageBox("Reference not found in this document's visible text. Perhaps it is in some overflow text?",
					Localizer.Str("Reference not found in this document's visible text. Perhaps it is in some overflow text?"),
					Localizer.Str("Publishing Assistant"),
					MessageBoxButtons.OK, MessageBoxIcon.Stop);
				
			}
			else
			{
				// The reference is shown as chapter:verse, for example "3:16".
				var message = string.Format(
					"The requested chapter/verse ({0}) reference was not found.",
					m_Refs[0] + ":" + m_Refs[1]);
				var messageLoc = string.Format(
					Localizer.Str("The requested chapter/verse ({0}) reference was not found."),
					m_Refs[0] + ":" + m_Refs[1]);
				UI.TestableMessageBox(message, messageLoc, Localizer.Str("Go To Error"), MessageBoxButtons.OK, MessageBoxIcon.Stop);
			
			}
		}
		/// ------------------------------------------------------------------------------------
		public static void ResizeID()
		{
			// Nothing happens unless minimize or maximize is requested; when both are set,
			// maximize wins.
			if (!(PAGlobal.MinimizeID || PAGlobal.MaximizeID))
				return;
			int showCommand = PAGlobal.MaximizeID ? 3 : 6; // SW_MAXIMIZE : SW_MINIMIZE
		
				// Only the first running InDesign process found is resized; with none, nothing
				// happens.
				var idProc = IDUtilities.LookForRunningIDProcesses().FirstOrDefault();
				if (idProc != null)
				{
					// Focus is moved to InDesign only before maximizing.
					if(PAGlobal.MaximizeID)
					WindowUtilities.SetFocusToId();
				WindowUtilities.ShowWindow(idProc.MainWindowHandle, showCommand);
				}
			
		}

		/// ------------------------------------------------------------------------------------
		public static bool IsIDMinimized()
		{
			// This defaults to true, so when no InDesign process is found the method reports
			// InDesign as minimized.
			bool showCommand = true;
		
				var idProc = IDUtilities.LookForRunningIDProcesses().FirstOrDefault();
				if (idProc != null)
				return WindowUtilities.IsIconic(idProc.MainWindowHandle);
			
			return showCommand;
		}

		/// ------------------------------------------------------------------------------------
		public static void ShowHelpOnMeasurementUnits()
		{
			// The English text joins its lines with spaces while the localized text uses CRLF
			// breaks; both are passed to TestableMessageBox.
			string helpTextEnglish =
				"All Publishing Assistant measurement specification fields " +
				"will accept input in the following units:" + " " +
				"   a) millimeters: entered as 13mm or 13 mm" + " " +
				"   b) points: entered as 9pt or 9 pt" + " " +
				"   c) picas & points: entered as 1p9" + " " +
				"   d) inches: entered as .5in or .5 in" + " " +
				"The default measurement system is displayed in " +
				"the help for each specification." + " " +
				"(Hover over each box for a description.)";
			string m_helpText =
				Localizer.Str("All Publishing Assistant measurement specification fields " +
							  "will accept input in the following units:") + "\r\n" +
				Localizer.Str("   a) millimeters: entered as 13mm or 13 mm") + "\r\n" +
				Localizer.Str("   b) points: entered as 9pt or 9 pt") + "\r\n" +
				Localizer.Str("   c) picas & points: entered as 1p9") + "\r\n" +
				Localizer.Str("   d) inches: entered as .5in or .5 in") + "\r\n" +
				Localizer.Str("The default measurement system is displayed in " +
							  "the help for each specification.") + "\r\n" +
				Localizer.Str("(Hover over each box for a description.)");

			UI.TestableMessageBox(helpTextEnglish, m_helpText, Localizer.Str("Publishing Assistant"),
				MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		/// ------------------------------------------------------------------------------------
		public static object RebuildMarginalVerses(OperationOptions options)
		{
			// This method takes care of initializing everything needed in the application
			// to get the work done.
			InDesign.Page selectedPage = null;
			// The caller's options object is changed in place and forced to single-page mode.
			options.OnePageOnly = true;
			DebugUtilities.LogKeys("RebuildMarginalVerses", false, false, false);

			// When InDesign is not running, nothing happens and null is returned.
			if (IDUtilities.IsIDAppRunning())
			{
				// do this invalidate and reload check so we make sure we are up to date after prior
				// operations have occurred!
				if (PAGlobal.IDApp.Documents.Count > 0)
				{
					if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation
						(out PADocument doc, out PABook book))
					{
						UsageUtilities.TrackProjectUsage(doc.Preferences, "RebuildMarginalVersesPage");
						// Only the selected page is rebuilt; without a selected page nothing is
						// rebuilt and null is returned.
						selectedPage = IDUtilities.GetSelectedPage(doc, true);
						if (selectedPage != null)
							doc.DoRebuildMarginalVerses(selectedPage, options);
					}
				}
				else
					throw new InvalidPADataException("You must have an InDesign document open in order to rebuild the marginal verses.",
						Localizer.Str("You must have an InDesign document open in order to rebuild the marginal verses."));
			}

			return selectedPage;
		}

		/// ------------------------------------------------------------------------------------
		public static object RebuildMarginalVersesAll(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
			
		{
			// This method takes care of initializing everything needed in the application
			// to get the work done.
			PADocument doc = null;
			PABook book = null;
			// Holding Alt turns on stepping through the remaining documents of the book.
			options.ContinueToNextBook = altKey;
			DebugUtilities.LogKeys("RebuildMarginalVersesAll", false, false, options.ContinueToNextBook);

			if (!IDUtilities.IsIDAppRunning())
				return null;
			// do this invalidate and reload check so we make sure we are up to date after prior
			// operations have occurred!
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "RebuildMarginalVersesPages");
					// Each pass rebuilds the selected page of the current document and makes it
					// active; with Alt held, the current document is closed and the next one in
					// the book is opened, until no next document remains.
					while (true)
					{
						InDesign.Page selectedPage = IDUtilities.GetSelectedPage(doc, true);
						if (selectedPage != null)
						{
							doc.DoRebuildMarginalVerses(selectedPage, options);
							selectedPage.MySetActivePage();
						}
						// Cancellation is checked once per document, after its rebuild.
						CancelUtilities.CheckCancel();
						if (!options.ContinueToNextBook) break;
						// A copy is passed by ref, so doc is replaced only when a next document
						// was actually opened.
						PADocument ndoc = doc;

						if (!IDUtilities.CloseCurrentAndOpenNextDocInBook(ref ndoc, ref book, null)) break;
						doc = ndoc;
					}
				}
			}
			else
				throw new InvalidPADataException("You must have an InDesign document open in order to rebuild the marginal verses.",
					Localizer.Str("You must have an InDesign document open in order to rebuild the marginal verses."));
			// Single-document mode returns the last document processed; book mode returns the
			// InDesign book.
			if (!options.ContinueToNextBook)
				return doc?.IDDoc;
			return book?.IdBook;
		}
	
		private static object CreateIllustrationReport()
		{
			DebugUtilities.LogKeys("CreateIllustrationReport", false, false, false);
			if (!IDUtilities.IsIDAppRunning())
				return null;
			// showMessage only records whether a report was produced, and the message appears when
			// it was not.
			bool showMessage = false;
			if (PAGlobal.IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job job))
			{
				CreateIllustrationReportLoop(doc, book, job);
				showMessage = true;
			}
			if (!showMessage)
			UI.TestableMessageBox("You must have a document open in order to create an illustration report.",
					Localizer.Str("You must have a document open in order to create an illustration report."),
					Localizer.Str("Publishing Assistant"),
					 MessageBoxButtons.OK, MessageBoxIcon.Stop);
			return null;
		}
		static void CreateIllustrationReportLoop(PADocument doc, PABook book, Job job)
		{
			// The path is built by GetCyclicFileName from the job directory, the base name
			// IllustrationReport and the csv extension.
			var path = PathUtils.GetCyclicFileName(
					System.IO.Path.Combine(job.JobDirectory, "IllustrationReport"),"csv" );
			// The header row has ten quoted columns, and each harvested row must follow the same
			// order.
			string template = "\"Document\",\"Description\",\"File name\",\"Size\",\"Location\",\"Copyright\",\"Caption\",\"Reference\",\"Page\",\"Sort\"\r\n";
			string contents = template;
			// Harvest state is initialized once, before the book's documents are looped through.
			doc.InitializeIllustrationHarvest();
			IDUtilities.LoopThroughAcceptableBookDocuments(doc.IDDoc.FullName, book, "Collecting illustration information",
				Localizer.Str("Collecting illustration information"), 
				(d) =>
				{
					// Each acceptable document appends its rows, in loop order, to one growing
					// string.
					contents += d.HarvestIllustrationInformation();});
		
			// The file is written as UTF-8 with a byte order mark.
			File.WriteAllText(path, contents, new UTF8Encoding(true));
			// The report is opened in an application only outside test mode and only if the file
			// exists.
			if (!UI.TestMode && File.Exists(path))
				ShellUtilities.OpenFileInApplication(path, job.JobDirectory, "");
		}
		bool EditJobSpecifications()
		{
			Job job = null;
			Cursor.Current = Cursors.WaitCursor;

			// The shared cancel flag is reset so an earlier cancel does not affect this command.
			CancelUtilities.ProgressCancel = false;

			// This method takes care of initializing everything needed in the application
			// to get the work done.
			if (IDUtilities.IsIDAppRunning())
			{
				// A job can be found from an open document or an open book; otherwise job stays
				// null and the dialog opens without one.
				if (PAGlobal.IDApp.Documents.Count > 0  || PAGlobal.IDApp.Books.Count > 0)
					ActiveCacheUtilities.ValidateAndGetActiveJobLocation(out job);
			}
			
			DialogResult result;
			using (JobSpecificationsForm frm = new JobSpecificationsForm(job))
			{
				UI.JobSpecificationsHook = frm;
				result = frm.PAShowDialog();
				UI.JobSpecificationsHook = null;
			}

			// Reset the buttons so they display correctly!
			if (job != null )
			{ 
				// After the dialog closes, specs are reloaded from disk when the specs file
				// exists, so the buttons reflect what was saved.
				if(System.IO.File.Exists(PathUtilities.GetJobSpecsPath(job.JobDirectory)))
					job.JobSpecs = new JobSpecs(job.JobName, job.ScrText, false);
				if (job.JobSpecs != null)
				ShowHideButtons(job);
			}
			Cursor.Current = Cursors.Default;
			// Only DialogResult.No gives false; OK, Cancel and every other result give true.
			return !(result == DialogResult.No);
		}
		/// ------------------------------------------------------------------------------------
		public static object ClickAddAllPages(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;
			// Ctrl leaves overflows, and Shift turns off library content; Alt is only logged.
			bool leaveOverflows = controlKey;
			options.UseLibraryContent = !shiftKey;
			DebugUtilities.LogKeys("ClickAddAllPages", !options.UseLibraryContent, leaveOverflows, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "AddPages");
					// characterCount starts as the total characters in the body frames of all
					// pages, and it becomes the progress numerator.
					int characterCount = doc.IDDoc.Pages.IDToList().Select(x => IDUtilities.GetBodyFrames(x))
						.Sum(x => x.Sum(y => y.Characters.Count));
					var frames = IDUtilities.GetBodyFrames(doc.IDDoc.Pages.IDLast());
					if (!frames.Any())
						throw new InvalidPADataException("The last page of this document does not have any body frames. You should delete it.",
							Localizer.Str("The last page of this document does not have any body frames. You should delete it."));
					// oldCharacters is the length of the story in the last page's last body frame,
					// used as the 100 percent mark.
					int oldCharacters = frames.Last().ParentStory.Characters
						.Count;
					InDesign.Page page = doc.IDDoc.Pages.IDLast();
					// Automatic pagination is off while pages are added one by one, and it is
					// turned back on after the loop.
					book.AutomaticPagination = false;
					doc.DebugSave();
					using (var progress = ProgressForm.Reinitialize()) // done so there is no progress bar when opening doc
					{
						progress.Show();
						progress.ProgressSetMax(100, "Adding Pages...", Localizer.Str("Adding Pages..."));
						var textFrame = IDUtilities.GetFrameByLabel("body", page, true);
						// Pages keep being added while the last page's body frame has text and
						// still overflows.
						while (textFrame.IDContents() != "" && textFrame.Overflows)
						{
							// For example, 2000 characters placed out of a 10000-character story
							// gives 20 percent; the value is capped at 100.
							progress.ProgressSetValue(Math.Min(Convert.ToInt32(((double)characterCount / (double)oldCharacters) * 100), 100), false);
							// After each page is added, the new last page is read again and its
							// body characters are added to the running count.
							doc.AddPage(leaveOverflows, options.SetOnePageOnly(true));
							page = doc.IDDoc.Pages.IDLast();
							characterCount += IDUtilities.GetBodyFrames(page).Sum(x => x.Characters.Count);
							CancelUtilities.CheckCancel();
							textFrame = IDUtilities.GetFrameByLabel("body", page, true);
						}
					}
					book.AutomaticPagination = true;
				}
			}
			else
				throw new InvalidPADataException("You must have an InDesign document open in order to add pages.",
					Localizer.Str("You must have an InDesign document open in order to add pages."));
			return doc?.IDDoc;
		}
		/// ------------------------------------------------------------------------------------
		protected static object ClickAddPage(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;
			// Library content and one-page mode are always used, whatever the Shift and Alt keys
			// are.
			options.UseLibraryContent = true;
			options.OnePageOnly = true;
			bool leaveOverflows = controlKey;
			DebugUtilities.LogKeys("ClickAddPage", false, leaveOverflows, false);

			if (!IDUtilities.IsIDAppRunning())
				return null;
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if(ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "AddPage");
					// A page is only added when a page is selected.
					if (IDUtilities.GetSelectedPage(doc, false) != null)
					{
						doc.DebugSave();
						doc.AddPage(leaveOverflows, options); //by default doesn't leave overflows. Ctrl+K leaves them.
						// Automatic pagination is turned on only after a page was actually added.
						book.AutomaticPagination = true;
					}
				}
			}
			else
				throw new InvalidPADataException("You must have an InDesign document open in order to add a page.",
					Localizer.Str("You must have an InDesign document open in order to add a page."));

			// The document's last page is returned, or null when no document was validated.
			return doc?.IDDoc.Pages.IDLast();
		}
		
		/// ------------------------------------------------------------------------------------
		public static object ClickAdjustAll(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			// Shift logs errors, Ctrl resets pages first and Alt continues through the book;
			// InAdjust is always set.
			options.LogErrors = shiftKey;
			options.ResetPagesFirst = controlKey;
			options.ContinueToNextBook = altKey;
			options.InAdjust = true; //we won't have time to clean up after rebuilds.
			DebugUtilities.LogKeys("ClickAdjustAll", options.LogErrors, options.ResetPagesFirst, options.ContinueToNextBook);
			// All the work and the return value come from AdjustNotesAllPgs using these options.
			return AdjustNotesAllPgs(options);
		}
		
		/// ------------------------------------------------------------------------------------
		private static object ClickRebuildGutterRuleAll(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			options.ContinueToNextBook = altKey;
			// Gutter rules are rebuilt in multi-page mode for each selected page.
			options.OnePageOnly = false;
			//here because we need to call rebuild in bulk through the book and we don't want to override
			//the same options object as later
			DebugUtilities.LogKeys("ClickRebuildGutterRuleAll", false, false, options.ContinueToNextBook);

			if (!IDUtilities.IsIDAppRunning())
				return null;
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences,"RebuildRulePages");
					while (true)
					{
						InDesign.Page selectedPage = IDUtilities.GetSelectedPage(doc, true);
						if (selectedPage != null)
						{
							// A false result from the rebuild stops the loop at once, before the
							// cancel check and the move to the next document.
							if (!doc.DoRebuildGutterRules(selectedPage, options))
								break;
							selectedPage.MySetActivePage();
						}
						CancelUtilities.CheckCancel();
						if (!options.ContinueToNextBook) break;
						PADocument ndoc = doc;
						if (!IDUtilities.CloseCurrentAndOpenNextDocInBook(ref ndoc, ref book, null)) break;
						doc = ndoc;
					}
				}
			}
			else
				throw new InvalidPADataException("You must have an InDesign document open in order to rebuild the gutter rules.",
					Localizer.Str("You must have an InDesign document open in order to rebuild the gutter rules."));
			// Null is always returned, whatever was rebuilt.
			return null;
		}
		#endregion
	}
}
