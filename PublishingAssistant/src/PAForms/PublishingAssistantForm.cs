/*
 * Builds and starts the main Publishing Assistant window: a toolbar of page, column and paragraph
 * buttons with a large context menu of job, export, report and maintenance commands. The
 * constructor and Main do process-wide setup the first time a form is made. The Load handler then
 * sets up progress, alerts, theme, settings, Paratext data, styles, updates, fonts and usage
 * tracking. Load also looks up the active document, if one is open, so the toolbar matches that
 * document's job. PAGlobal carries the shared state (settings, localizer flag, form reference,
 * layout application handle) between these steps, and a startup failure either rethrows from the
 * constructor or exits the application from Load.
 */
namespace PublishingAssistant.PAForms
{
	#region Using directives

	using Paratext.Base.SharedSettings;
	using Paratext.Data;
	using Paratext.Data.Feedback;
	using Paratext.Data.ProblemReporter;
	using Paratext.Data.Users;
	using Paratext.Data.Languages;
	using Paratext.Base.Themes;
	using Microsoft.CSharp;
	using Microsoft.CSharp.RuntimeBinder;
	using NetLoc;
	using Newtonsoft.Json;
	using Newtonsoft.Json.Linq;
	using PtxUtils;
	using PtxUtils.Progress;
	using PtxUtils.UI;
	using PtxUtils.UI.CustomAlert;
	using PtxUtils.UI.Progress;
	using PublishingAssistant.Documents;
	using PublishingAssistant.Feedback;
	using PublishingAssistant.PAForms.Controls;
	using PublishingAssistant.Utilities;
	using SIL.Scripture;
	using System;
	using System.Diagnostics;
	using System.Diagnostics.CodeAnalysis;
	using System.IO;
	using System.Linq;
	using System.Runtime.CompilerServices;
	using System.Security.Policy;
	using System.Threading;
	using System.Windows.Forms;
	using System.Xml.XPath;

    #endregion Using directives
    public partial class PublishingAssistantForm : System.Windows.Forms.Form
    {
        #region Variables
        private string initialFileVersionFolder;
        private ParatextLocalizer _m_Localizer = null;
		private bool isReady;
        #endregion Variables
        #region Properties
        private ParatextLocalizer m_Localizer
        {
            // Synchronized accessors lock on this form instance, so a get and a set from different
            // threads cannot interleave with the subscribe and unsubscribe steps below.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _m_Localizer; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Unhooking the old localizer before replacing it means a reassignment never
                // leaves LanguageChanged firing on a stale localizer or firing twice on the same
                // one.
                if (_m_Localizer != null)
                {
                    _m_Localizer.LanguageChanged -= m_localizer_LanguageChanged;
                }

                _m_Localizer = value;

                // Null is allowed; assigning null just detaches the handler and leaves no
                // subscription.
                if (_m_Localizer != null)
                {
                    _m_Localizer.LanguageChanged += m_localizer_LanguageChanged;
                }
            }
        }
		#endregion Properties

		#region Member Variables
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Menu items are internal rather than private, so other classes in this assembly can reach
        /// them directly.
        /// </summary>
        internal System.Windows.Forms.ToolStripMenuItem EditToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem EditAllChangesFilesToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator12;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator13;
        internal System.Windows.Forms.ToolStripMenuItem EditChangestxtToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem EditUndoChangestxtToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem EditFinalChangestxtToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem EditHeaderChangestxtToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem EditCaptionChangestxtToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem JobSettingsandAdjustmentOverridesToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem OptionsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem uiCreateTemplateToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator11;
        internal System.Windows.Forms.ToolStripMenuItem LibraryManagerToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem DecreaseSizeOfIllustration;
        internal System.Windows.Forms.ToolStripMenuItem IncreaseSizeOfIllustration;
        internal System.Windows.Forms.ToolStripMenuItem AdjustIllustrationsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator7;
        internal System.Windows.Forms.ToolStripMenuItem ViewIgnoredProblemsLogToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem CreateIllustrationReportToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem CreateDiglotWhiteSpaceReportToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ToolsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator10;
        internal System.Windows.Forms.ToolStripMenuItem DetermineInDesignFileVersionToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem PrepareAndSubmitPODBundleToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ChapterVerseToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem GoToToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem RefreshToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ChangeUserInterfaceToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ShowIconsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ViewToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ExitToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator4;
        internal System.Windows.Forms.ToolStripMenuItem ProduceAugmentedRealityJSONToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ResetIllustrationTagsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem UserEditDocumentMetadataToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator8;
        internal System.Windows.Forms.ToolStripMenuItem ViewTraceLogToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem uiReleaseStageBeta;
        internal System.Windows.Forms.ToolStripMenuItem uiReleaseStageNormal;
        internal System.Windows.Forms.ToolStripMenuItem ReleaseStageToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator9;
        internal System.Windows.Forms.ToolStripMenuItem AdvancedToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem AboutToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem CheckForUpdatesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem AutomaticallyUpdatePublishingAssistantToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator6;
        internal System.Windows.Forms.ToolStripMenuItem BackupJobToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ReportAProblemToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator5;
        internal System.Windows.Forms.ToolStripMenuItem MeasurementUnitsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem UserManualToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem WhatsNewToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem HelpToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem SaveNoteFrameEditsAllPagesToolStripMenuItem;
        internal System.Windows.Forms.Timer TimerUploadUsageData;
        internal System.Windows.Forms.Timer TimerCheckForUpdates;
        internal System.Windows.Forms.ToolStripMenuItem SaveNoteFrameEditsSelectedPageToolStripMenuItem;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator3;
        internal System.Windows.Forms.ToolStripMenuItem ExportToUSFMToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ExportStylesToCurrentStylesheetToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem RestoreJobToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem DeleteJobsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem CopyJobToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem MigrateJobToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem OpenInDesignToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem OpenJobToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem CreateInDesignDocumentsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem FileToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem createJobArchiveToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem updateEmailAddressToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem showHelpTextsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem sendReceiveJobsToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem sendReceiveThisJobToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem userPermissionsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiOverwriteThisJobToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem2;
        private System.Windows.Forms.ToolStripMenuItem sendReceiveToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ScriptsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem InteractiveToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator ToolStripSeparator14;
        private System.Windows.Forms.ToolStripSeparator ToolStripSeparator15;
        private System.Windows.Forms.ToolStripSeparator ToolStripSeparator16;
        private System.Windows.Forms.ToolStripSeparator ToolStripSeparator17;
        private System.Windows.Forms.TableLayoutPanel uiMainTableLayoutPanel;
        /// <summary>
        /// Toolbar buttons use NoFocusCuesButton; ProcessDialogKey below keys its special handling
        /// on a focused control of this type.
        /// </summary>
        private NoFocusCuesButton uiCreateNextBookButton;
        private NoFocusCuesButton uiAddAllPagesButton;
        private NoFocusCuesButton uiAddPageButton;
        private NoFocusCuesButton uiValidateAllPagesButton;
        private NoFocusCuesButton uiValidatePageButton;
        private NoFocusCuesButton uiThreadNoteFramesButton;
        private NoFocusCuesButton uiMoveNoteButton;
        private NoFocusCuesButton uiPlaceNotesButton;
        private NoFocusCuesButton uiImportIllustrationsButton;
        private NoFocusCuesButton uiRebuildAllMarginalVersesButton;
        private NoFocusCuesButton uiRebuildMarginalVersesButton;
        private NoFocusCuesButton uiRebuildAllGuttersButton;
        private NoFocusCuesButton uiRebuildGutterButton;
        private NoFocusCuesButton uiUpdateAllHeadersButton;
        private NoFocusCuesButton uiUpdateHeaderButton;
        private NoFocusCuesButton uiAdjustAllPagesButton;
        private NoFocusCuesButton uiAdjustPageButton;
        private NoFocusCuesButton uiExpandPageButton;
        private NoFocusCuesButton uiResetPageButton;
        private NoFocusCuesButton uiShrinkPageButton;
        private NoFocusCuesButton uiExpandColumnButton;
        private NoFocusCuesButton uiResetColumnButton;
        private NoFocusCuesButton uiShrinkColumnButton;
        private NoFocusCuesButton uiShrinkParagraphButton;
        private NoFocusCuesButton uiResetParagraphButton;
        private NoFocusCuesButton uiExpandParagraphButton;
        private System.Windows.Forms.ToolTip uiToolTips;
        private System.Windows.Forms.ToolStripMenuItem uiShowSmallToolbarIconsToolStripMenuItem;
        private NoFocusCuesButton uiMenuButton;
        private System.Windows.Forms.ContextMenuStrip uiMenuStrip;
        private NoFocusCuesButton uiMinimizeButton;
        private System.Windows.Forms.ToolStripMenuItem uiSupportersToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiCreateSRServerReportToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiAdvancedEditDocumentMetadataToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiHighlightViolationsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiThrowExceptionToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiRestoreBackupToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem3;
        private System.Windows.Forms.ToolStripMenuItem uiInsertReplaceTableOfContentsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiUpdateTableOfContentsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiReflectPagesInDocumentToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiRenumberConditionalTextToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiDeleteSRJobToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiDeleteSRCatalogToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiAddMissingCatalogLinksToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiBackupSRServerDataToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiExperimentalRubyToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiEnableToolbarKeyboardShortcutsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiSalvageDocumentToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiRebuildFontCatalogToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiQuickRebuildFontCatalogToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiOpenJobFolderToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiOpenProjectFolderToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiOpenTemplateFolderToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiEditCurrentTxtToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiEditCurrentTxtChildrenToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiEditCurrentTxtAndChildrenToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiEditTemplateToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiEditTemplateChildrenToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uiEditTemplateAndChildrenToolStripMenuItem;
        #endregion Member Variables

        /// <summary>
        /// Windows Forms and the COM calls it relies on need the UI thread to be single-threaded
        /// apartment.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            // Must run before the first window is created; Windows Forms throws
            // InvalidOperationException if it is called after that.
            Application.SetCompatibleTextRenderingDefault(false);
            // Blocks until the main form closes, so all later work happens on this UI thread
            // through events such as Load.
            Application.Run(new PublishingAssistantForm());
        }

		/// <summary>
		/// Starts at DateTime.MinValue, which is earlier than any real timestamp, until something
		/// sets it.
		/// </summary>
		private DateTime menuClosed = DateTime.MinValue;
        public PublishingAssistantForm()
        {
            // The backing field is already null here, so this assignment only confirms that no
            // LanguageChanged handler is attached.
            m_Localizer = null;
            try
            {
                InitializeComponent();
                // Catching TypeLoadException lets the form still construct where a type needed by
                // the DPI-change subscription cannot be loaded; the form then simply does not
                // react to DPI changes.
                try { SubscribeDpiChanged(); } catch (TypeLoadException) { }
				// On the first construction the flag is false, so controls are not localized here;
				// later instances, made after setup has set the flag, get their controls
				// translated straight away.
				if (PAGlobal.NetLocInitialized)
				{
					ParatextLocalizer.Ctrl(this);
				}

				Icon = ResourceUtilities.GetIconResource("PA7");
				// One-time global setup: the version, registration, application settings and
				// default job settings are created only while the flag is false, and the flag is
				// set last, after SetupLocalizer succeeds.
				if (!PAGlobal.NetLocInitialized)
				{
					ParatextInfo.ParatextVersion = new Version("9.4.0.0");
					// Test mode skips installing the real registration implementation.
					if (!UI.TestMode)
                    {
						RegistrationInfo.Implementation = new PARegistrationInfo();
					}
					PAGlobal.AppSettings = new ApplicationSettings();
					// Default job settings are read from DefaultJobSettings.xml in the writable
					// data directory; the second argument is passed as true.
					PAGlobal.Settings = JobSettings.Load(Path.Combine(PathUtilities.WritableDataDirectory, "DefaultJobSettings.xml"), true);
					SetupLocalizer();
					PAGlobal.NetLocInitialized = true;
				}
				// Unlike the block above, the settings folders are read again on every
				// construction.
				PAGlobal.SettingsDirectory = RegistryWOW6432.GetSettingsFolder();
                PAGlobal.P7SettingsFolder = RegistryWOW6432.GetP7SettingsFolder();
				StartLogging();
            }
			catch (PAException ex)
			{
				// The PAException is shown to the user, appended to StartupLog.txt with the date,
				// app version and full exception text, then rethrown so construction still fails.
				ex.ReportToUser();
				File.AppendAllText(Path.Combine(PathUtilities.WritableDataDirectory, "StartupLog.txt"), "\r\nDate: " + DateTime.Now.ToString() +
					"\r\nVersion: " + PAGlobal.AppVersion +
					"\r\nException:\r\n" + ex.ToString() + "\r\n\r\n");
				throw;
			}
			catch (Exception ex)
			{
				// Any exception whose text mentions CaptureFinishedException is rethrown without a
				// message box or log entry; every other one is reported and logged before
				// rethrowing.
				if (!ex.ToString().Contains("CaptureFinishedException"))
				{
					ReportStartupException(ex);
				}
				throw;
			}
        }

        private static void ReportStartupException(Exception ex)
        {
            // Two strings are built: the untranslated message and the localized one, both with the
            // full exception text filled in, so the testable message box gets both forms.
            string message = string.Format("Problem starting Publishing Assistant. Error: {0}", ex);
            string messageLoc = string.Format(Localizer.Str("Problem starting Publishing Assistant. Error: {0}"), ex);
            UI.TestableMessageBox(message, messageLoc, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK,
                MessageBoxIcon.Hand);
            // Each call appends one entry to StartupLog.txt, so the file grows across failed
            // starts and is never truncated here.
            File.AppendAllText(Path.Combine(PathUtilities.WritableDataDirectory, "StartupLog.txt"),
                "\r\nDate: " + DateTime.Now.ToString("u") +
                "\r\nVersion: " + PAGlobal.AppVersion +
                "\r\nException: " + ex + "\r\n\r\n");
        }

        protected override bool ProcessDialogKey(Keys keyData)
        {
            // When the key data passes the Return mask test and focus is on a NoFocusCuesButton,
            // returning true marks the key as handled, so the base form's dialog-key processing
            // never sees it.
            if ((keyData & Keys.Return) == Keys.Return)
            {
                if (ActiveControl is NoFocusCuesButton)
                {
                    return true;
                }
            }
            return base.ProcessDialogKey(keyData);
        }

        private void PublishingAssistantForm_Load(object sender, EventArgs e)
        {
            // The global form reference is set before anything else, so code run inside the
            // wrapper below can already reach this form.
            PAGlobal.PublishingAssistantForm = this;
            // Declared outside the lambda so the lookup further down can fill them and the
            // button-visibility step can read them.
            PublishingAssistant.Documents.PADocument doc = null;
            PABook book = null;
            // The whole start-up sequence runs as a delegate passed to
            // PageToolsExecuteStartingInDesign, which wraps it.
            PageToolsExecuteStartingInDesign(() =>
            {
                try
                {
                    // Ensure there aren't other instances of the app trying to run at the same time
                    PAUtilities.CheckForOtherInstances();

                    // The object cache is cleared before any document is looked up, so lookups in
                    // this session start empty.
                    IDObjectCache.ClearCache();
                    Application.ApplicationExit += OnApplicationExit;
                    // Initialize and install our custom handlers
                    ProgressUtils.Implementation = new ProgressUtilsImpl();
                    ((ProgressUtilsImpl)ProgressUtils.Implementation).HandleError += ex =>
                                                     ErrorReporter.Default.ReportException(ex);

                    Alert.Implementation = new CustomAlert();

                    // Environment.SetEnvironmentVariable without a target sets the variable for
                    // this process only, so it applies to this process and any child process it
                    // starts afterwards.
                    Environment.SetEnvironmentVariable("ENGINE", "Firefox");

					WinformsTheme.Initialize(false);

					CheckRegistration();

                    // The form stays hidden while the splash screen shows and is made visible
                    // again only after the splash closes below.
                    this.Visible = false;

                    PublishingAssistant.Utilities.WindowUtilities.ShowSplashScreen(false);

                    FeedbackManager.Initialize(new PATrackerManager());

                    // GetKeyState returns a negative value while the key is down, so holding Shift
                    // during start-up offers the reset; the prompt is skipped in test mode.
                    if (!UI.TestMode && (FormUtilities.GetKeyState((int) System.Windows.Forms.Keys.ShiftKey) < 0)
						&& UI.TestableMessageBox("Do you wish to reset all of your Publishing Assistant settings? Note!  This will not change any job settings.", Localizer.Str("Do you wish to reset all of your Publishing Assistant settings?") + "\r\n" + Localizer.Str("Note!  This will not change any job settings."),
                        Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNo, MessageBoxIcon.Hand) == DialogResult.Yes)
                    {
                        // A reset deletes publishingassistant.ini, clears the in-memory
                        // application settings and runs the language-selection handler with null
                        // arguments, so that handler must tolerate null sender and args.
                        File.Delete(Path.Combine(PublishingAssistant.Utilities.PathUtilities.WritableDataDirectory, "publishingassistant.ini"));
                        PAGlobal.AppSettings.ResetSettings();
						LocalizationToolStripMenuItem_Click(null, null);
                    }
                    PAGlobal.AppSettings.SetFormPosition(this, false);
                    // The Show Icons item is hidden, but its Checked state is still passed to
                    // ShowIcons further down.
                    ShowIconsToolStripMenuItem.Visible = false;
                    // The comparison is exact and case-sensitive: a missing setting yields
                    // "False", and only the stored text "True" checks the item; "true" leaves it
                    // unchecked.
                    uiShowSmallToolbarIconsToolStripMenuItem.Checked = PAGlobal.AppSettings.GetSetting("Current", "ShowSmallIcons", "False") == "True";

					// ICU is located first, before the writing systems and the Paratext project
					// collection below are initialized.
					ICUDllLocator.Initialize(false, true);
                    if (!UI.TestMode)
                    {
						WritingSystemRepository.Initialize(null);
                    }

                    ScrTextCollection.Initialize(PAGlobal.SettingsDirectory, false);
					// The versification table implementation is installed right after the project
					// collection is initialized; any collection load errors are then written to
					// the trace.
					SIL.Scripture.Versification.Table.Implementation = new ParatextVersificationTable();
					Trace.WriteLine(ScrTextCollection.ErrorMessagesFormatted);
					PtxUtils.DataSettings<PtxUtils.IPtxUtilsSettings>.Initialize(new ConfigurationPersistedPtxUtilsSettings());

					SetupStylesAndTemplates();

                    // Proxy setup comes before the updater, the error handler and the asynchronous
                    // update check, which run in that order.
                    PAUtilities.SetupProxy();
                    SetupUpdater();
                    SetupErrorHandler();
                    PAUtilities.CheckForUpdatesAsync();

                    if (!UI.TestMode)
                    {
                        // The font catalog is built in the writable data directory, except in test
                        // mode.
                        FontCatalog.Init(PublishingAssistant.Utilities.PathUtilities.WritableDataDirectory);
                    }
                    // Right-to-left layout is chosen by exact match: "ar" gives true, while any
                    // other id, including "ar-SA", gives false.
                    PAGlobal.UiIsRTL = Localizer.Default.LanguageId == "ar";
                    SetupUsageTracker();
                    try
                    {
                        // An active document is fetched only if the layout application is running
                        // and has at least one document open; otherwise doc and book stay null.
                        if (IDUtilities.IsIDAppRunning())
							if (PAGlobal.IDApp.Documents.Count > 0)
								ActiveCacheUtilities.GetActiveDocumentWithProgressBar(out doc, out book);
                    }
                    catch (PAException ex)
                    {
                        // If the lookup fails, the application handle, document and book are all
                        // cleared, so start-up goes on as if no document were open.
                        ex.ReportToUser();
                        PAGlobal.IDApp = null;
                        doc = null;
                        book = null;
                    }
                    catch (Exception ex)
                    {
                        ErrorUtils.LogException(ex);
						PAGlobal.IDApp = null;
						doc = null;
						book = null;
					}
                    // With a document, the buttons are shown for that document's job; with none,
                    // ShowHideButtons gets null.
                    if (doc != null)
                    {
                        ShowHideButtons(doc.Job);
                    }
                    else
                    {
                        ShowHideButtons(null);
                    }
                    ShowIcons(ShowIconsToolStripMenuItem.Checked);
                    // The splash is closed before the form becomes visible, then scaling is
                    // adjusted and the saved bounds are restored in Normal window state.
                    PASplashScreen.CloseSplashScreen();

					Visible = true;

					AdjustFormForScaling();

                    DialogState.RestoreForm(this, Bounds, FormWindowState.Normal);

				}
				catch (PAException ex)
                {
                    // A failure anywhere in start-up is reported, then Application.Exit closes the
                    // application rather than leaving a half-initialized window open.
                    ex.ReportToUser();
                    Application.Exit();
                }
                catch (Exception ex)
                {
                    // Unexpected exceptions are both logged and sent to the error reporter before
                    // exiting.
                    ErrorUtils.LogException(ex);
					ErrorReporter.Default.ReportException(ex);
					Application.Exit();
                }
            });
        }
    }
}
