/*
 * Gives each window built on this abstract form a shared menu strip with Project, View and Tools
 * menus, and keeps those menus in step with the window's current project. UpdateMenuStatus reads
 * ScriptureText and WindowCategory, derives boolean flags from them, and sets each item's
 * visibility, enabled state, label and pill. Click handlers read the current text, usually save
 * pending edits first through GetSavedText or PersistChanges, and then ask the IParatextAccess
 * service from DependencyLookup to create or show the matching window. The constructor registers
 * window-wide shortcuts, builds the menu items, and defers plugin menu setup until loading has
 * finished on the UI thread. Some handlers repeat conditions that UpdateMenuStatus also tests, so
 * the two must be changed together.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using static NetLoc.Localizer;
using Paratext.Data;
using Paratext.Base.Themes;
using Paratext.Data.Checking;
using Paratext.Data.Find;
using Paratext.Data.Repository;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.ProjectProgress;
using Paratext.Data.Terms;
using Paratext.Data.Users;
using Paratext.Base.CommonForms;
using Paratext.SubsystemInterfaces;
using Paratext.Base.ProjectProgress;
using SIL.Scripture;
using static System.Linq.Enumerable;
using SIL.Keyboarding;
using SIL.Windows.Forms.Keyboarding;
using Paratext.Base.Keyboarding;
using Microsoft.VisualBasic;
using Paratext.Data.Interlinear;
using Paratext.Base.MegaMenu;
using Paratext.Base.SafeMode;
using PtxUtils;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;
using WeifenLuo.WinFormsUI.Docking;
using Paratext.Base.Plugins;
using PtxUtils.Progress;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// A form based on <see cref="ParatextWindow"/> that supports plugin menus.
	/// </summary>
	[TypeDescriptionProvider(typeof(AbstractControlDescriptionProvider<ParatextWindowWithMenus, Form>))]
	public abstract class ParatextWindowWithMenus : ParatextWindow, IUpdateMenus, IDragDockValid
	{
		/// <summary>
		/// Set once in the constructor from the designer text and only read afterwards.
		/// UpdateMenuStatus formats BaseProjectName into its {0} placeholder on every call.
		/// </summary>
		private string openBaseProjectLabel;
		/// <summary>
		/// Designer component container. Dispose releases it only when it is non-null.
		/// </summary>
		private IContainer components;

		#region Specific Menus
		#region Tools
		/// <summary>
		/// Pending edits are not saved first. The quick window opens at the main window's reference
		/// rather than at this window's own Reference.
		/// </summary>
		private void quickReferenceToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (ScriptureText == null)
				return;
			var scrText = ScriptureText;
			MainWindow.BaseWindows.OpenQuickModeWindow(scrText, MainWindow.Reference);
		}

		/// <summary>
		/// This inlines the same null-and-save check that GetSavedText performs, then hands over
		/// this window's reference and scrolling group so the word list follows this window.
		/// </summary>
		public void wordListSpellCheckToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Pending edits are saved first. If saving fails, the tool is not opened.
			if (ScriptureText == null || !ScriptureText.PersistChanges(false))
				return;
			DependencyLookup.Get<IParatextAccess>()
				.DisplayWordlistWindow(ScriptureText, Reference, ScrollingGroup);
		}

		/// <summary>
		/// The two bundle handlers differ only in the title argument, which is null here, and in
		/// the TextBundleMode value. The window is shown modally, so the handler returns only after
		/// it closes.
		/// </summary>
		private void uiCreateUSXTextBundle_Click(object sender, EventArgs e)
		{
			var textBundleWindow = DependencyLookup.Get<IParatextAccess>()
				.CreateTextBundleWindow(ScriptureText, null, TextBundleMode.StandardText);
			textBundleWindow.ShowModalWindow();
		}

		private void uiCreateDBLResourceBundle_Click(object sender, EventArgs e)
		{
			// The title is passed through Str so that it is localized, whereas the text-bundle
			// handler passes no title at all.
			var textBundleWindow = DependencyLookup.Get<IParatextAccess>()
				.CreateTextBundleWindow(ScriptureText, Str("Create DBL Paratext Resource Bundle"), TextBundleMode.ResourceBundle);
			textBundleWindow.ShowModalWindow();
		}

		/// <summary>
		/// Unlike most handlers here, this one neither checks for a null text nor saves pending
		/// edits. It passes an empty string and two default VerseRef values, followed by this
		/// window's reference, text and scrolling group.
		/// </summary>
		private void dravilixlTermsMenuItem_Click(object sender, EventArgs e)
		{
			DependencyLookup.Get<IParatextAccess>().DisplayDravilixlTermsWindow("", new VerseRef(), new VerseRef(),
				Reference, ScriptureText, ScrollingGroup);
		}

		private void parallelPassagesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// GetSavedText returns null when there is no text or when saving fails. Either way the
			// window is not opened.
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;
			DependencyLookup.Get<IParatextAccess>().DisplayParallelPassagesWindow(scrText, ScrollingGroup, Reference);
		}

		/// <summary>
		/// The book number of this window's current reference is used to choose the interlinear
		/// setup, so the result depends on where the user is positioned.
		/// </summary>
		private void uiFileOpenInterlinear_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;
			// Get Interlinearizer to use.
			InterlinearSetup setup =
				DependencyLookup.Get<IParatextAccess>().SetupInterlinear(this, scrText, Reference.BookNum);
			// If user cancelled, or Interlinear plugin is unavailable, just return
			if (setup != null)
			{
				// The window opens at this window's reference and joins its scrolling group, so
				// navigation stays linked.
				DependencyLookup.Get<IParatextAccess>().DisplayInterlinearWindow(scrText, setup, Reference, ScrollingGroup);
			}
		}

		/// <summary>
		/// Handle show canons menu item.
		/// </summary>
		private void uiProjectCanons_Click(object sender, EventArgs e)
		{
			// Pending edits are saved before the canons window opens, so it reads the saved state
			// of the project.
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;

			// The modal window is disposed as soon as it closes.
			using (IModalWindow canonsWindow = DependencyLookup.Get<IParatextAccess>().CreateCanonsWindow(scrText))
				canonsWindow.ShowModalWindow(this);
		}

		/// <summary>
		/// The first alert appears both when no text is open and when saving pending edits fails,
		/// and in both cases it uses the no-project wording.
		/// </summary>
		private void openBibleModuleToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			if (scrText == null || !scrText.PersistChanges(false))
			{
				Alert.Show(Str("You do not have a project open.\r\n\r\n" +
					"In order to open a Bible module you must have permission to edit one or more extra books (XXA-XXG)."), Str("Paratext"));
				return;
			}
			// The checks run in a fixed order, and each rejection shows its own reason with the
			// same closing advice.
			if (!scrText.Settings.TranslationInfo.Type.IsScripture())
			{
				Alert.Show(string.Format(
					Str("Project {0} is not a Scripture project.\r\n\r\n" +
						"In order to open a Bible module you must have permission to edit one or more extra books (XXA-XXG)."), scrText.Name), Str("Paratext"));
				return;
			}
			if (scrText.IsProtectedText)
			{
				Alert.Show(string.Format(
					Str("Project {0} is a resource.\r\n\r\n" +
						"In order to open a Bible module you must have permission to edit one or more extra books (XXA-XXG)."), scrText.Name), Str("Paratext"));
				return;
			}
			// Extra book IDs are converted to book numbers for the permission check. An
			// administrator passes even with no edit permission on any extra book.
			if (!Canon.ExtraBooks.Any(b => scrText.Permissions.CanEdit(Canon.BookIdToNumber(b)))
				&& !scrText.Permissions.AmAdministrator)
			{
				Alert.Show(string.Format(
					Str("You do not have permission to edit any extra books (XXA-XXG) in project {0}.\r\n\r\n" +
						"In order to open a Bible module you must have permission to edit one or more extra books (XXA-XXG)."), scrText.Name), Str("Paratext"));
				return;
			}
			// This is reached only after all four checks have passed. The window is modal and is
			// disposed when it closes.
			using (IModalWindow bibleModuleWindow = DependencyLookup.Get<IParatextAccess>().CreateBibleModuleWindow(scrText))
				bibleModuleWindow.ShowModalWindow(this);
		}

		/// <summary>
		/// The project is saved before extraction. If saving fails, no file dialog is shown.
		/// </summary>
		private void extractCrossReferencesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			if (!scrText.PersistChanges(false))
				return;
			// The dialog adapter is disposed at the end of the block, after the extraction and any
			// error listing have finished.
			using (var saveFileDialog = new SaveFileDialogAdapter())
			{
				saveFileDialog.AddExtension = true;
				// The label comes from Str and is localized, while the *.xrf pattern after the bar
				// is fixed, so the filter always matches .xrf files.
				saveFileDialog.Filter = Str("Cross Reference files") + "|*.xrf";
				// The dialog starts in the cross-reference folder under the shared settings
				// directory. The folder name comes from IParatextAccess.
				saveFileDialog.InitialDirectory = Path.Combine(ScrTextCollection.SettingsDirectory,
					DependencyLookup.Get<IParatextAccess>().CrossReferenceFolderName);

				if (saveFileDialog.ShowDialog(this) == DialogResult.OK)
				{
					// The lambda fills errors through the out parameter, and errors is read after
					// Execute returns. If no manager is produced, nothing is saved, but any
					// reported errors are still listed.
					List<VerseListItem> errors = null;
					// The file name is copied into a local so the lambda does not read from the
					// dialog itself.
					string fileName = saveFileDialog.FileName;
					ProgressUtils.Execute(Str("Extracting cross references..."), () =>
					{
						ICrossReferencesManager manager =
							DependencyLookup.Get<IParatextAccess>().GetCrossReferencesManager(scrText, out errors);
						if (manager == null)
							return;

						manager.Save(fileName);
					});

					// Extraction errors open in the shared list window as a new result set tied to
					// this project.
					if (errors != null && errors.Count > 0)
					{
						// Passing true to FindOrCreateListWindow controls how the shared list
						// window is found or created. NewSet replaces any results it already
						// shows.
						IListWindow listWindow = MainWindow.BaseWindows.FindOrCreateListWindow(true);
						listWindow.LoadFindResults(new DefaultVerseListHandler(Str("Errors extracting cross references"),
							VerseListType.AmbClash), errors, ListWindowLoadType.NewSet, scrText, this);
					}
				}
			}
		}

		/// <summary>
		/// The project is saved before the options form opens. If saving fails, nothing happens.
		/// </summary>
		private void insertCrossReferencesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			if (!scrText.PersistChanges(false))
				return;
			// The form stays alive throughout this block. Its DeleteExisting and
			// RemoveMissingTargets options are read inside the progress lambda.
			using (var form = DependencyLookup.Get<IParatextAccess>().CreateInsertCrossReferencesWindow(scrText))
			{
				if (form.ShowModalWindow(this) == AlertResult.Ok)
				{
					ProgressUtils.Execute(() =>
					{
						// Commits before and after insertion place the change between two history
						// points. If the first commit fails, nothing is inserted and the second
						// commit is skipped.
						var versionedText = VersioningManager.Get(scrText);
						if (!versionedText.Commit(Str("Before inserting cross references"), true, false))
							return;
						// Both options come from the form the user just confirmed. Changing the
						// order of the commits around this call would break the before/after
						// pairing in project history.
						form.ReferencesManager.InsertCrossReferences(form.DeleteExisting, form.RemoveMissingTargets);
						versionedText.Commit(Str("After inserting cross references"), true, false);
					});
				}
			}
		}

		/// <summary>
		/// The difference window is found or created for this text and fully configured before
		/// ShowWindow makes it visible as a floating window.
		/// </summary>
		private void uiToolsCompareTexts_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			if (scrText == null || !scrText.PersistChanges(false))
				return;
			IDifferencesWindow window = MainWindow.BaseWindows.FindOrCreateDifferenceToolWindow(scrText, false);
			// The scrolling group is set before Setup so the window is linked to this window's
			// group from the start. The reference is then applied after Setup.
			window.ScrollingGroup = ScrollingGroup;
			window.Setup(scrText, Reference);
			window.Reference = Reference;
			MainWindow.BaseWindows.ShowWindow(window, OpenAsType.Floating);
		}

		private void converterToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The current project is saved before its "2" counterpart is looked up.
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;
			// The comparison target is found by appending "2" to the project name. For example,
			// project "ABC" is compared with "ABC2". If that project does not exist, an alert is
			// shown.
			var compareToName = scrText.Name + "2";
			var compareTo = ScrTextCollection.Find(compareToName);
			if (compareTo == null)
			{
				Alert.Show(String.Format(Str("{0} project does not exist"), compareToName));
				return;
			}
			// The converter receives the main window's reference, not this window's own Reference.
			// It is shown without an owner and without waiting.
			var converter = DependencyLookup.Get<IParatextAccess>().CreateConverterWindow(scrText, compareTo, MainWindow.Reference);
			converter.Show();
		}

		/// <summary>
		/// The text is passed as it stands, with no null check and no save first. The modal window
		/// is disposed when it closes.
		/// </summary>
		private void insertMissingOriginReferencesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			using (var insertOriginsWindow = DependencyLookup.Get<IParatextAccess>().CreateInsertOriginReferencesWindow(ScriptureText))
				insertOriginsWindow.ShowModalWindow(this);
		}

		private void removeAllNonbreakingSpacesFromProjectToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Passing false selects the plain replacement. The handler below passes true for the
			// variant whose menu text says tildes are kept.
			DependencyLookup.Get<IParatextAccess>().NoBreakSpacerReplace(ScriptureText, false);
		}

		private void replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			DependencyLookup.Get<IParatextAccess>().NoBreakSpacerReplace(ScriptureText, true);
		}

		private void standardizeWhitespaceToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// There is no null check here. The handler relies on the menu item being reachable
			// only when a text is open.
			ScrText scrText = ScriptureText;
			// A text that is not writable is skipped silently, before the delegated-text message.
			if (!scrText.FileManager.IsWritable)
				return;

			// For a delegated text, the alert names both this project and the base project that
			// actually holds the text.
			if (scrText.Settings.DelegatedText)
			{
				string message = Str("Scripture text for the {0} project is read from its base project ({1}) and that text cannot be directly modified.");
				Alert.Show(this, string.Format(message, scrText.Name, scrText.Settings.TranslationInfo.BaseProjectName), Str("Paratext"));
				return;
			}

			ProgressUtils.Execute(() =>
			{
				// Collects the IDs of skipped books, for example "GEN", "EXO", for the single
				// warning shown after the loop.
				List<string> bookIdsNotEditted = new List<string>();
				// The progress total is the number of books present, with one step per book
				// written.
				using (var progress = Progress.Mgr.StartTask(0, scrText.Settings.BooksPresentSet.Count, Str("Standardizing whitespace...")))
				{
					// Each book is read, normalized and written back before the next one is
					// touched, so a failure partway through leaves the earlier books already
					// rewritten.
					foreach (var bookNum in scrText.Settings.BooksPresentSet.SelectedBookNumbers)
					{
						// Books the user cannot write are collected and reported together after
						// the loop rather than stopping the run.
						if (!scrText.Writable(bookNum))
						{
							bookIdsNotEditted.Add(Canon.BookNumberToId(bookNum));
							continue;
						}

						// The reference uses chapter 1, verse 1 in the project's own
						// versification, and it is used only to locate the book for GetText.
						var bookRef = new VerseRef(bookNum, 1, 1, scrText.Settings.Versification);
						var text = scrText.GetText(bookRef, false);
						var normalized = UsfmToken.NormalizeUsfm(scrText, bookNum, text);
						// The normalized text replaces the book's text. The book number comes from
						// the same reference used to read it.
						scrText.PutText(bookRef.BookNum, 0, true, normalized, null);
						// Skipped books never call Incr. For example, with 66 books present and 2
						// of them unwritable, the bar advances 64 steps out of a total of 66.
						progress.Incr();
					}
				}

				// The skipped-books warning is shown only when at least one book could not be
				// edited.
				if (bookIdsNotEditted.Count > 0)
				{
					string formattedMessage = Str("The following books were skipped because you cannot edit them: {0}");
					// The warning is raised inside the progress lambda, after the whole loop has
					// finished, and lists the skipped IDs separated by commas.
					Alert.Show(this, string.Format(formattedMessage, string.Join(", ", bookIdsNotEditted)), Str("Paratext"), AlertButtons.OK, AlertLevel.Warning);
				}
			});
		}

		private void mergeStudyBibleProjectsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// No null check or save happens before the merge window opens. It is modal and is
			// disposed on close.
			using (var studyBibleForm = DependencyLookup.Get<IParatextAccess>().CreateStudyBibleWindow(ScriptureText))
				studyBibleForm.ShowModalWindow(this);
		}

		private void uiToolsAdvancedConvertProject_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			// Conversion requires the project directory to be a Mercurial repository.
			if (!Hg.Default.IsRepository(scrText.Directory))
			{
				Alert.Show(Str("Project " + scrText.Name + " does not have any project history, so it cannot be converted."));
				return;
			}
			// WarnIfNotAdministrator runs first because of short-circuiting, so a
			// non-administrator always sees the warning. Holding Shift alone then lets the
			// conversion go ahead anyway.
			if (!scrText.Permissions.WarnIfNotAdministrator() && ControlExtensions.PortableModifierKeys != Keys.Shift)
			{
				return;
			}
			// The convert window is shown modally with this form as owner. It is reached only
			// after both checks above have passed.
			var convertIt = DependencyLookup.Get<IParatextAccess>().CreateConvertProjectWindow(scrText);
			convertIt.ShowModalWindow(this);
		}

		private void uiToolsAdvancedMigrateStudyBible_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			// Migration applies only to Study Bible projects; anything else returns silently.
			if (scrText == null || !scrText.Settings.IsStudyBible)
				return;

			// The access service is fetched once and reused for the check, the warning text and
			// the window creation.
			var ptAccess = DependencyLookup.Get<IParatextAccess>();
			// Any stops at the first book that fails the chapter/verse check. One warning covers
			// all books.
			if (scrText.Settings.BooksPresentSet.SelectedBookNumbers.Any(bookNum => ptAccess.CVCheck(scrText, bookNum)))
			{
				AlertResult checkResult = Alert.Show(
					ptAccess.CVCheckWarningMsg + Str("\r\n\r\nDo you want to continue anyway?"),
					Str("Chapter/Verse Numbers Check"),
					AlertButtons.YesNo, AlertLevel.Warning);
				// Only an explicit Yes continues. Closing the prompt aborts the migration.
				if (checkResult != AlertResult.Yes)
					return;
			}
			// The window opens either when every book passes the check or when the user answers
			// Yes to the warning.
			using (var migrateWindow = ptAccess.CreateMigrateStudyBibleWindow(scrText))
				migrateWindow.ShowModalWindow(this);
		}

		private void uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat_Click(object sender, EventArgs e)
		{
			var scrText = GetSavedText();
			var result = CustomDualButtonForm.Show(String.Format(Str("Before updating, make sure that you have received any changes from all other team members " +
				"and that the entire team has installed Paratext version {0} or later " +
				"so that they will be able to open the updated project."), ParatextInfo.MinParatextVersionSupportingAdjacentAdditionsOrdering.ToString(2)),
				Str("Paratext"), Str("Update project for entire team"), Str("Cancel"), AlertLevel.Warning);

			// Only the "Update project for entire team" button returns Yes. Cancel or closing the
			// dialog stops here.
			if (result != DialogResult.Yes)
				return;

			// The migration runs only after the explicit team confirmation above.
			DependencyLookup.Get<IParatextAccess>().StudyBibleMigrateAndConfirm(scrText);
		}

		private void uiToolsAdvancedPublishToDBL_Click(object sender, EventArgs e)
		{
			// This is a non-modal wizard owned by this form. Its menu item is always hidden by
			// UpdateMenuStatus.
			var publishWindow = DependencyLookup.Get<IParatextAccess>().CreatePublishWizardWindow(ScriptureText, Str("Create DBL Audio Bundle"));
			publishWindow.Show(this);
		}

		private void exportProjectToUSXToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Export runs on saved content only. A failed save means the export window never
			// opens.
			var scrText = GetSavedText();
			if (scrText == null)
				return;
			using (IModalWindow exportUsxWindow = DependencyLookup.Get<IParatextAccess>().CreateExportUsxWindow(scrText))
				exportUsxWindow.ShowModalWindow(this);
		}

		private void sendReceiveThisProjectToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = GetSavedText();
			if (scrText == null)
				return;
			// The send/receive selection contains exactly one entry, the GUID of this project, so
			// other projects are not included.
			DependencyLookup.Get<IParatextAccess>().PerformSendReceive(null, false, false, new SRProjectSelectionOptions(new List<HexId> { scrText.Guid }, true, true, false));
		}

		private void downloadThisResourceToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = GetSavedText();
			if (scrText == null)
				return;
			// The service is looked up on each click, because it may be missing.
			var resourceStatus = DependencyLookup.Get<IResourceStatus>();
			// The resource status service may be unregistered, in which case nothing is
			// downloaded.
			if (resourceStatus == null)
				return;
			var resource = resourceStatus.GetResourceByScrText(scrText);
			DependencyLookup.Get<IParatextAccess>().PerformDownloadResource(null, resource);
		}
		/// <summary>
		/// The item is visible only when BaseProjectName is non-empty, as set by UpdateMenuStatus.
		/// The base project opens at a default reference.
		/// </summary>
		private void openBaseProjectToolStripMenuItem_Click(object sender, EventArgs e)
		{
			MainWindow.BaseWindows.FindOrCreateTextWindow(BaseProject, new VerseRef(), false, true);
		}

		private void OpenRenderingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			// A Marble window tracks another project, and renderings follow that tracked project
			// rather than the window's own text.
			var marbleWindow = this as IMarbleWindow;
			if (marbleWindow != null)
				scrText = marbleWindow.TrackedProject;

			Enum<ScrollGroup> scrollGroup;
			// With no project, the user picks exactly one. The renderings window then uses scroll
			// group A, because no source window supplies one.
			if (scrText == null)
			{
				using (var selectDlg = new SelectScrTextsForm(Str("Select Project to Show Renderings For"),
					ScrTextCollection.ScrTexts(IncludeProjects.AllProjects), new List<ScrText>(), true, false))
				{
					selectDlg.AllowMultipleSelections = false;
					selectDlg.DisplayProjectFilters = false;
					// Cancelling, or confirming with nothing selected, opens nothing.
					if (selectDlg.ShowDialog() != DialogResult.OK ||
						selectDlg.Selections.Count == 0)
						return;
					scrText = selectDlg.Selections[0];
				}
				scrollGroup = ScrollGroup.A;
			}
			else
			{
				scrollGroup = ScrollingGroup;
			}

			// The renderings window receives its reference, project and scrolling group before it
			// is added to and shown by the window manager.
			IDravilixlTermsRenderingsWindow termsRenderingsWindow =
				DependencyLookup.Get<IDravilixlTermsAccess>().CreateRenderingsWindow();
			termsRenderingsWindow.Reference = Reference;
			termsRenderingsWindow.ChangeProject(scrText);
			termsRenderingsWindow.ScrollingGroup = scrollGroup;
			MainWindow.BaseWindows.AddWindow(termsRenderingsWindow);
			MainWindow.BaseWindows.ShowWindow(termsRenderingsWindow);
		}

		#endregion

		#region File Menu

		private void uiFileOpenNotes_Click(object sender, EventArgs e)
		{
			// The false argument distinguishes this from the conflict-notes handler, which calls
			// ShowCommentList with true.
			MainWindow.ShowCommentList(Str("Open Notes"), false);
		}

		private void deleteEntireProjectToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = ScriptureText;
			// A null text skips the Paratext Live check and is still passed on to the delete
			// window.
			if (scrText != null && DependencyLookup.Get<IParatextAccess>().PTLiveSessionManagerExists(scrText))
			{
				Alert.Show(string.Format(Str("You cannot delete {0} while Paratext Live is running."), scrText.Name),
					Str("Paratext Live"), AlertButtons.OK, AlertLevel.Warning);
				return;
			}

			using (IModalWindow deleteProjectWindow = DependencyLookup.Get<IParatextAccess>().CreateDeleteProjectWindow(scrText))
				deleteProjectWindow.ShowModalWindow(this);
		}

		private void closeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Close is also blocked by safe mode through FileCloseBlocked, which tests this same
			// menu item.
			Close();
		}

		private void paratextLiveToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Eligibility is decided in UpdateMenuStatus. The handler itself starts the session
			// without further checks.
			DependencyLookup.Get<IParatextAccess>().StartPTLiveSession(ScriptureText);
		}
		#endregion

		#region Project menu
		private void showBooksToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The show-books window is modal. The handler returns only after it closes.
			IModalWindow showBooksForm = DependencyLookup.Get<IParatextAccess>()
				.CreateShowBooksWindow(ScriptureText);
			showBooksForm.ShowModalWindow();
		}

		private void createBooksToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// With the default reference there is no current book to focus on, so the create form
			// is not opened.
			if (Reference.IsDefault)
				return;
			// This delegates to CreateBooks, which checks permission for this book before it opens
			// the form.
			CreateBooks(ScriptureText, Reference.BookNum);
		}

		private void copyBooksToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			// WarnIfNotAdministrator shows its own message when it returns false, so this handler
			// adds none.
			if (!scrText.Permissions.WarnIfNotAdministrator())
				return;
			var copyForm = DependencyLookup.Get<IParatextAccess>().CreateCopyBooksWindow(ScriptureText);
			// After a successful copy, the view moves to the last copied book. GotoBook ignores 0.
			if (copyForm.ShowModalWindow() == AlertResult.Ok)
				GotoBook(copyForm.LastCopiedBookNum);
		}

		private void deleteBooksToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			// This uses the same administrator gate as copying books. Deleting then happens
			// entirely inside the modal window.
			if (!scrText.Permissions.WarnIfNotAdministrator())
				return;
			using (IModalWindow deleteForm = DependencyLookup.Get<IParatextAccess>()
				.CreateDeleteBooksWindow(ScriptureText))
				deleteForm.ShowModalWindow();
		}

		private void importBooksToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Permission is checked inside ImportBooks rather than here.
			ImportBooks(ScriptureText);
		}

		private void uiTemporaryAdminPermission_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			// Temporary admin is not available for resource projects.
			if (!scrText.IsResourceProject)
			{
				((ProjectPermissionManager)scrText.Permissions).ToggleTemporaryAdmin();

				// A history entry is committed only when the toggle has just granted administrator
				// permission. Revoking the grant records nothing.
				if (scrText.Permissions.AmAdministrator)
				{
					var versionedTextTemp = VersioningManager.Get(scrText);
					// The history message is built from the current user's name, so the grant can
					// be traced to a person in the project history.
					versionedTextTemp.Commit(string.Format(Str("{0} (Consultant) has been temporarily granted Administrator permission"), scrText.User.Name), true, false);
				}
			}
		}

		private void uiDefinePrioritiesStripMenuItem_Click(object sender, EventArgs e)
		{
			// The priorities form is constructed directly rather than through IParatextAccess, and
			// is shown modally with this form as owner.
			using (TranslationPrioritiesForm form = new TranslationPrioritiesForm(ScriptureText))
				form.ShowDialog(this);
		}

		private void uiProjectUsersMenuItem_Click(object sender, EventArgs e)
		{
			// Pending edits are saved before user permissions can be changed. A failed save stops
			// the handler.
			if (ScriptureText == null || !ScriptureText.PersistChanges(false))
				return;

			using (var usersWindow = DependencyLookup.Get<IParatextAccess>().CreateProjectUsersWindow(ScriptureText))
				usersWindow.ShowModalWindow(this);
		}

		private void projectPropertiesAndSettingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The properties dialog opens on its Identification tab.
			MainWindow.ShowProjectProperties(ScriptureText, TabPages.Identification);
		}

		private void languageSettingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (ScriptureText == null)
				return;
			// This requires only an open text. Unsaved edits are not persisted first.
			MainWindow.DisplayLanguageSettingsTool(ScriptureText, null);
		}

		private void scriptureReferenceSettingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = GetSavedText();
			if (scrText == null)
				return;
			// This uses the saved text, and the settings window receives this window's reference
			// and this form.
			DependencyLookup.Get<IParatextAccess>().DisplayScriptureReferenceSettingsWindow(scrText, Reference, this);
		}

		private void keyboardToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = ScriptureText;
			// false selects the text keyboard and true the notes keyboard, matching the two
			// Associate calls below.
			IKeyboardDefinition currentKeyboard = scrText.GetKeyboard(false);
			// Both current keyboards are read before the form opens, so the form can show the
			// existing associations.
			IKeyboardDefinition currentNoteKeyboard = scrText.GetKeyboard(true);
			using (var keyboardForm = DependencyLookup.Get<IParatextAccess>()
				.CreateKeyboardSelectionWindow(scrText, currentKeyboard, currentNoteKeyboard))
				if (keyboardForm.ShowModalWindow(this) == AlertResult.Ok)
				{
					IKeyboardDefinition textKeyboardToAssociate = keyboardForm.SelectedTextKeyboard;
					IKeyboardDefinition noteKeyboardToAssociate = keyboardForm.SelectedNotesKeyboard;
					// Each selection is stored against the project whether or not it differs from
					// the current keyboard.
					scrText.Associate(textKeyboardToAssociate, false);
					scrText.Associate(noteKeyboardToAssociate, true);
					// Only the text keyboard is activated immediately. The notes keyboard is only
					// associated with the project.
					KeyboardHelper.ActivateKeyboard(textKeyboardToAssociate);
				}
		}

		private void quotationRulesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The quotation rules open for the current text without a null check here.
			DependencyLookup.Get<IParatextAccess>().OpenQuotationRulesForProject(ScriptureText);
		}

		private void numberSettingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			// This window is modal and is disposed when it closes.
			using (var numbersWindow = DependencyLookup.Get<IParatextAccess>().CreateNumberSettingsWindow(scrText))
				numbersWindow.ShowModalWindow(this);
		}

		private void shareSavedLayoutsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			// Visibility and enabled state come from UpdateMenuStatus, which requires an
			// administrator of a non-resource project.
			using (var shareSavedLayoutWindow = DependencyLookup.Get<IParatextAccess>().CreateShareSavedLayoutWindow(scrText))
				shareSavedLayoutWindow.ShowModalWindow(this);
		}

		#endregion

		#region Progress Menu

		private void recordProjectStatusToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;
			// The commit window receives the saved text, so the point in history includes the
			// latest edits.
			DependencyLookup.Get<IParatextAccess>().ShowCommitChangesWindow(scrText);
		}

		private void viewHistoryToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			// Resources have no history, so the history window is not offered for them.
			if (scrText == null || scrText.IsResourceProject)
				return;
			// Versioning is looked up only after the resource check, so resources never reach the
			// commit below.
			VersionedText versionedText = VersioningManager.Get(scrText);
			// A fresh point in history must be marked before the history window opens. If the
			// commit fails, an error is shown and the window is not opened.
			if (!versionedText.Commit())
			{
				Alert.Show(this, Str("Unable to view history because Paratext was unable to mark a point in history."), Str("Paratext"), AlertButtons.OK, AlertLevel.Error);
				return;
			}
			DependencyLookup.Get<IParatextAccess>().DisplayHistorySummaryWindow(scrText, Reference);
		}

		private void reviewRecentChangesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Unlike the history handler, this does not save pending edits first. It relies on the
			// commit below.
			var scrText = ScriptureText;
			// A text without versioning is reported as having no recent changes rather than
			// opening an empty list.
			if (!VersioningManager.IsTextVersioned(scrText))
			{
				Alert.Show(Str("Project has no recent changes"), Str("Paratext"), AlertButtons.OK, AlertLevel.Error);
				return;
			}
			var versionedText = VersioningManager.Get(scrText);
			if (!versionedText.Commit())
			{
				Alert.Show(this, Str("Unable to view history because Paratext was unable to mark a point in history."), Str("Paratext"), AlertButtons.OK, AlertLevel.Error);
				return;
			}
			// The change list is non-modal and owned by this form, so the handler returns
			// immediately.
			INonModalWindow dialog = DependencyLookup.Get<IParatextAccess>().CreateChangeListWindow(scrText);
			dialog.Show(this);
		}

		private void uiProjectShowConflicts_Click(object sender, EventArgs e)
		{
			// The true argument selects the conflict-notes list, in contrast to the plain notes
			// list opened with false.
			MainWindow.ShowCommentList(Str("Conflict notes"), true);
		}

		private void projectProgresStageEditorToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			ScrText scrTextToUse;
			// This uses the same three conditions as UpdateMenuStatus, so keep the two in step.
			// When none hold, the plan editor opens the base project's plan instead. With no base
			// project it returns without showing anything.
			if (ControlExtensions.PortableModifierKeys == Keys.Shift || scrText.Settings.TranslationInfo.Type.NeedOwnProjectLicense() ||
				scrText.FileManager.Exists("ProjectProgress.xml"))
			{
				scrTextToUse = scrText;
			}
			else
			{
				scrTextToUse = scrText.Settings.TranslationInfo.BaseScrText;
				if (scrTextToUse == null)
					return;
			}

			// The editor is modal, with either this project or its base as the target.
			using (IModalWindow projectPlanWindow = DependencyLookup.Get<IParatextAccess>().CreateProgressPlanEditorWindow(scrTextToUse))
				projectPlanWindow.ShowModalWindow();
		}

		private void assignmentsAndProgressToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;
			// The view type selects the assignments chart. The teams handler below passes
			// TeamProgressCharts instead.
			DependencyLookup.Get<IParatextAccess>().DisplayAssignmentsAndProgressWindow(scrText, ProgressViewType.AssignmentsAndProgressChart, Reference, ScrollingGroup);
		}

		private void teamProgressChartsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;
			// Unlike the assignments view, no scrolling group is passed here.
			DependencyLookup.Get<IParatextAccess>().DisplayProgressChartsWindow(scrText, ProgressViewType.TeamProgressCharts, Reference);
		}

		private void viewProjectHealthMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = GetSavedText();
			// The current project is preselected only when it is open, unprotected and scripture.
			// The list itself excludes all protected texts.
			List<ScrText> selections = scrText != null && !scrText.IsProtectedText &&
				scrText.Settings.TranslationInfo.Type.IsScripture() ? new List<ScrText> { scrText } : new List<ScrText>();
			// The dialog lists data-editable projects and consultant notes with every protected
			// text removed. Preselected items therefore always appear in the list.
			using (
				var selectDlg = new ScrTextListSelectionForm("", ScrTextCollection.ScrTexts(IncludeProjects.IncludeDataEditableAndConsultantNotes).Where(s => !s.IsProtectedText), selections, null, false))
			{
				selectDlg.Text = Str("Select Texts to View Project Health");
				// Cancelling returns without changing anything.
				if (selectDlg.ShowDialog() != DialogResult.OK)
					return;

				// Confirming with an empty selection opens no report.
				if (selectDlg.Selections.Count > 0)
					DependencyLookup.Get<IParatextAccess>().PrintProjectHealthWindow(selectDlg.Selections);
			}
		}

		/// <summary>
		/// Internal so that other classes in the same assembly can open checklists of a given type
		/// for this window's text.
		/// </summary>
		internal void ShowChecklists(ChecklistType ctype)
		{
			var scrText = ScriptureText;
			if (scrText == null)
				return;
			var checklistForm = DependencyLookup.Get<IParatextAccess>().CreateChecklistWindow(ScriptureText, ctype);
			// The checklist window is non-modal and is shown without an owner.
			checklistForm.Show();
		}
		#endregion

		#region Print Menu
		private void printDraftToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			if (scrText == null)
				return;
			// The checks run in order, so callers are validated before the PTXprint installation
			// is looked for.
			if (PrintDraft.HasInvalidCallers(scrText))
				return;
			if (!PrintDraft.IsPTXPrintInstalled())
				return;
			// This starts at this window's reference, using the saved text.
			PrintDraft.StartPtxPrint(scrText, Reference);
		}

		private void printToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// In windows that are not printable, the click does nothing. UpdateMenuStatus also
			// disables the item there.
			ParatextPrintableWindow window = this as ParatextPrintableWindow;
			if (window != null)
				window.Print();
		}

		private void uiFileSaveRTF_Click(object sender, EventArgs e)
		{
			ScrText scrText = GetSavedText();
			if (scrText == null || scrText.IsProtectedText)
				return;
			// The saved text is checked, but ScriptureText is what is passed on, together with
			// this window's reference.
			using (IModalWindow exportRtfWindow = DependencyLookup.Get<IParatextAccess>().CreateRtfExportWindow(ScriptureText, Reference))
				exportRtfWindow.ShowModalWindow();
		}

		private void createMergedPublicationProject_Click(object sender, EventArgs e)
		{
			var scrText = GetSavedText();
			// A merged publication needs a base project. Both this project and its base get a
			// history point with the same message before the form opens.
			if (scrText == null || scrText.IsProtectedText || scrText.Settings.TranslationInfo.BaseScrText == null)
				return;
			string msg = Str("Before creation of publication project");
			VersionedText versionedA = VersioningManager.Get(scrText);
			// Both commits share one message, so the two histories carry matching entries before
			// the merge.
			versionedA.Commit(msg);
			VersionedText versionedB = VersioningManager.Get(scrText.Settings.TranslationInfo.BaseScrText);
			versionedB.Commit(msg);

			var paratextAccess = DependencyLookup.Get<IParatextAccess>();
			// The merge window comes from IParatextAccess and is disposed when this block exits.
			using (var form = paratextAccess.StudyBibleMergeProjectWindow(scrText))
			{
				if (form.ShowModalWindow(this) != AlertResult.Ok)
					return;

				// On success the new merged project opens at a default reference.
				MainWindow.BaseWindows.FindOrCreateTextWindow(form.MergedScrText, new VerseRef(), false, true);
			}
		}

		private void backupProjectToFileToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var scrText = ScriptureText;
			if (scrText == null || !scrText.PersistChanges(false))
				return;
			// The backup window receives the text only after a successful save.
			using (IModalWindow backupForm = DependencyLookup.Get<IParatextAccess>()
				.CreateBackupProjectWindow(ScriptureText))
				backupForm.ShowModalWindow();
		}

		private void wrapProjectInAScriptureBurritoToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ScrText scrText = ScriptureText;
			if (scrText == null || !scrText.PersistChanges(false))
				return;
			// Wrapping also requires a successful save first.
			using (IModalWindow wrapProjectWindow = DependencyLookup.Get<IParatextAccess>()
				.CreateWrapProjectInScriptureBurritoWindow(ScriptureText))
				wrapProjectWindow.ShowModalWindow();
		}

		private void regExPalToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The regex tool receives the current text, which may be null.
			DependencyLookup.Get<IParatextAccess>().DisplayRegexPal(ScriptureText);
		}
		#endregion
		#endregion

		protected ParatextWindowWithMenus(bool useDefaultIcon)
			: base(useDefaultIcon)
		{
			// These shortcuts do nothing when no list window is open, because of the
			// null-conditional call.
			AddShortcut(Keys.Up | Keys.Alt, () => MainWindow.BaseWindows.ListWindow?.GotoPrevItem());
			AddShortcut(Keys.Down | Keys.Alt, () => MainWindow.BaseWindows.ListWindow?.GotoNextItem());
			// These shortcuts forward to the main window rather than acting on this window's own
			// text.
			AddShortcut(Keys.S | Keys.Control, () => MainWindow.SaveAll());
			AddShortcut(Keys.Z | Keys.Control | Keys.Shift, () => MainWindow.BaseWindows.UndoLayoutChange());
			AddShortcut(Keys.O | Keys.Control, () => MainWindow.OpenProject());
			AddShortcut(Keys.F1, () => MainWindow.MoveToHelpSearch());
			// This must run before the Linux block and the label capture below, because both read
			// menu fields it creates.
			InitializeComponent();

			if (PtxUtils.Platform.IsLinux)
			{
				keyboardToolStripMenuItem.Enabled = false; // This implementation is not ready for Linux.
				// This forces the item back to disabled whenever anything changes it, including
				// the "Enabled = text" assignment in UpdateMenuStatus. Assigning false when it is
				// already false raises no further event, so the handler does not loop.
				keyboardToolStripMenuItem.EnabledChanged += (sender, e) => { keyboardToolStripMenuItem.Enabled = false; };   // lest anything called from base impl. re-enables it (currently, no)
			}

			// add plugin menus
			RunAfterLoadFinished(() => 
				ProgressUtils.InvokeLaterOnUIThread(() =>
				{
					// This runs after loading finishes and on the UI thread. Either plugin manager
					// may be absent; each is checked for null and skipped independently.
					ILegacyPluginManager legacyPluginManager = DependencyLookup.Get<ILegacyPluginManager>();
					// The legacy manager receives each top-level menu separately, with
					// toolStripMenuItem11 as the anchor point.
					if (legacyPluginManager != null)
					{
						// The menus are copied to a list so the index can mark the last one. The
						// final argument tells the legacy manager when it is handling the last
						// menu. toolStripMenuItem11 is the trailing separator of the Tools
						// drop-down.
						var menus = Menus.ToList();
						for (var i = 0; i < menus.Count; i++)
						{
							var menu = menus[i];
							// For example, with three menus, only the call at index 2 passes true
							// as the last-menu flag.
							legacyPluginManager.InitializeMenuPlugins(menu, toolStripMenuItem11, true, i == menus.Count - 1);
						}
					}

					// The current plugin manager takes the whole Menus collection and the window's
					// MenuType in a single call.
					if (PluginManager.Default != null)
						PluginManager.Default.InitializeMenuPlugins(Menus, MenuType);
				}));
			// The designer text "Open base project: {0}" is kept as a format template before
			// UpdateMenuStatus replaces the item's Text with a formatted name. Without this copy,
			// the placeholder would be gone after the first update.
			openBaseProjectLabel = openBaseProject.Text;
		}

		/// <summary>
		/// Gets the category of this window, which determines the menu items shown.
		/// </summary>
		public abstract WindowCategory WindowCategory { get; }

		/// <summary>
		/// True when safe mode blocks the Close item for this window.
		/// </summary>
		internal bool FileCloseBlocked => SafeModeManager.Default.IsControlBlocked(closeToolStripMenuItem);

		/// <summary>
		/// Override to enable Project > Close.
		/// </summary>
		protected virtual bool IncludeProjectClose => false;

		/// <summary>
		/// Used to determine if the next menu activation method will be ignored.
		/// </summary>
		protected override bool IgnoreNextMenuRequest => MainWindow.IgnoreNextMenuRequest;

		/// <summary>
		/// Override to always show the conflict notes menu item.
		/// </summary>
		protected virtual bool AlwaysShowConflictNotes => false;

		/// <summary>
		/// This is read from ParatextBase on every access, so it always reflects the current main
		/// window.
		/// </summary>
		private static ParatextMainWindow MainWindow => ParatextBase.MainWindow;

		/// <summary>
		/// Get the base project name.
		/// </summary>
		protected virtual string BaseProjectName => ScriptureText?.Settings.TranslationInfo.BaseProjectName;

		/// <summary>
		/// Get the base project.
		/// </summary>
		protected virtual ScrText BaseProject => ScriptureText?.Settings.TranslationInfo.BaseScrText;

		/// <summary>
		/// Sets the menu items to be enabled or disabled based on state.
		/// </summary>
		public virtual void UpdateMenuStatus()
		{
			// Every flag below includes "text", so each is false when no project is open. Later
			// expressions that reach into scrText rely on && short-circuiting after one of these
			// flags to avoid a null dereference.
			ScrText scrText = ScriptureText;
			bool text = scrText != null;
			bool editable = text && !scrText.IsResourceProject;
			bool marbleResource = text && scrText.Settings.IsMarbleResource;
			bool notProtected = text && !scrText.IsProtectedText;
			// This is an equality test on the modifier mask, so Shift must be the only modifier
			// held. Ctrl+Shift or Alt+Shift does not count. The value is read once, when the
			// status is computed.
			bool isShiftKeyHeldDown = ControlExtensions.PortableModifierKeys == Keys.Shift;
			bool versioned = text && VersioningManager.IsTextVersioned(scrText);
			bool inputtable = text && scrText.Settings.IsEditableText;
			bool scripture = text && scrText.Settings.TranslationInfo.Type.IsScripture();
			bool globalNote = text && scrText.Settings.TranslationInfo.Type.IsGlobalNoteType();
			bool textLicense = text && scrText.HasOwnLicense;
			bool amAdmin = text && scrText.Permissions.AmAdministrator;
			// This covers both Study Bible types. isSBA on the next line narrows it to the
			// additions type only.
			bool isStudyBible = text && (scrText.Settings.TranslationInfo.Type == ProjectType.StudyBibleAdditions || scrText.Settings.TranslationInfo.Type == ProjectType.StudyBible);
			bool isSBA = text && scrText.Settings.TranslationInfo.Type == ProjectType.StudyBibleAdditions;
			bool isSBMProj = text && scrText.Settings.IsStudyBiblePublication;
			// This is true only when the project plan has at least one stage. The progress items
			// below depend on it.
			bool progressExists = text && scrText.Progress.StageCount > 0;
			// This depends only on the window category, so it holds even when no text is open.
			bool isReducedProjectMenu = WindowCategory.HasFlag(WindowCategory.ReducedProjectMenu);
			//
			// 'Tools' menu options
			//
			// Hide Tools menu for tool and project-independent windows
			toolsToolStripMenuItem.Visible = !(WindowCategory.HasFlag(WindowCategory.Tool) ||
				WindowCategory.HasFlag(WindowCategory.ProjectIndependent) || isSBMProj);
			// Every item enabled by "scripture" is disabled for non-scripture texts and when no
			// project is open.
			DravilixlTermsMenuItem.Enabled = scripture;
			// && binds tighter than ||. This reads as (scripture and not a Study Bible) or (Marble
			// resource and a tracked project). For a window that is not an IMarbleWindow, the ?.
			// yields null and that branch is false.
			openRenderingsToolStripMenuItem.Enabled = scripture && !scrText.Settings.IsStudyBible || marbleResource && (this as IMarbleWindow)?.TrackedProject != null;
			// The non-short-circuit & is used on two precomputed bools, so it gives the same
			// result as &&.
			uiFileOpenInterlinear.Enabled = editable & scripture;
			quickReferenceToolStripMenuItem.Enabled = scripture;
			uiToolsWordlist.Enabled = scripture;
			// Study Bible Additions projects can compare texts even when they are not of scripture
			// type.
			uiToolsCompareTexts.Enabled = scripture | isSBA;
			//
			// 'Advanced' menu options
			//
			// At the moment the converter is an expert tool. We might raise that level
			// if we get some feedback about why it's useful and how it can be made more discoverable.
			converterToolStripMenuItem.Visible = text && isShiftKeyHeldDown && !isReducedProjectMenu; // PT-10266
			// Extracting and inserting cross-references share one condition: a scripture text,
			// unprotected, with the user as administrator.
			extractCrossReferencesToolStripMenuItem.Enabled = scripture && notProtected && amAdmin;
			insertCrossReferencesToolStripMenuItem.Enabled = scripture && notProtected && amAdmin;
			// Short-circuiting after "scripture" ensures scrText is non-null before
			// IsSourceLanguageText is read.
			parallelPassagesToolStripMenuItem.Enabled = scripture && !scrText.IsSourceLanguageText;
			// The Bible module item is enabled even with no project open. In that case the click
			// handler explains why it cannot proceed.
			openBibleModuleToolStripMenuItem.Enabled = !marbleResource; // PT-9054, PT-10169, and ER-1748
			// PT-12215 Begin
			tsSepExport.Visible = !isSBMProj;
			// These separators and items are hidden for merged publication projects, so the
			// Advanced menu shows no gaps.
			toolStripMenuItem7.Visible = !isSBMProj;
			insertMissingOriginReferencesToolStripMenuItem.Visible = !isSBMProj;
			removeAllNonbreakingSpacesFromProjectToolStripMenuItem.Visible = !isSBMProj;
			// Visibility and enabled state are set separately, so for an ordinary project the item
			// can be visible but disabled.
			removeAllNonbreakingSpacesFromProjectToolStripMenuItem.Enabled = notProtected && scripture;
			replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem.Visible = !isSBMProj;
			replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem.Enabled = notProtected && scripture;
			uiToolsAdvancedCreateDBLAudioBundle.Visible = false; // Disable until we have something to release
			// Shift alone overrides the requirement for the project's own license. Protected and
			// non-scripture texts are still excluded.
			uiCreateUSXTextBundle.Enabled = notProtected && scripture && (textLicense || isShiftKeyHeldDown);
			// The resource bundle item needs Shift alone both to be visible and to be enabled.
			uiCreateDBLResourceBundle.Enabled = (notProtected && (scripture || globalNote)) & isShiftKeyHeldDown;
			// For example, Shift alone makes the item both visible and enabled for a scripture
			// text. Without Shift it is hidden regardless of the project.
			uiCreateDBLResourceBundle.Visible = isShiftKeyHeldDown;
			// Exporting to USX needs an unprotected scripture text. The handler additionally saves
			// first.
			exportProjectToUSXToolStripMenuItem.Enabled = notProtected && scripture;
			mergeStudyBibleProjectsToolStripMenuItem.Visible = !isSBMProj;
			insertCrossReferencesToolStripMenuItem.Visible = !isSBMProj;
			// The extraction is offered for a Study Bible but never for an additions project or a
			// merged publication project.
			uiToolsAdvancedMigrateStudyBible.Visible = isStudyBible && !isSBA && !isSBMProj;
			// This is shown only to administrators of a Study Bible Additions project whose files
			// are not yet in the split format.
			uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat.Visible = isSBA && !scrText.StudyBibleOperations.IsSplitFileFormat && amAdmin;
			// The Scripture Burrito item is hidden, not merely disabled, for protected or
			// non-scripture texts.
			wrapProjectInAScriptureBurritoToolStripMenuItem.Visible = scripture && notProtected;

			// 'Project' menu options
			projectToolStripMenuItem.Visible = !(WindowCategory.HasFlag(WindowCategory.ProjectIndependent));

			//For single book additions hide 'OpenNotes', 'Wordlist', 'Renderings', 'Parallel Passages' and 'Interlinear' options in 'Tools' and 'Open' menus
			if (isReducedProjectMenu || isSBMProj)
			{
				uiFileOpenNotes.Visible = false;
				uiToolsWordlist.Visible = false;
				openRenderingsToolStripMenuItem.Visible = false;
				parallelPassagesToolStripMenuItem.Visible = false;
				uiFileOpenInterlinear.Visible = false;
			}

			// BaseProjectName can be overridden. The label is rebuilt from the template captured
			// in the constructor.
			if (text && !string.IsNullOrEmpty(BaseProjectName))
			{
				// For example, with BaseProjectName "XYZ" the item reads "Open base project: XYZ".
				openBaseProject.Text = string.Format(openBaseProjectLabel, BaseProjectName);
				openBaseProject.Visible = true;
			}
			else
			{
				// The base-project item is hidden when no text is open or the name is empty.
				openBaseProject.Visible = false;
			}

			// Resource windows hide most project-management items and offer a resource download
			// instead of send/receive.
			bool resourceCategory = WindowCategory.HasFlag(WindowCategory.Resource);
			// Tool windows and reduced-menu windows lose the create, copy and manage items. This
			// flag gates most visibility below.
			bool projectMenuIncludesCreate =
				!(WindowCategory.HasFlag(WindowCategory.Tool) || isReducedProjectMenu);

			// Consultant-notes tool windows get user permissions and settings but not layout
			// sharing or scripture reference settings.
			bool toolConsultantNotes = (WindowCategory.HasFlag(WindowCategory.Tool) &&
				WindowCategory.HasFlag(WindowCategory.ConsultantNotes));
			// Show the list of projects for sending.
			if (resourceCategory)
			{
				sendReceiveThisProjectToolStripMenuItem.Visible = false;
				// The service may be missing, and the pill expression below checks it for null.
				IResourceStatus resourceStatus = DependencyLookup.Get<IResourceStatus>();
				// The pill is "1" when an update for this resource is available and empty
				// otherwise. The next statement makes the download item visible exactly when the
				// pill is non-blank, so the pill text drives visibility.
				downloadThisResourceToolStripMenuItem.PillText =
					text && resourceStatus != null && resourceStatus.UpdateForResourceAvailable(scrText) ? "1" : "";
				// With an update available, the pill text is "1" and the item is visible.
				// Otherwise the pill is empty and the item is hidden.
				downloadThisResourceToolStripMenuItem.Visible =
					!string.IsNullOrWhiteSpace(downloadThisResourceToolStripMenuItem.PillText);

				createBooksToolStripMenuItem.Visible = false;
				copyBooksToolStripMenuItem.Visible = false;
				deleteBooksToolStripMenuItem.Visible = false;
				importBooksToolStripMenuItem.Visible = false;
				uiProjectCanons.Visible = false;
				mergeStudyBibleProjectsToolStripMenuItem.Visible = false;
				paratextLiveToolStripMenuItem.Visible = false;
				viewHistoryToolStripMenuItem.Visible = false;
				reviewRecentChangesToolStripMenuItem.Visible = false;
				uiProjectShowConflicts.Visible = false;
				uiProjectUsersMenuItem.Visible = false;
				recordProjectStatusToolStripMenuItem.Visible = false;
				projectProgresStageEditorToolStripMenuItem.Visible = false;
				progressToolStripMenuItem.Visible = false;
				teamProgressChartsToolStripMenuItem.Visible = false;
				uiTemporaryAdminPermission.Visible = false;
				exportDraftPdfToolStripMenuItem.Visible = false;
				createMergedPublicationProject.Visible = false;
				uiFileSaveRTF.Visible = false;
				manageBooksToolStripMenuItem.Visible = false;
				standardizeWhitespaceToolStripMenuItem.Visible = false;
				printToolStripMenuItem.Visible = false;
				uiDefinePrioritiesStripMenuItem.Visible = false;
				viewProjectHealthMenuItem.Visible = false;
				shareSavedLayoutsToolStripMenuItem.Visible = false;

				// Resource windows never offer project deletion.
				deleteEntireProjectToolStripMenuItem.Visible = false;
			}
			else
			{
				// Progress windows get history, priorities, health and progress items even without
				// the full menu.
				bool progressCategory = WindowCategory.HasFlag(WindowCategory.ProjectProgress);

				// The send/receive item shows in full-menu windows, or whenever a project is open.
				// It is enabled only for shared projects.
				sendReceiveThisProjectToolStripMenuItem.Visible = projectMenuIncludesCreate || text;
				// Short-circuiting on "text" keeps IsProjectShared from being read when no project
				// is open.
				sendReceiveThisProjectToolStripMenuItem.Enabled = text && scrText.IsProjectShared;
				// The service is looked up on each update and may be missing.
				ISendReceiveStatus sendReceiveStatus = DependencyLookup.Get<ISendReceiveStatus>();
				// The pill shows "1" when the send/receive status reports an update for this
				// project's GUID. If no status service is registered, the pill stays empty.
				sendReceiveThisProjectToolStripMenuItem.PillText =
					text && sendReceiveStatus != null && sendReceiveStatus.UpdateForProjectAvailable(scrText.Guid) ? "1" : "";

				// Non-resource windows never show the resource download item.
				downloadThisResourceToolStripMenuItem.Visible = false;

				// Creating and deleting books share one condition. Copying relaxes it and
				// importing tightens it.
				createBooksToolStripMenuItem.Enabled = projectMenuIncludesCreate && notProtected && scripture && inputtable;
				// Copying is also allowed for a text that cannot be edited directly, if it is a
				// Study Bible publication or has an encoding converter set.
				copyBooksToolStripMenuItem.Enabled = projectMenuIncludesCreate && notProtected && scripture &&
					(inputtable || scrText.Settings.IsStudyBiblePublication || !string.IsNullOrEmpty(scrText.Settings.EncodingConverter));
				deleteBooksToolStripMenuItem.Enabled = projectMenuIncludesCreate && notProtected && scripture && inputtable;
				// Importing books also excludes Study Bible Additions projects.
				importBooksToolStripMenuItem.Enabled = projectMenuIncludesCreate && notProtected && scripture && !isSBA && inputtable;

				// *** Print Tab PT-668 ***
				// Export PDF
				exportDraftPdfToolStripMenuItem.Visible = projectMenuIncludesCreate && !isSBA;
				// Exporting the draft PDF checks only protection, and its handler validates
				// everything else.
				exportDraftPdfToolStripMenuItem.Enabled = notProtected;
				uiFileSaveRTF.Visible = projectMenuIncludesCreate && !isSBA;
				// RTF export needs the full menu and an unprotected scripture text.
				uiFileSaveRTF.Enabled = projectMenuIncludesCreate && notProtected && scripture;
				// UTW-1096
				createMergedPublicationProject.Visible = projectMenuIncludesCreate && isSBA;
				createMergedPublicationProject.Enabled = projectMenuIncludesCreate && notProtected && isSBA;
				// Print
				manageBooksToolStripMenuItem.Visible = projectMenuIncludesCreate;
				standardizeWhitespaceToolStripMenuItem.Visible = projectMenuIncludesCreate && !isSBMProj;
				// Printable windows show Print even without the full menu.
				printToolStripMenuItem.Visible = projectMenuIncludesCreate || this is ParatextPrintableWindow;
				// Print works only in printable windows. With no project open it is enabled;
				// otherwise the text must be unprotected.
				printToolStripMenuItem.Enabled = (!text || notProtected) && this is ParatextPrintableWindow;

				uiProjectCanons.Visible = projectMenuIncludesCreate;
				// editable already implies text, so "text &&" adds no further restriction here.
				uiProjectCanons.Enabled = text && editable;

				manageBooksToolStripMenuItem.Visible = projectMenuIncludesCreate;
				// Short-circuiting after notProtected keeps Settings from being read when no text
				// is open.
				mergeStudyBibleProjectsToolStripMenuItem.Enabled = notProtected && !scrText.Settings.DelegatedText;
				// Paratext Live is listed only in full-menu windows.
				paratextLiveToolStripMenuItem.Visible = projectMenuIncludesCreate;
				// Paratext Live needs an editable shared project, a Full or Basic license and a
				// project type eligible for it.
				paratextLiveToolStripMenuItem.Enabled = text && scrText.Settings.IsEditableText && scrText.IsProjectShared &&
					(scrText.Permissions.LicenseType == ProjectLicenseType.Full || scrText.Permissions.LicenseType == ProjectLicenseType.Basic) &&
					scrText.Settings.TranslationInfo.Type.IsEligibleForParatextLive();

				// History and recent-changes items share their visibility rule and their versioned
				// test.
				viewHistoryToolStripMenuItem.Visible = projectMenuIncludesCreate || progressCategory;
				// History items are enabled only for versioned texts. Both handlers still commit
				// before opening.
				viewHistoryToolStripMenuItem.Enabled = versioned;

				reviewRecentChangesToolStripMenuItem.Visible = projectMenuIncludesCreate || progressCategory;
				reviewRecentChangesToolStripMenuItem.Enabled = versioned;

				// Subclasses can force conflict notes to show even without the full menu. Merged
				// publication projects never show them.
				uiProjectShowConflicts.Visible = (AlwaysShowConflictNotes || projectMenuIncludesCreate) && !isSBMProj;
				uiProjectShowConflicts.Enabled = editable;
				uiProjectUsersMenuItem.Enabled = editable;
				// Consultant-notes tool windows also show user permissions.
				uiProjectUsersMenuItem.Visible = projectMenuIncludesCreate || toolConsultantNotes;
				uiDefinePrioritiesStripMenuItem.Enabled = editable;
				// Priorities and the health report are hidden for merged publication projects.
				uiDefinePrioritiesStripMenuItem.Visible = (projectMenuIncludesCreate || progressCategory) && !isSBMProj;
				viewProjectHealthMenuItem.Visible = (projectMenuIncludesCreate || progressCategory) && scripture && !isSBMProj;
				// Observers never see "Mark point in history". It is enabled only for non-resource
				// projects.
				recordProjectStatusToolStripMenuItem.Visible = text &&
					scrText.Permissions.HaveRoleNotObserver && !isSBMProj;
				// Enabled only for non-resource projects. Visibility is decided separately above.
				recordProjectStatusToolStripMenuItem.Enabled = editable;
				// Consultant-notes tool windows never show layout sharing.
				shareSavedLayoutsToolStripMenuItem.Visible = !toolConsultantNotes;
				// Sharing layouts requires an administrator of a non-resource project.
				shareSavedLayoutsToolStripMenuItem.Enabled = editable && amAdmin;

				if (isSBMProj)
				{
					// UTW-513: Study Bible Merge Projects don't manage progress or view issues
					projectProgresStageEditorToolStripMenuItem.Visible = false;
				}
				else
				{
					if (scripture)
					{
						// This test must match the one in the Project plan click handler. Shift
						// alone, a type needing its own license, or an existing
						// ProjectProgress.xml all mean the editor works on this project. If the
						// two drift apart, the item's enabled state will not reflect the project
						// the editor actually opens.
						if (isShiftKeyHeldDown || scrText.Settings.TranslationInfo.Type.NeedOwnProjectLicense() ||
							scrText.FileManager.Exists("ProjectProgress.xml"))
						{
							// The editor will open this project, so the item follows the same
							// editable test used elsewhere.
							projectProgresStageEditorToolStripMenuItem.Enabled = editable;
						}
						else
						{
							// In this branch the editor would open the base project's plan. So the
							// item is enabled only when a base translation exists with at least
							// one stage and this project type shares its license with its parent.
							bool baseProjectHasProgress = scrText.Settings.TranslationInfo.BaseTranslationExists &&
								scrText.Settings.TranslationInfo.BaseScrText.Progress.StageCount > 0;
							projectProgresStageEditorToolStripMenuItem.Enabled = baseProjectHasProgress &&
								scrText.Settings.TranslationInfo.Type.SharesProjectLicenseWithParent();
						}
					}
					else
					{
						// For non-scripture texts the plan item is shown, except in
						// consultant-notes tool windows, but always disabled.
						projectProgresStageEditorToolStripMenuItem.Visible = !toolConsultantNotes;
						projectProgresStageEditorToolStripMenuItem.Enabled = false;
					}
				}

				// Both progress views need the same stage count, because their windows chart the
				// plan's stages.
				progressToolStripMenuItem.Visible = (projectMenuIncludesCreate || progressCategory) && !isSBMProj;
				// Progress views need at least one stage in the project plan.
				progressToolStripMenuItem.Enabled = scripture && notProtected && progressExists;
				teamProgressChartsToolStripMenuItem.Visible = (projectMenuIncludesCreate || progressCategory) && !isSBMProj;
				teamProgressChartsToolStripMenuItem.Enabled = scripture && notProtected && progressExists;

				if (projectMenuIncludesCreate && text)
				{
					// && binds before ||. The item appears for a consultant holding Shift alone,
					// or for anyone currently holding temporary admin. It stays visible while the
					// grant is active, so it can be switched off again.
					if (isShiftKeyHeldDown && scrText.Permissions.AmConsultant ||
						scrText.Permissions is ProjectPermissionManager && ((ProjectPermissionManager)scrText.Permissions).AmTemporaryAdmin)
					{
						uiTemporaryAdminPermission.Visible = true;
						uiTemporaryAdminPermission.Enabled = true;
						// The check mark shows whether the temporary grant is active. The click
						// handler toggles it.
						uiTemporaryAdminPermission.Checked = ((ProjectPermissionManager)scrText.Permissions).AmTemporaryAdmin;
					}
					else
					{
						uiTemporaryAdminPermission.Visible = false;
					}
				}
				else
				{
					// Tool and reduced-menu windows, and windows with no text, never show the
					// temporary-admin item.
					uiTemporaryAdminPermission.Visible = false;
				}

				// The Advanced submenu appears only in full-menu windows.
				uiProjectAdvanced.Visible = projectMenuIncludesCreate;
				// Settings appear for full-menu, progress and consultant-notes tool windows.
				settingsToolStripMenuItem.Visible = projectMenuIncludesCreate || progressCategory || toolConsultantNotes;

				// Deleting a project is offered only in full-menu windows.
				deleteEntireProjectToolStripMenuItem.Visible = projectMenuIncludesCreate;

				// These separators are hidden together with the items they divide, so reduced
				// menus do not show stray dividers.
				uiToolsCompareTexts.Visible = projectMenuIncludesCreate;
				toolStripSeparator15.Visible = projectMenuIncludesCreate;
				toolStripSeparator4.Visible = projectMenuIncludesCreate;
				toolStripMenuItem4.Visible = projectMenuIncludesCreate;
				toolStripMenuItem9.Visible = projectMenuIncludesCreate;
				toolStripMenuItem3.Visible = projectMenuIncludesCreate;
			}

			//
			// 'Settings' menu options
			//
			keyboardToolStripMenuItem.Visible = projectMenuIncludesCreate && !isSBMProj;
			// On Linux the EnabledChanged handler immediately resets this to false.
			keyboardToolStripMenuItem.Enabled = text;
			// Settings items are enabled for any open text, or for scripture texts where
			// scripture-specific.
			showBooksToolStripMenuItem.Enabled = scripture;
			projectPropertiesAndSettingsToolStripMenuItem.Enabled = text;
			languageSettingsToolStripMenuItem.Enabled = text;
			scriptureReferenceSettingsToolStripMenuItem.Enabled = scripture;
			// This hides scripture reference settings in consultant-notes tool windows. Its
			// enabled state still follows "scripture".
			scriptureReferenceSettingsToolStripMenuItem.Visible = !toolConsultantNotes;
			// Quotation and number settings are hidden together for consultant-notes tools and
			// merged publication projects.
			quotationRulesToolStripMenuItem.Visible = !toolConsultantNotes && !isSBMProj;
			numberSettingsToolStripMenuItem.Visible = !toolConsultantNotes && !isSBMProj;

			// Close appears in full-menu windows, or where a subclass opts in through
			// IncludeProjectClose.
			closeToolStripMenuItem.Visible = projectMenuIncludesCreate || IncludeProjectClose;
		}

		/// <summary>
		/// Calls base IsDockStateValid; additionally invalidates floating the window while
		/// the mouse is over the main window, unless the control key is held down.
		/// </summary>
		public bool IsDockStateValid(DockState dockState)
		{
			// ModifierKeys is a bit mask, so Control is tested with & rather than equality.
			// Ctrl+Shift still allows floating over the main window.
			if (dockState == DockState.Float && (ModifierKeys & Keys.Control) == 0)
			{
				// Control.MousePosition is in screen coordinates. The comparison relies on
				// MainWindow.Bounds being in the same space, as it is for a top-level form.
				return !MainWindow.Bounds.Contains(Control.MousePosition);
			}

			// This is reached for every state other than Float, and for Float while Control is
			// held.
			return DockHelper.IsDockStateValid(dockState, DockAreas);
		}

		#region Create/Copy/Delete/Import
		/// <summary>
		/// Opens a form to allow creating books in the given project.
		/// </summary>
		/// <param name="scrText">The project.</param>
		/// <param name="bookNum">The book to focus on in the Create Books form.</param>
		protected void CreateBooks(ScrText scrText, int bookNum)
		{
			// Permission is checked for the focused book before the form opens. The check reports
			// its own refusal.
			if (!((ProjectPermissionManager)scrText.Permissions).CanCreateOrImportBooks(bookNum, true))
				return;
			// The form opens focused on bookNum once the permission check above has succeeded.
			using (var createForm = DependencyLookup.Get<IParatextAccess>()
				.CreateCreateBooksWindow(ScriptureText, bookNum))
			{
				// The dialog result is not used. Navigation depends only on LastCreatedBookNum.
				createForm.ShowModalWindow();
				// 0 means no book was created. GotoBook also returns early on 0.
				if (createForm.LastCreatedBookNum != 0)
					GotoBook(createForm.LastCreatedBookNum);
			}
		}
		#endregion

		/// <summary>
		/// Opens a form to allow importing books to the given project.
		/// </summary>
		/// <param name="scrText">The project.</param>
		protected void ImportBooks(ScrText scrText)
		{
			// This passes 0 where CreateBooks passes the focused book number.
			if (!((ProjectPermissionManager)scrText.Permissions).CanCreateOrImportBooks(0, true))
				return;
			// The import window is modal and is disposed when it closes.
			using (var importForm = DependencyLookup.Get<IParatextAccess>().CreateImportBooksWindow(ScriptureText))
				importForm.ShowModalWindow();
		}

		/// <summary>
		/// Get the current scripture text if it is saveable.  (Save it first, if needed.)
		/// </summary>
		/// <returns></returns>
		protected ScrText GetSavedText()
		{
			// This returns null both when no project is open and when saving pending changes
			// fails. Every caller treats null as "do nothing".
			var scrText = ScriptureText;
			// PersistChanges(false) saves pending edits and returns false on failure. This is the
			// same call the inline checks elsewhere use.
			if (scrText == null || !scrText.PersistChanges(false))
				return null;
			// The returned text has just been saved, so tools opened from it see current content.
			return scrText;
		}

		/// <summary>
		/// Set the Project Menu text to the given string.
		/// </summary>
		/// <param name="text"></param>
		protected void SetProjectMenuText(string text)
		{
			// Subclasses can relabel the top-level Project menu without access to the private
			// field.
			projectToolStripMenuItem.Text = text;
		}

		/// <summary>
		/// Navigates to the first verse of the given book. (Used with book buttons only)
		/// </summary>
		/// <param name="bookNum"></param>
		private void GotoBook(int bookNum)
		{
			// A book number of 0 means nothing was created or copied, so no navigation happens.
			if (bookNum == 0)
				return;
			// This moves to chapter 1, verse 1 of the book, in the project's versification.
			MainWindow.BaseWindows.GotoReference(new VerseRef(bookNum, 1, 1, ScriptureText.Settings.Versification), null, true);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			// Designer components are disposed only on an explicit dispose, not from a finalizer.
			if (disposing && (components != null))
			{
				// Disposing the container releases the components registered in it.
				components.Dispose();
			}
			// The base form's disposal always runs, whether or not components was disposed.
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ParatextWindowWithMenus));
			this.menuStrip = new System.Windows.Forms.MenuStrip();
			this.projectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.sendReceiveThisProjectToolStripMenuItem = new Paratext.Base.MegaMenu.MenuItemWithPill();
			this.downloadThisResourceToolStripMenuItem = new Paratext.Base.MegaMenu.MenuItemWithPill();
			this.openBaseProject = new System.Windows.Forms.ToolStripMenuItem();
			this.progressToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.teamProgressChartsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.viewProjectHealthMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator15 = new System.Windows.Forms.ToolStripSeparator();
			this.manageBooksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.showBooksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.createBooksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.copyBooksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.deleteBooksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.importBooksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiTemporaryAdminPermission = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
			this.deleteEntireProjectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem4 = new System.Windows.Forms.ToolStripSeparator();
			this.viewHistoryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.reviewRecentChangesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recordProjectStatusToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiToolsCompareTexts = new System.Windows.Forms.ToolStripMenuItem();
			this.uiProjectShowConflicts = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem9 = new System.Windows.Forms.ToolStripSeparator();
			this.exportDraftPdfToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiFileSaveRTF = new System.Windows.Forms.ToolStripMenuItem();
			this.createMergedPublicationProject = new System.Windows.Forms.ToolStripMenuItem();
			this.printToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripSeparator();
			this.settingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.projectPropertiesAndSettingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.projectProgresStageEditorToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiProjectUsersMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiDefinePrioritiesStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiProjectCanons = new System.Windows.Forms.ToolStripMenuItem();
			this.scriptureReferenceSettingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.keyboardToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.languageSettingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.quotationRulesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.numberSettingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.shareSavedLayoutsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiProjectAdvanced = new System.Windows.Forms.ToolStripMenuItem();
			this.openBibleModuleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.regExPalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.tsSepExport = new System.Windows.Forms.ToolStripSeparator();
			this.extractCrossReferencesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.insertCrossReferencesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.insertMissingOriginReferencesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.standardizeWhitespaceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem7 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripSeparator17 = new System.Windows.Forms.ToolStripSeparator();
			this.mergeStudyBibleProjectsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiToolsAdvancedMigrateStudyBible = new System.Windows.Forms.ToolStripMenuItem();
			this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat = new System.Windows.Forms.ToolStripMenuItem();
			this.uiToolsAdvancedConvertProject = new System.Windows.Forms.ToolStripMenuItem();
			this.backupProjectToFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.exportProjectToUSXToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiCreateUSXTextBundle = new System.Windows.Forms.ToolStripMenuItem();
			this.uiToolsAdvancedCreateDBLAudioBundle = new System.Windows.Forms.ToolStripMenuItem();
			this.uiCreateDBLResourceBundle = new System.Windows.Forms.ToolStripMenuItem();
			this.wrapProjectInAScriptureBurritoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.closeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.viewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiFileOpenNotes = new System.Windows.Forms.ToolStripMenuItem();
			this.uiToolsWordlist = new System.Windows.Forms.ToolStripMenuItem();
			this.DravilixlTermsMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.openRenderingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.parallelPassagesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.uiFileOpenInterlinear = new System.Windows.Forms.ToolStripMenuItem();
			this.fileToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.paratextLiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.fileToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.quickReferenceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator16 = new System.Windows.Forms.ToolStripSeparator();
			this.converterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem11 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripSeparator18 = new System.Windows.Forms.ToolStripSeparator();
			this.theme = new Paratext.Base.Themes.ThemeExtender();
			this.menuStrip.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.theme)).BeginInit();
			this.SuspendLayout();
			// 
			// menuStrip
			// 
			this.menuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.projectToolStripMenuItem,
            this.viewToolStripMenuItem,
            this.toolsToolStripMenuItem});
			this.menuStrip.Location = new System.Drawing.Point(0, 0);
			this.menuStrip.Name = "menuStrip";
			this.menuStrip.Size = new System.Drawing.Size(284, 24);
			this.menuStrip.TabIndex = 0;
			this.menuStrip.Text = "menuStrip1";
			this.theme.SetThemeForeColor(this.menuStrip, "text_normal");
			this.menuStrip.Visible = false;
			// 
			// projectToolStripMenuItem
			// 
			this.projectToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.sendReceiveThisProjectToolStripMenuItem,
            this.downloadThisResourceToolStripMenuItem,
            this.openBaseProject,
            this.progressToolStripMenuItem,
            this.teamProgressChartsToolStripMenuItem,
            this.viewProjectHealthMenuItem,
            this.toolStripSeparator15,
            this.manageBooksToolStripMenuItem,
            this.uiTemporaryAdminPermission,
            this.toolStripSeparator4,
            this.deleteEntireProjectToolStripMenuItem,
            this.toolStripMenuItem4,
            this.viewHistoryToolStripMenuItem,
            this.reviewRecentChangesToolStripMenuItem,
            this.recordProjectStatusToolStripMenuItem,
            this.uiToolsCompareTexts,
            this.uiProjectShowConflicts,
            this.toolStripMenuItem9,
            this.exportDraftPdfToolStripMenuItem,
            this.uiFileSaveRTF,
            this.createMergedPublicationProject,
            this.printToolStripMenuItem,
            this.toolStripMenuItem3,
            this.settingsToolStripMenuItem,
            this.uiProjectAdvanced,
            this.closeToolStripMenuItem});
			this.projectToolStripMenuItem.Name = "projectToolStripMenuItem";
			this.projectToolStripMenuItem.Size = new System.Drawing.Size(56, 20);
			this.projectToolStripMenuItem.Text = "Pro&ject";
			this.theme.SetThemeForeColor(this.projectToolStripMenuItem, "text_normal");
			// 
			// sendReceiveThisProjectToolStripMenuItem
			// 
			this.sendReceiveThisProjectToolStripMenuItem.Image = global::Paratext.Base.Properties.Resources.SendReceive;
			this.sendReceiveThisProjectToolStripMenuItem.Name = "sendReceiveThisProjectToolStripMenuItem";
			this.sendReceiveThisProjectToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.sendReceiveThisProjectToolStripMenuItem.Text = "Send/Receive this project";
			this.theme.SetThemeForeColor(this.sendReceiveThisProjectToolStripMenuItem, "text_normal");
			this.sendReceiveThisProjectToolStripMenuItem.Click += new System.EventHandler(this.sendReceiveThisProjectToolStripMenuItem_Click);
			// 
			// downloadThisResourceToolStripMenuItem
			// 
			this.downloadThisResourceToolStripMenuItem.Name = "downloadThisResourceToolStripMenuItem";
			this.downloadThisResourceToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.downloadThisResourceToolStripMenuItem.Text = "Download resource update";
			this.theme.SetThemeForeColor(this.downloadThisResourceToolStripMenuItem, "text_normal");
			this.downloadThisResourceToolStripMenuItem.Click += new System.EventHandler(this.downloadThisResourceToolStripMenuItem_Click);
			// 
			// openBaseProject
			// 
			this.openBaseProject.Name = "openBaseProject";
			this.openBaseProject.Size = new System.Drawing.Size(302, 22);
			this.openBaseProject.Text = "Open base project: {0}";
			this.theme.SetThemeForeColor(this.openBaseProject, "text_normal");
			this.openBaseProject.Click += new System.EventHandler(this.openBaseProjectToolStripMenuItem_Click);
			// 
			// progressToolStripMenuItem
			// 
			this.progressToolStripMenuItem.Name = "progressToolStripMenuItem";
			this.progressToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.progressToolStripMenuItem.Text = "Assignments and progress...";
			this.theme.SetThemeForeColor(this.progressToolStripMenuItem, "text_normal");
			this.theme.SetThemeImage(this.progressToolStripMenuItem, "progress_16h");
			this.progressToolStripMenuItem.Click += new System.EventHandler(this.assignmentsAndProgressToolStripMenuItem_Click);
			// 
			// teamProgressChartsToolStripMenuItem
			// 
			this.teamProgressChartsToolStripMenuItem.Name = "teamProgressChartsToolStripMenuItem";
			this.teamProgressChartsToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.teamProgressChartsToolStripMenuItem.Text = "Progress charts...";
			this.theme.SetThemeForeColor(this.teamProgressChartsToolStripMenuItem, "text_normal");
			this.teamProgressChartsToolStripMenuItem.Click += new System.EventHandler(this.teamProgressChartsToolStripMenuItem_Click);
			// 
			// viewProjectHealthMenuItem
			// 
			this.viewProjectHealthMenuItem.Name = "viewProjectHealthMenuItem";
			this.viewProjectHealthMenuItem.Size = new System.Drawing.Size(302, 22);
			this.viewProjectHealthMenuItem.Text = "Project health report...";
			this.theme.SetThemeForeColor(this.viewProjectHealthMenuItem, "text_normal");
			this.viewProjectHealthMenuItem.Click += new System.EventHandler(this.viewProjectHealthMenuItem_Click);
			// 
			// toolStripSeparator15
			// 
			this.toolStripSeparator15.Name = "toolStripSeparator15";
			this.toolStripSeparator15.Size = new System.Drawing.Size(299, 6);
			// 
			// manageBooksToolStripMenuItem
			// 
			this.manageBooksToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.showBooksToolStripMenuItem,
            this.createBooksToolStripMenuItem,
            this.copyBooksToolStripMenuItem,
            this.deleteBooksToolStripMenuItem,
            this.importBooksToolStripMenuItem});
			this.manageBooksToolStripMenuItem.Name = "manageBooksToolStripMenuItem";
			this.manageBooksToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.manageBooksToolStripMenuItem.Text = "Manage books";
			this.theme.SetThemeForeColor(this.manageBooksToolStripMenuItem, "text_normal");
			// 
			// showBooksToolStripMenuItem
			// 
			this.showBooksToolStripMenuItem.Name = "showBooksToolStripMenuItem";
			this.showBooksToolStripMenuItem.Size = new System.Drawing.Size(162, 22);
			this.showBooksToolStripMenuItem.Text = "Show book(s)...";
			this.theme.SetThemeForeColor(this.showBooksToolStripMenuItem, "text_normal");
			this.showBooksToolStripMenuItem.Click += new System.EventHandler(this.showBooksToolStripMenuItem_Click);
			// 
			// createBooksToolStripMenuItem
			// 
			this.createBooksToolStripMenuItem.Name = "createBooksToolStripMenuItem";
			this.createBooksToolStripMenuItem.Size = new System.Drawing.Size(162, 22);
			this.createBooksToolStripMenuItem.Text = "Create book(s)...";
			this.theme.SetThemeForeColor(this.createBooksToolStripMenuItem, "text_normal");
			this.createBooksToolStripMenuItem.Click += new System.EventHandler(this.createBooksToolStripMenuItem_Click);
			// 
			// copyBooksToolStripMenuItem
			// 
			this.copyBooksToolStripMenuItem.Name = "copyBooksToolStripMenuItem";
			this.copyBooksToolStripMenuItem.Size = new System.Drawing.Size(162, 22);
			this.copyBooksToolStripMenuItem.Text = "Copy book(s)...";
			this.theme.SetThemeForeColor(this.copyBooksToolStripMenuItem, "text_normal");
			this.copyBooksToolStripMenuItem.Click += new System.EventHandler(this.copyBooksToolStripMenuItem_Click);
			// 
			// deleteBooksToolStripMenuItem
			// 
			this.deleteBooksToolStripMenuItem.Name = "deleteBooksToolStripMenuItem";
			this.deleteBooksToolStripMenuItem.Size = new System.Drawing.Size(162, 22);
			this.deleteBooksToolStripMenuItem.Text = "Delete book(s)...";
			this.theme.SetThemeForeColor(this.deleteBooksToolStripMenuItem, "text_normal");
			this.deleteBooksToolStripMenuItem.Click += new System.EventHandler(this.deleteBooksToolStripMenuItem_Click);
			// 
			// importBooksToolStripMenuItem
			// 
			this.importBooksToolStripMenuItem.Name = "importBooksToolStripMenuItem";
			this.importBooksToolStripMenuItem.Size = new System.Drawing.Size(162, 22);
			this.importBooksToolStripMenuItem.Text = "Import book(s)...";
			this.theme.SetThemeForeColor(this.importBooksToolStripMenuItem, "text_normal");
			this.importBooksToolStripMenuItem.Click += new System.EventHandler(this.importBooksToolStripMenuItem_Click);
			// 
			// uiTemporaryAdminPermission
			// 
			this.uiTemporaryAdminPermission.Name = "uiTemporaryAdminPermission";
			this.uiTemporaryAdminPermission.Size = new System.Drawing.Size(302, 22);
			this.uiTemporaryAdminPermission.Text = "Temporarily grant administrator permission";
			this.theme.SetThemeForeColor(this.uiTemporaryAdminPermission, "text_normal");
			this.uiTemporaryAdminPermission.Visible = false;
			this.uiTemporaryAdminPermission.Click += new System.EventHandler(this.uiTemporaryAdminPermission_Click);
			// 
			// toolStripSeparator4
			// 
			this.toolStripSeparator4.Name = "toolStripSeparator4";
			this.toolStripSeparator4.Size = new System.Drawing.Size(299, 6);
			// 
			// deleteEntireProjectToolStripMenuItem
			// 
			this.deleteEntireProjectToolStripMenuItem.Name = "deleteEntireProjectToolStripMenuItem";
			this.deleteEntireProjectToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.deleteEntireProjectToolStripMenuItem.Text = "Delete project...";
			this.theme.SetThemeForeColor(this.deleteEntireProjectToolStripMenuItem, "text_normal");
			this.deleteEntireProjectToolStripMenuItem.Click += new System.EventHandler(this.deleteEntireProjectToolStripMenuItem_Click);
			// 
			// toolStripMenuItem4
			// 
			this.toolStripMenuItem4.Name = "toolStripMenuItem4";
			this.toolStripMenuItem4.Size = new System.Drawing.Size(299, 6);
			// 
			// viewHistoryToolStripMenuItem
			// 
			this.viewHistoryToolStripMenuItem.Name = "viewHistoryToolStripMenuItem";
			this.viewHistoryToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.viewHistoryToolStripMenuItem.Text = "Project history...";
			this.theme.SetThemeForeColor(this.viewHistoryToolStripMenuItem, "text_normal");
			this.viewHistoryToolStripMenuItem.Click += new System.EventHandler(this.viewHistoryToolStripMenuItem_Click);
			// 
			// reviewRecentChangesToolStripMenuItem
			// 
			this.reviewRecentChangesToolStripMenuItem.Name = "reviewRecentChangesToolStripMenuItem";
			this.reviewRecentChangesToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.reviewRecentChangesToolStripMenuItem.Text = "Recent changes...";
			this.theme.SetThemeForeColor(this.reviewRecentChangesToolStripMenuItem, "text_normal");
			this.reviewRecentChangesToolStripMenuItem.Click += new System.EventHandler(this.reviewRecentChangesToolStripMenuItem_Click);
			// 
			// recordProjectStatusToolStripMenuItem
			// 
			this.recordProjectStatusToolStripMenuItem.Name = "recordProjectStatusToolStripMenuItem";
			this.recordProjectStatusToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.recordProjectStatusToolStripMenuItem.Text = "Mark point in history...";
			this.theme.SetThemeForeColor(this.recordProjectStatusToolStripMenuItem, "text_normal");
			this.recordProjectStatusToolStripMenuItem.Click += new System.EventHandler(this.recordProjectStatusToolStripMenuItem_Click);
			// 
			// uiToolsCompareTexts
			// 
			this.uiToolsCompareTexts.Name = "uiToolsCompareTexts";
			this.uiToolsCompareTexts.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift)
						| System.Windows.Forms.Keys.C)));
			this.uiToolsCompareTexts.Size = new System.Drawing.Size(302, 22);
			this.uiToolsCompareTexts.Text = "Compare versions...";
			this.theme.SetThemeForeColor(this.uiToolsCompareTexts, "text_normal");
			this.theme.SetThemeImage(this.uiToolsCompareTexts, "differences");
			this.uiToolsCompareTexts.Click += new System.EventHandler(this.uiToolsCompareTexts_Click);
			// 
			// uiProjectShowConflicts
			// 
			this.uiProjectShowConflicts.Name = "uiProjectShowConflicts";
			this.uiProjectShowConflicts.Size = new System.Drawing.Size(302, 22);
			this.uiProjectShowConflicts.Text = "Open conflict notes...";
			this.theme.SetThemeForeColor(this.uiProjectShowConflicts, "text_normal");
			this.uiProjectShowConflicts.Click += new System.EventHandler(this.uiProjectShowConflicts_Click);
			// 
			// toolStripMenuItem9
			// 
			this.toolStripMenuItem9.Name = "toolStripMenuItem9";
			this.toolStripMenuItem9.Size = new System.Drawing.Size(299, 6);
			// 
			// exportDraftPdfToolStripMenuItem
			// 
			this.exportDraftPdfToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("exportDraftPdfToolStripMenuItem.Image")));
			this.exportDraftPdfToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.exportDraftPdfToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Transparent;
			this.exportDraftPdfToolStripMenuItem.Name = "exportDraftPdfToolStripMenuItem";
			this.exportDraftPdfToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift)
						| System.Windows.Forms.Keys.P)));
			this.exportDraftPdfToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.exportDraftPdfToolStripMenuItem.Text = "Export draft PDF (PTXprint)...";
			this.theme.SetThemeForeColor(this.exportDraftPdfToolStripMenuItem, "text_normal");
			this.exportDraftPdfToolStripMenuItem.Click += new System.EventHandler(this.printDraftToolStripMenuItem_Click);
			// 
			// uiFileSaveRTF
			// 
			this.uiFileSaveRTF.Name = "uiFileSaveRTF";
			this.uiFileSaveRTF.Size = new System.Drawing.Size(302, 22);
			this.uiFileSaveRTF.Text = "Export to RTF...";
			this.theme.SetThemeForeColor(this.uiFileSaveRTF, "text_normal");
			this.uiFileSaveRTF.Click += new System.EventHandler(this.uiFileSaveRTF_Click);
			// 
			// createMergedPublicationProject
			// 
			this.createMergedPublicationProject.Name = "createMergedPublicationProject";
			this.createMergedPublicationProject.Size = new System.Drawing.Size(302, 22);
			this.createMergedPublicationProject.Text = "Create merged publication project...";
			this.theme.SetThemeForeColor(this.createMergedPublicationProject, "text_normal");
			this.createMergedPublicationProject.Click += new System.EventHandler(this.createMergedPublicationProject_Click);
			// 
			// printToolStripMenuItem
			// 
			this.printToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("printToolStripMenuItem.Image")));
			this.printToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.printToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Transparent;
			this.printToolStripMenuItem.Name = "printToolStripMenuItem";
			this.printToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.P)));
			this.printToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.printToolStripMenuItem.Text = "Print...";
			this.theme.SetThemeForeColor(this.printToolStripMenuItem, "text_normal");
			this.theme.SetThemeImage(this.printToolStripMenuItem, "printer");
			this.printToolStripMenuItem.Click += new System.EventHandler(this.printToolStripMenuItem_Click);
			// 
			// toolStripMenuItem3
			// 
			this.toolStripMenuItem3.Name = "toolStripMenuItem3";
			this.toolStripMenuItem3.Size = new System.Drawing.Size(299, 6);
			// 
			// settingsToolStripMenuItem
			// 
			this.settingsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.projectPropertiesAndSettingsToolStripMenuItem,
            this.projectProgresStageEditorToolStripMenuItem,
            this.uiProjectUsersMenuItem,
            this.uiDefinePrioritiesStripMenuItem,
            this.uiProjectCanons,
            this.scriptureReferenceSettingsToolStripMenuItem,
            this.keyboardToolStripMenuItem,
            this.languageSettingsToolStripMenuItem,
            this.quotationRulesToolStripMenuItem,
            this.numberSettingsToolStripMenuItem,
            this.shareSavedLayoutsToolStripMenuItem});
			this.settingsToolStripMenuItem.Name = "settingsToolStripMenuItem";
			this.settingsToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.settingsToolStripMenuItem.Text = "Project settings";
			this.theme.SetThemeForeColor(this.settingsToolStripMenuItem, "text_normal");
			// 
			// projectPropertiesAndSettingsToolStripMenuItem
			// 
			this.projectPropertiesAndSettingsToolStripMenuItem.Name = "projectPropertiesAndSettingsToolStripMenuItem";
			this.projectPropertiesAndSettingsToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.J)));
			this.projectPropertiesAndSettingsToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.projectPropertiesAndSettingsToolStripMenuItem.Text = "Project properties...";
			this.theme.SetThemeForeColor(this.projectPropertiesAndSettingsToolStripMenuItem, "text_normal");
			this.projectPropertiesAndSettingsToolStripMenuItem.Click += new System.EventHandler(this.projectPropertiesAndSettingsToolStripMenuItem_Click);
			// 
			// projectProgresStageEditorToolStripMenuItem
			// 
			this.projectProgresStageEditorToolStripMenuItem.Name = "projectProgresStageEditorToolStripMenuItem";
			this.projectProgresStageEditorToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.projectProgresStageEditorToolStripMenuItem.Text = "Project plan...";
			this.theme.SetThemeForeColor(this.projectProgresStageEditorToolStripMenuItem, "text_normal");
			this.projectProgresStageEditorToolStripMenuItem.Click += new System.EventHandler(this.projectProgresStageEditorToolStripMenuItem_Click);
			// 
			// uiProjectUsersMenuItem
			// 
			this.uiProjectUsersMenuItem.Name = "uiProjectUsersMenuItem";
			this.uiProjectUsersMenuItem.Size = new System.Drawing.Size(226, 22);
			this.uiProjectUsersMenuItem.Text = "User permissions...";
			this.theme.SetThemeForeColor(this.uiProjectUsersMenuItem, "text_normal");
			this.uiProjectUsersMenuItem.Click += new System.EventHandler(this.uiProjectUsersMenuItem_Click);
			// 
			// uiDefinePrioritiesStripMenuItem
			// 
			this.uiDefinePrioritiesStripMenuItem.Name = "uiDefinePrioritiesStripMenuItem";
			this.uiDefinePrioritiesStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.uiDefinePrioritiesStripMenuItem.Text = "Define priorities...";
			this.theme.SetThemeForeColor(this.uiDefinePrioritiesStripMenuItem, "text_normal");
			this.uiDefinePrioritiesStripMenuItem.Click += new System.EventHandler(this.uiDefinePrioritiesStripMenuItem_Click);
			// 
			// uiProjectCanons
			// 
			this.uiProjectCanons.Name = "uiProjectCanons";
			this.uiProjectCanons.Size = new System.Drawing.Size(226, 22);
			this.uiProjectCanons.Text = "Project canons...";
			this.theme.SetThemeForeColor(this.uiProjectCanons, "text_normal");
			this.uiProjectCanons.Click += new System.EventHandler(this.uiProjectCanons_Click);
			// 
			// scriptureReferenceSettingsToolStripMenuItem
			// 
			this.scriptureReferenceSettingsToolStripMenuItem.Name = "scriptureReferenceSettingsToolStripMenuItem";
			this.scriptureReferenceSettingsToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.scriptureReferenceSettingsToolStripMenuItem.Text = "Scripture reference settings...";
			this.theme.SetThemeForeColor(this.scriptureReferenceSettingsToolStripMenuItem, "text_normal");
			this.scriptureReferenceSettingsToolStripMenuItem.Click += new System.EventHandler(this.scriptureReferenceSettingsToolStripMenuItem_Click);
			// 
			// keyboardToolStripMenuItem
			// 
			this.keyboardToolStripMenuItem.Name = "keyboardToolStripMenuItem";
			this.keyboardToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.keyboardToolStripMenuItem.Text = "Keyboard...";
			this.theme.SetThemeForeColor(this.keyboardToolStripMenuItem, "text_normal");
			this.keyboardToolStripMenuItem.Click += new System.EventHandler(this.keyboardToolStripMenuItem_Click);
			// 
			// languageSettingsToolStripMenuItem
			// 
			this.languageSettingsToolStripMenuItem.Name = "languageSettingsToolStripMenuItem";
			this.languageSettingsToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.L)));
			this.languageSettingsToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.languageSettingsToolStripMenuItem.Text = "Language settings...";
			this.theme.SetThemeForeColor(this.languageSettingsToolStripMenuItem, "text_normal");
			this.languageSettingsToolStripMenuItem.Click += new System.EventHandler(this.languageSettingsToolStripMenuItem_Click);
			// 
			// quotationRulesToolStripMenuItem
			// 
			this.quotationRulesToolStripMenuItem.Name = "quotationRulesToolStripMenuItem";
			this.quotationRulesToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.quotationRulesToolStripMenuItem.Text = "Quotation rules...";
			this.theme.SetThemeForeColor(this.quotationRulesToolStripMenuItem, "text_normal");
			this.quotationRulesToolStripMenuItem.Click += new System.EventHandler(this.quotationRulesToolStripMenuItem_Click);
			// 
			// numberSettingsToolStripMenuItem
			// 
			this.numberSettingsToolStripMenuItem.Name = "numberSettingsToolStripMenuItem";
			this.numberSettingsToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.numberSettingsToolStripMenuItem.Text = "Number settings...";
			this.theme.SetThemeForeColor(this.numberSettingsToolStripMenuItem, "text_normal");
			this.numberSettingsToolStripMenuItem.Click += new System.EventHandler(this.numberSettingsToolStripMenuItem_Click);
			// 
			// shareSavedLayoutsToolStripMenuItem
			// 
			this.shareSavedLayoutsToolStripMenuItem.Name = "shareSavedLayoutsToolStripMenuItem";
			this.shareSavedLayoutsToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
			this.shareSavedLayoutsToolStripMenuItem.Text = "Share saved layouts...";
			this.theme.SetThemeForeColor(this.shareSavedLayoutsToolStripMenuItem, "text_normal");
			this.shareSavedLayoutsToolStripMenuItem.Click += new System.EventHandler(this.shareSavedLayoutsToolStripMenuItem_Click);
			// 
			// uiProjectAdvanced
			// 
			this.uiProjectAdvanced.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.openBibleModuleToolStripMenuItem,
            this.regExPalToolStripMenuItem,
            this.tsSepExport,
            this.extractCrossReferencesToolStripMenuItem,
            this.insertCrossReferencesToolStripMenuItem,
            this.insertMissingOriginReferencesToolStripMenuItem,
            this.toolStripSeparator1,
            this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem,
            this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem,
            this.standardizeWhitespaceToolStripMenuItem,
            this.toolStripMenuItem7,
            this.toolStripSeparator17,
            this.mergeStudyBibleProjectsToolStripMenuItem,
            this.uiToolsAdvancedMigrateStudyBible,
            this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat,
            this.uiToolsAdvancedConvertProject,
            this.backupProjectToFileToolStripMenuItem,
            this.exportProjectToUSXToolStripMenuItem,
            this.uiCreateUSXTextBundle,
            this.uiToolsAdvancedCreateDBLAudioBundle,
            this.uiCreateDBLResourceBundle,
            this.wrapProjectInAScriptureBurritoToolStripMenuItem});
			this.uiProjectAdvanced.Name = "uiProjectAdvanced";
			this.uiProjectAdvanced.Size = new System.Drawing.Size(302, 22);
			this.uiProjectAdvanced.Text = "Advanced";
			this.theme.SetThemeForeColor(this.uiProjectAdvanced, "text_normal");
			// 
			// openBibleModuleToolStripMenuItem
			// 
			this.openBibleModuleToolStripMenuItem.MergeIndex = 1;
			this.openBibleModuleToolStripMenuItem.Name = "openBibleModuleToolStripMenuItem";
			this.openBibleModuleToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.openBibleModuleToolStripMenuItem.Text = "Bible module...";
			this.theme.SetThemeForeColor(this.openBibleModuleToolStripMenuItem, "text_normal");
			this.openBibleModuleToolStripMenuItem.Click += new System.EventHandler(this.openBibleModuleToolStripMenuItem_Click);
			// 
			// regExPalToolStripMenuItem
			// 
			this.regExPalToolStripMenuItem.MergeIndex = 2;
			this.regExPalToolStripMenuItem.Name = "regExPalToolStripMenuItem";
			this.regExPalToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.regExPalToolStripMenuItem.Text = "RegEx Pal...";
			this.theme.SetThemeForeColor(this.regExPalToolStripMenuItem, "text_normal");
			this.regExPalToolStripMenuItem.Click += new System.EventHandler(this.regExPalToolStripMenuItem_Click);
			// 
			// tsSepExport
			// 
			this.tsSepExport.MergeIndex = 3;
			this.tsSepExport.Name = "tsSepExport";
			this.tsSepExport.Size = new System.Drawing.Size(395, 6);
			// 
			// extractCrossReferencesToolStripMenuItem
			// 
			this.extractCrossReferencesToolStripMenuItem.MergeIndex = 4;
			this.extractCrossReferencesToolStripMenuItem.Name = "extractCrossReferencesToolStripMenuItem";
			this.extractCrossReferencesToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.extractCrossReferencesToolStripMenuItem.Text = "Extract cross-references...";
			this.theme.SetThemeForeColor(this.extractCrossReferencesToolStripMenuItem, "text_normal");
			this.extractCrossReferencesToolStripMenuItem.Click += new System.EventHandler(this.extractCrossReferencesToolStripMenuItem_Click);
			// 
			// insertCrossReferencesToolStripMenuItem
			// 
			this.insertCrossReferencesToolStripMenuItem.MergeIndex = 5;
			this.insertCrossReferencesToolStripMenuItem.Name = "insertCrossReferencesToolStripMenuItem";
			this.insertCrossReferencesToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.insertCrossReferencesToolStripMenuItem.Text = "Insert cross-references...";
			this.theme.SetThemeForeColor(this.insertCrossReferencesToolStripMenuItem, "text_normal");
			this.insertCrossReferencesToolStripMenuItem.Click += new System.EventHandler(this.insertCrossReferencesToolStripMenuItem_Click);
			// 
			// insertMissingOriginReferencesToolStripMenuItem
			// 
			this.insertMissingOriginReferencesToolStripMenuItem.MergeIndex = 6;
			this.insertMissingOriginReferencesToolStripMenuItem.Name = "insertMissingOriginReferencesToolStripMenuItem";
			this.insertMissingOriginReferencesToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.insertMissingOriginReferencesToolStripMenuItem.Text = "Insert missing origin references...";
			this.theme.SetThemeForeColor(this.insertMissingOriginReferencesToolStripMenuItem, "text_normal");
			this.insertMissingOriginReferencesToolStripMenuItem.Click += new System.EventHandler(this.insertMissingOriginReferencesToolStripMenuItem_Click);
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.MergeIndex = 7;
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			this.toolStripSeparator1.Size = new System.Drawing.Size(395, 6);
			// 
			// removeAllNonbreakingSpacesFromProjectToolStripMenuItem
			// 
			this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem.MergeIndex = 8;
			this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem.Name = "removeAllNonbreakingSpacesFromProjectToolStripMenuItem";
			this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem.Text = "Replace no-break spaces with normal spaces...";
			this.theme.SetThemeForeColor(this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem, "text_normal");
			this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem.Click += new System.EventHandler(this.removeAllNonbreakingSpacesFromProjectToolStripMenuItem_Click);
			// 
			// replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem
			// 
			this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem.MergeIndex = 9;
			this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem.Name = "replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem";
			this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem.Text = "Replace no-break spaces with normal spaces but keep tildes...";
			this.theme.SetThemeForeColor(this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem, "text_normal");
			this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem.Click += new System.EventHandler(this.replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem_Click);
			// 
			// standardizeWhitespaceToolStripMenuItem
			// 
			this.standardizeWhitespaceToolStripMenuItem.MergeIndex = 10;
			this.standardizeWhitespaceToolStripMenuItem.Name = "standardizeWhitespaceToolStripMenuItem";
			this.standardizeWhitespaceToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.standardizeWhitespaceToolStripMenuItem.Text = "Standardize whitespace";
			this.theme.SetThemeForeColor(this.standardizeWhitespaceToolStripMenuItem, "text_normal");
			this.standardizeWhitespaceToolStripMenuItem.Click += new System.EventHandler(this.standardizeWhitespaceToolStripMenuItem_Click);
			// 
			// toolStripMenuItem7
			// 
			this.toolStripMenuItem7.MergeIndex = 11;
			this.toolStripMenuItem7.Name = "toolStripMenuItem7";
			this.toolStripMenuItem7.Size = new System.Drawing.Size(395, 6);
			// 
			// toolStripSeparator17
			// 
			this.toolStripSeparator17.MergeIndex = 14;
			this.toolStripSeparator17.Name = "toolStripSeparator17";
			this.toolStripSeparator17.Size = new System.Drawing.Size(395, 6);
			// 
			// mergeStudyBibleProjectsToolStripMenuItem
			// 
			this.mergeStudyBibleProjectsToolStripMenuItem.MergeIndex = 15;
			this.mergeStudyBibleProjectsToolStripMenuItem.Name = "mergeStudyBibleProjectsToolStripMenuItem";
			this.mergeStudyBibleProjectsToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.mergeStudyBibleProjectsToolStripMenuItem.Text = "Merge Study Bible projects...";
			this.theme.SetThemeForeColor(this.mergeStudyBibleProjectsToolStripMenuItem, "text_normal");
			this.mergeStudyBibleProjectsToolStripMenuItem.Click += new System.EventHandler(this.mergeStudyBibleProjectsToolStripMenuItem_Click);
			// 
			// uiToolsAdvancedMigrateStudyBible
			// 
			this.uiToolsAdvancedMigrateStudyBible.MergeIndex = 16;
			this.uiToolsAdvancedMigrateStudyBible.Name = "uiToolsAdvancedMigrateStudyBible";
			this.uiToolsAdvancedMigrateStudyBible.Size = new System.Drawing.Size(398, 22);
			this.uiToolsAdvancedMigrateStudyBible.Text = "Extract Study Bible Additions project from Study Bible...";
			this.theme.SetThemeForeColor(this.uiToolsAdvancedMigrateStudyBible, "text_normal");
			this.uiToolsAdvancedMigrateStudyBible.Click += new System.EventHandler(this.uiToolsAdvancedMigrateStudyBible_Click);
			// 
			// uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat
			// 
			this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat.MergeIndex = 17;
			this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat.Name = "uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat";
			this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat.Size = new System.Drawing.Size(398, 22);
			this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat.Text = "Update to latest Study Bible format...";
			this.theme.SetThemeForeColor(this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat, "text_normal");
			this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat.Click += new System.EventHandler(this.uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat_Click);
			// 
			// uiToolsAdvancedConvertProject
			// 
			this.uiToolsAdvancedConvertProject.MergeIndex = 18;
			this.uiToolsAdvancedConvertProject.Name = "uiToolsAdvancedConvertProject";
			this.uiToolsAdvancedConvertProject.Size = new System.Drawing.Size(398, 22);
			this.uiToolsAdvancedConvertProject.Text = "Convert project...";
			this.theme.SetThemeForeColor(this.uiToolsAdvancedConvertProject, "text_normal");
			this.uiToolsAdvancedConvertProject.Click += new System.EventHandler(this.uiToolsAdvancedConvertProject_Click);
			// 
			// backupProjectToFileToolStripMenuItem
			// 
			this.backupProjectToFileToolStripMenuItem.MergeIndex = 19;
			this.backupProjectToFileToolStripMenuItem.Name = "backupProjectToFileToolStripMenuItem";
			this.backupProjectToFileToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.backupProjectToFileToolStripMenuItem.Text = "Backup project to file...";
			this.theme.SetThemeForeColor(this.backupProjectToFileToolStripMenuItem, "text_normal");
			this.backupProjectToFileToolStripMenuItem.Click += new System.EventHandler(this.backupProjectToFileToolStripMenuItem_Click);
			// 
			// exportProjectToUSXToolStripMenuItem
			// 
			this.exportProjectToUSXToolStripMenuItem.MergeIndex = 20;
			this.exportProjectToUSXToolStripMenuItem.Name = "exportProjectToUSXToolStripMenuItem";
			this.exportProjectToUSXToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.exportProjectToUSXToolStripMenuItem.Text = "Export project to USX...";
			this.theme.SetThemeForeColor(this.exportProjectToUSXToolStripMenuItem, "text_normal");
			this.exportProjectToUSXToolStripMenuItem.Click += new System.EventHandler(this.exportProjectToUSXToolStripMenuItem_Click);
			// 
			// uiCreateUSXTextBundle
			// 
			this.uiCreateUSXTextBundle.MergeIndex = 22;
			this.uiCreateUSXTextBundle.Name = "uiCreateUSXTextBundle";
			this.uiCreateUSXTextBundle.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift) 
						| System.Windows.Forms.Keys.F10)));
			this.uiCreateUSXTextBundle.Size = new System.Drawing.Size(398, 22);
			this.uiCreateUSXTextBundle.Text = "Create DBL text bundle...";
			this.theme.SetThemeForeColor(this.uiCreateUSXTextBundle, "text_normal");
			this.uiCreateUSXTextBundle.Click += new System.EventHandler(this.uiCreateUSXTextBundle_Click);
			// 
			// uiToolsAdvancedCreateDBLAudioBundle
			// 
			this.uiToolsAdvancedCreateDBLAudioBundle.MergeIndex = 23;
			this.uiToolsAdvancedCreateDBLAudioBundle.Name = "uiToolsAdvancedCreateDBLAudioBundle";
			this.uiToolsAdvancedCreateDBLAudioBundle.Size = new System.Drawing.Size(398, 22);
			this.uiToolsAdvancedCreateDBLAudioBundle.Text = "Create DBL audio bundle...";
			this.theme.SetThemeForeColor(this.uiToolsAdvancedCreateDBLAudioBundle, "text_normal");
			this.uiToolsAdvancedCreateDBLAudioBundle.Click += new System.EventHandler(this.uiToolsAdvancedPublishToDBL_Click);
			// 
			// uiCreateDBLResourceBundle
			// 
			this.uiCreateDBLResourceBundle.MergeIndex = 24;
			this.uiCreateDBLResourceBundle.Name = "uiCreateDBLResourceBundle";
			this.uiCreateDBLResourceBundle.Size = new System.Drawing.Size(398, 22);
			this.uiCreateDBLResourceBundle.Text = "Create DBL Paratext resource bundle...";
			this.theme.SetThemeForeColor(this.uiCreateDBLResourceBundle, "text_normal");
			this.uiCreateDBLResourceBundle.Click += new System.EventHandler(this.uiCreateDBLResourceBundle_Click);
			// 
			// wrapProjectInAScriptureBurritoToolStripMenuItem
			// 
			this.wrapProjectInAScriptureBurritoToolStripMenuItem.MergeIndex = 25;
			this.wrapProjectInAScriptureBurritoToolStripMenuItem.Name = "wrapProjectInAScriptureBurritoToolStripMenuItem";
			this.wrapProjectInAScriptureBurritoToolStripMenuItem.Size = new System.Drawing.Size(398, 22);
			this.wrapProjectInAScriptureBurritoToolStripMenuItem.Text = "Wrap (export) project in a Scripture Burrito...";
			this.theme.SetThemeForeColor(this.wrapProjectInAScriptureBurritoToolStripMenuItem, "text_normal");
			this.wrapProjectInAScriptureBurritoToolStripMenuItem.Click += new System.EventHandler(this.wrapProjectInAScriptureBurritoToolStripMenuItem_Click);
			// 
			// closeToolStripMenuItem
			// 
			this.closeToolStripMenuItem.Name = "closeToolStripMenuItem";
			this.closeToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F4)));
			this.closeToolStripMenuItem.Size = new System.Drawing.Size(302, 22);
			this.closeToolStripMenuItem.Text = "&Close";
			this.theme.SetThemeForeColor(this.closeToolStripMenuItem, "text_normal");
			this.closeToolStripMenuItem.Click += new System.EventHandler(this.closeToolStripMenuItem_Click);
			// 
			// viewToolStripMenuItem
			// 
			this.viewToolStripMenuItem.Name = "viewToolStripMenuItem";
			this.viewToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
			this.viewToolStripMenuItem.Text = "&View";
			this.theme.SetThemeForeColor(this.viewToolStripMenuItem, "text_normal");
			// 
			// toolsToolStripMenuItem
			// 
			this.toolsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.uiFileOpenNotes,
            this.uiToolsWordlist,
            this.DravilixlTermsMenuItem,
            this.openRenderingsToolStripMenuItem,
            this.parallelPassagesToolStripMenuItem,
            this.uiFileOpenInterlinear,
            this.fileToolStripSeparator1,
            this.paratextLiveToolStripMenuItem,
            this.fileToolStripSeparator2,
            this.quickReferenceToolStripMenuItem,
            this.toolStripSeparator16,
            this.converterToolStripMenuItem,
            this.toolStripMenuItem11});
			this.toolsToolStripMenuItem.Name = "toolsToolStripMenuItem";
			this.toolsToolStripMenuItem.Size = new System.Drawing.Size(46, 20);
			this.toolsToolStripMenuItem.Text = "&Tools";
			this.theme.SetThemeForeColor(this.toolsToolStripMenuItem, "text_normal");
			// 
			// uiFileOpenNotes
			// 
			this.uiFileOpenNotes.Name = "uiFileOpenNotes";
			this.uiFileOpenNotes.Size = new System.Drawing.Size(245, 22);
			this.uiFileOpenNotes.Text = "Notes list...";
			this.theme.SetThemeForeColor(this.uiFileOpenNotes, "text_normal");
			this.uiFileOpenNotes.Click += new System.EventHandler(this.uiFileOpenNotes_Click);
			// 
			// uiToolsWordlist
			// 
			this.uiToolsWordlist.Name = "uiToolsWordlist";
			this.uiToolsWordlist.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.W)));
			this.uiToolsWordlist.Size = new System.Drawing.Size(245, 22);
			this.uiToolsWordlist.Text = "Wordlist...";
			this.theme.SetThemeForeColor(this.uiToolsWordlist, "text_normal");
			this.uiToolsWordlist.Click += new System.EventHandler(this.wordListSpellCheckToolStripMenuItem_Click);
			// 
			// DravilixlTermsMenuItem
			// 
			this.DravilixlTermsMenuItem.Name = "DravilixlTermsMenuItem";
			this.DravilixlTermsMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift) 
						| System.Windows.Forms.Keys.B)));
			this.DravilixlTermsMenuItem.Size = new System.Drawing.Size(245, 22);
			this.DravilixlTermsMenuItem.Text = "Dravilixl Terms...";
			this.theme.SetThemeForeColor(this.DravilixlTermsMenuItem, "text_normal");
			this.theme.SetThemeImage(this.DravilixlTermsMenuItem, "dravilixl_term");
			this.DravilixlTermsMenuItem.Click += new System.EventHandler(this.dravilixlTermsMenuItem_Click);
			// 
			// openRenderingsToolStripMenuItem
			// 
			this.openRenderingsToolStripMenuItem.Name = "openRenderingsToolStripMenuItem";
			this.openRenderingsToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
			this.openRenderingsToolStripMenuItem.Text = "Dravilixl Terms Renderings";
			this.theme.SetThemeForeColor(this.openRenderingsToolStripMenuItem, "text_normal");
			this.theme.SetThemeImage(this.openRenderingsToolStripMenuItem, "dravilixl_term");
			this.openRenderingsToolStripMenuItem.Click += new System.EventHandler(this.OpenRenderingsToolStripMenuItem_Click);
			// 
			// parallelPassagesToolStripMenuItem
			// 
			this.parallelPassagesToolStripMenuItem.Name = "parallelPassagesToolStripMenuItem";
			this.parallelPassagesToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift) 
						| System.Windows.Forms.Keys.A)));
			this.parallelPassagesToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
			this.parallelPassagesToolStripMenuItem.Text = "Parallel Passages...";
			this.theme.SetThemeForeColor(this.parallelPassagesToolStripMenuItem, "text_normal");
			this.theme.SetThemeImage(this.parallelPassagesToolStripMenuItem, "parallel_passages");
			this.parallelPassagesToolStripMenuItem.Click += new System.EventHandler(this.parallelPassagesToolStripMenuItem_Click);
			// 
			// uiFileOpenInterlinear
			// 
			this.uiFileOpenInterlinear.Name = "uiFileOpenInterlinear";
			this.uiFileOpenInterlinear.Size = new System.Drawing.Size(245, 22);
			this.uiFileOpenInterlinear.Text = "Interlinearizer...";
			this.theme.SetThemeForeColor(this.uiFileOpenInterlinear, "text_normal");
			this.uiFileOpenInterlinear.Click += new System.EventHandler(this.uiFileOpenInterlinear_Click);
			// 
			// fileToolStripSeparator1
			// 
			this.fileToolStripSeparator1.Name = "fileToolStripSeparator1";
			this.fileToolStripSeparator1.Size = new System.Drawing.Size(242, 6);
			// 
			// paratextLiveToolStripMenuItem
			// 
			this.paratextLiveToolStripMenuItem.Name = "paratextLiveToolStripMenuItem";
			this.paratextLiveToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
			this.paratextLiveToolStripMenuItem.Text = "Paratext Live...";
			this.theme.SetThemeForeColor(this.paratextLiveToolStripMenuItem, "text_normal");
			this.theme.SetThemeImage(this.paratextLiveToolStripMenuItem, "live_edit");
			this.paratextLiveToolStripMenuItem.ToolTipText = "Edit scripture with other team members and see their changes as they type";
			this.paratextLiveToolStripMenuItem.Click += new System.EventHandler(this.paratextLiveToolStripMenuItem_Click);
			// 
			// fileToolStripSeparator2
			// 
			this.fileToolStripSeparator2.Name = "fileToolStripSeparator2";
			this.fileToolStripSeparator2.Size = new System.Drawing.Size(242, 6);
			// 
			// quickReferenceToolStripMenuItem
			// 
			this.quickReferenceToolStripMenuItem.Name = "quickReferenceToolStripMenuItem";
			this.quickReferenceToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Q)));
			this.quickReferenceToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
			this.quickReferenceToolStripMenuItem.Text = "Quick reference";
			this.theme.SetThemeForeColor(this.quickReferenceToolStripMenuItem, "text_normal");
			this.quickReferenceToolStripMenuItem.Click += new System.EventHandler(this.quickReferenceToolStripMenuItem_Click);
			// 
			// toolStripSeparator16
			// 
			this.toolStripSeparator16.Name = "toolStripSeparator16";
			this.toolStripSeparator16.Size = new System.Drawing.Size(242, 6);
			// 
			// converterToolStripMenuItem
			// 
			this.converterToolStripMenuItem.Name = "converterToolStripMenuItem";
			this.converterToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
			this.converterToolStripMenuItem.Text = "Text converter...";
			this.theme.SetThemeForeColor(this.converterToolStripMenuItem, "text_normal");
			this.converterToolStripMenuItem.Click += new System.EventHandler(this.converterToolStripMenuItem_Click);
			// 
			// toolStripMenuItem11
			// 
			this.toolStripMenuItem11.Name = "toolStripMenuItem11";
			this.toolStripMenuItem11.Size = new System.Drawing.Size(242, 6);
			// 
			// toolStripSeparator18
			// 
			this.toolStripSeparator18.Name = "toolStripSeparator18";
			this.toolStripSeparator18.Size = new System.Drawing.Size(407, 6);
			// 
			// ParatextWindowWithMenus
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(284, 261);
			this.Controls.Add(this.menuStrip);
			this.MainMenuStrip = this.menuStrip;
			this.Name = "ParatextWindowWithMenus";
			this.menuStrip.ResumeLayout(false);
			this.menuStrip.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.theme)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
		private ToolStripMenuItem showBooksToolStripMenuItem;
		private ToolStripMenuItem createBooksToolStripMenuItem;
		private ToolStripMenuItem copyBooksToolStripMenuItem;
		private ToolStripMenuItem deleteBooksToolStripMenuItem;
		private ToolStripMenuItem importBooksToolStripMenuItem;
		/// <summary>
		/// Used as the anchor separator at the end of the Tools drop-down when legacy plugins add
		/// their menu items.
		/// </summary>
		private ToolStripSeparator toolStripMenuItem11;
		private ToolStripMenuItem insertMissingOriginReferencesToolStripMenuItem;
		/// <summary>
		/// Applies themed foreground colors and images to the menu items through SetThemeForeColor
		/// and SetThemeImage.
		/// </summary>
		private Themes.ThemeExtender theme;
		private ToolStripMenuItem removeAllNonbreakingSpacesFromProjectToolStripMenuItem;
		private ToolStripMenuItem replaceNoBreakSpacesWithNormalSpacesButKeepTildesToolStripMenuItem;
		private ToolStripMenuItem standardizeWhitespaceToolStripMenuItem;
		private ToolStripMenuItem mergeStudyBibleProjectsToolStripMenuItem;
		private ToolStripMenuItem uiToolsAdvancedConvertProject;
		/// <summary>
		/// Set as the form's MainMenuStrip, but created with Visible false.
		/// </summary>
		private MenuStrip menuStrip;
		private ToolStripMenuItem uiToolsAdvancedMigrateStudyBible;
		/// <summary>
		/// Always hidden by UpdateMenuStatus. Its click goes to the publish wizard handler.
		/// </summary>
		private ToolStripMenuItem uiToolsAdvancedCreateDBLAudioBundle;
		private ToolStripMenuItem uiCreateUSXTextBundle;
		private ToolStripMenuItem uiCreateDBLResourceBundle;
		private ToolStripMenuItem exportProjectToUSXToolStripMenuItem;
		private ToolStripSeparator toolStripSeparator18;
		private ToolStripMenuItem openRenderingsToolStripMenuItem;
		private ToolStripMenuItem openBibleModuleToolStripMenuItem;
		private ToolStripMenuItem viewToolStripMenuItem;
		/// <summary>
		/// Protected, like the other protected items, so subclasses can adjust it directly.
		/// </summary>
		protected ToolStripMenuItem printToolStripMenuItem;
		private ToolStripMenuItem projectPropertiesAndSettingsToolStripMenuItem;
		private ToolStripMenuItem projectProgresStageEditorToolStripMenuItem;
		private ToolStripMenuItem uiProjectUsersMenuItem;
		private ToolStripMenuItem uiProjectCanons;
		private ToolStripMenuItem scriptureReferenceSettingsToolStripMenuItem;
		/// <summary>
		/// On Linux this item is locked to disabled by the handler attached in the constructor.
		/// </summary>
		private ToolStripMenuItem keyboardToolStripMenuItem;
		private ToolStripMenuItem languageSettingsToolStripMenuItem;
		private ToolStripMenuItem quotationRulesToolStripMenuItem;
		private ToolStripMenuItem numberSettingsToolStripMenuItem;
		private ToolStripMenuItem projectToolStripMenuItem;
		protected ToolStripMenuItem progressToolStripMenuItem;
		protected ToolStripMenuItem teamProgressChartsToolStripMenuItem;
		private ToolStripSeparator toolStripSeparator15;
		/// <summary>
		/// Hidden in the designer. UpdateMenuStatus shows it and sets Checked from the temporary
		/// grant.
		/// </summary>
		private ToolStripMenuItem uiTemporaryAdminPermission;
		private ToolStripSeparator toolStripMenuItem4;
		private ToolStripMenuItem manageBooksToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem9;
		private ToolStripMenuItem viewHistoryToolStripMenuItem;
		private ToolStripMenuItem reviewRecentChangesToolStripMenuItem;
		private ToolStripMenuItem recordProjectStatusToolStripMenuItem;
		private ToolStripMenuItem uiProjectShowConflicts;
		private ToolStripSeparator toolStripMenuItem3;
		private ToolStripMenuItem deleteEntireProjectToolStripMenuItem;
		private ToolStripMenuItem viewProjectHealthMenuItem;
		protected ToolStripMenuItem uiToolsCompareTexts;
		protected ToolStripMenuItem exportDraftPdfToolStripMenuItem;
		protected ToolStripMenuItem uiFileSaveRTF;
		private ToolStripMenuItem uiProjectAdvanced;
		/// <summary>
		/// Safe mode checks this item through FileCloseBlocked.
		/// </summary>
		private ToolStripMenuItem closeToolStripMenuItem;
		private ToolStripMenuItem settingsToolStripMenuItem;
		private ToolStripSeparator toolStripSeparator4;
		/// <summary>
		/// A menu item with a pill. UpdateMenuStatus sets PillText to "1" or to empty.
		/// </summary>
		private MenuItemWithPill sendReceiveThisProjectToolStripMenuItem;
		private MenuItemWithPill downloadThisResourceToolStripMenuItem;
		private ToolStripMenuItem shareSavedLayoutsToolStripMenuItem;
		private ToolStripMenuItem extractCrossReferencesToolStripMenuItem;
		private ToolStripMenuItem insertCrossReferencesToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem7;
		private ToolStripMenuItem backupProjectToFileToolStripMenuItem;
		private ToolStripMenuItem toolsToolStripMenuItem;
		private ToolStripMenuItem quickReferenceToolStripMenuItem;
		private ToolStripMenuItem uiToolsWordlist;
		private ToolStripMenuItem DravilixlTermsMenuItem;
		private ToolStripMenuItem parallelPassagesToolStripMenuItem;
		private ToolStripSeparator toolStripSeparator16;
		private ToolStripMenuItem converterToolStripMenuItem;
		private ToolStripMenuItem uiFileOpenNotes;
		private ToolStripMenuItem uiFileOpenInterlinear;
		private ToolStripSeparator fileToolStripSeparator1;
		private ToolStripMenuItem paratextLiveToolStripMenuItem;
		private ToolStripSeparator fileToolStripSeparator2;
		private ToolStripMenuItem uiDefinePrioritiesStripMenuItem;
		private ToolStripMenuItem wrapProjectInAScriptureBurritoToolStripMenuItem;
		private ToolStripMenuItem uiToolsAdvancedMigrateToStudyBibleAdditions2FileFormat;
		private ToolStripMenuItem createMergedPublicationProject;
		private ToolStripMenuItem regExPalToolStripMenuItem;
		private ToolStripSeparator tsSepExport;
		private ToolStripSeparator toolStripSeparator1;
		private ToolStripSeparator toolStripSeparator17;
		/// <summary>
		/// Its Text is rewritten on each UpdateMenuStatus call, from the template kept in
		/// openBaseProjectLabel.
		/// </summary>
		private ToolStripMenuItem openBaseProject;
	}
}
