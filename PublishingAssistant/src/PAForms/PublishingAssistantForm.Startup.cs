/*
 * Runs the start-up and shutdown work of the main Publishing Assistant window, and keeps its
 * toolbar in step with display scaling and job type. Static start-up steps set up trace logging,
 * check the Paratext registration, and wire up error reporting and the update service. The
 * registration check can copy a newer registration file from another installed Paratext version,
 * and several steps are skipped while testing or debugging. Registration problems end start-up by
 * throwing InvalidPADataException or QuietPACancel, and a registration copy always ends in
 * QuietPACancel. Instance methods pick toolbar images for the DPI factor, show or hide the
 * custom-layout buttons and start usage tracking, all sharing state through PAGlobal.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using Paratext.Base;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using Paratext.Data.RegistryServerAccess;
using Paratext.Data.Users;
using PtxUtils;
using PublishingAssistant.Properties;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// The main PA user interface window.
    /// </summary>
    public partial class PublishingAssistantForm : Form
    {
        /// <summary>
        /// Sets the toolbar button images to fit the display scaling.
        /// </summary>
        private void AdjustFormForScaling()
        {
            // The factor is compared with the geometric means of adjacent image sizes (1, 1.25,
            // 1.5, 2), so each image set covers the range nearest to it: sqrt(1.25)≈1.118,
            // sqrt(1.875)≈1.369, sqrt(3)≈1.732. For example, a factor of 1.25 fails the first
            // test, passes the second and gets the X125 images.
            double dpiScalingFactor = FormUtilities.DpiScalingFactor(this);
            // The small-icons menu item forces the X1 set whatever the scaling, because it is
            // tested in the first branch before any larger set is considered.
            if (dpiScalingFactor <= Math.Sqrt(1.25) ||
                uiShowSmallToolbarIconsToolStripMenuItem.Checked)
            {
                // do X1
                uiShrinkParagraphButton.Image = Resources.shrinkParagraphX1;
                uiResetParagraphButton.Image = Resources.resetParagraphX1;
                uiExpandParagraphButton.Image = Resources.expandParagraphX1;
                uiShrinkColumnButton.Image = Resources.shrinkColumnX1;
                uiResetColumnButton.Image = Resources.resetColumnX1;
                uiExpandColumnButton.Image = Resources.expandColumnX1;
                uiShrinkPageButton.Image = Resources.shrinkPageX1;
                uiResetPageButton.Image = Resources.resetPageX1;
                uiExpandPageButton.Image = Resources.expandPageX1;
                uiAdjustPageButton.Image = Resources.adjustSelectedPageX1;
                uiAdjustAllPagesButton.Image = Resources.adjustAllPagesX1;
                uiUpdateHeaderButton.Image = Resources.updateHeaderOnSelectedPageX1;
                uiUpdateAllHeadersButton.Image = Resources.updateHeaderOnAllPagesX1;
                uiRebuildGutterButton.Image = Resources.rebuildGutterRuleX1;
                uiRebuildAllGuttersButton.Image = Resources.rebuildGutterRuleOnAllPagesX1;
                uiRebuildMarginalVersesButton.Image = Resources.rebuildVerseInMarginX1;
                uiRebuildAllMarginalVersesButton.Image = Resources.rebuildVerseInMarginOnAllPagesX1;
                uiImportIllustrationsButton.Image = Resources.importPictureX1;
                uiPlaceNotesButton.Image = Resources.placeNotesX1;
                uiMoveNoteButton.Image = Resources.moveNoteX1;
                uiThreadNoteFramesButton.Image = Resources.splitNoteX1;
                uiValidatePageButton.Image = Resources.validateSelectedPageX1;
                uiValidateAllPagesButton.Image = Resources.validateAllPagesX1;
                uiAddPageButton.Image = Resources.addPageX1;
                uiAddAllPagesButton.Image = Resources.addPageToEndDocumentX1;
                uiCreateNextBookButton.Image = Resources.createNextBookX1;
                // Each branch returns after assigning all its images so the larger sets below
                // never overwrite them; a new toolbar button needs an assignment in all four sets.
                return;
            }
            // Reached only when the factor is above about 1.118 and the small-icons option is off;
            // up to about 1.369 (for example 1.25) the 1.25-size images are used.
            if (dpiScalingFactor <= Math.Sqrt(1.25 * 1.5))
            {
                // do X125
                uiShrinkParagraphButton.Image = Resources.shrinkParagraphX125;
                uiResetParagraphButton.Image = Resources.resetParagraphX125;
                uiExpandParagraphButton.Image = Resources.expandParagraphX125;
                uiShrinkColumnButton.Image = Resources.shrinkColumnX125;
                uiResetColumnButton.Image = Resources.resetColumnX125;
                uiExpandColumnButton.Image = Resources.expandColumnX125;
                uiShrinkPageButton.Image = Resources.shrinkPageX125;
                uiResetPageButton.Image = Resources.resetPageX125;
                uiExpandPageButton.Image = Resources.expandPageX125;
                uiAdjustPageButton.Image = Resources.adjustSelectedPageX125;
                uiAdjustAllPagesButton.Image = Resources.adjustAllPagesX125;
                uiUpdateHeaderButton.Image = Resources.updateHeaderOnSelectedPageX125;
                uiUpdateAllHeadersButton.Image = Resources.updateHeaderOnAllPagesX125;
                uiRebuildGutterButton.Image = Resources.rebuildGutterRuleX125;
                uiRebuildAllGuttersButton.Image = Resources.rebuildGutterRuleOnAllPagesX125;
                uiRebuildMarginalVersesButton.Image = Resources.rebuildVerseInMarginX125;
                uiRebuildAllMarginalVersesButton.Image = Resources.rebuildVerseInMarginOnAllPagesX125;
                uiImportIllustrationsButton.Image = Resources.importPictureX125;
                uiPlaceNotesButton.Image = Resources.placeNotesX125;
                uiMoveNoteButton.Image = Resources.moveNoteX125;
                uiThreadNoteFramesButton.Image = Resources.splitNoteX125;
                uiValidatePageButton.Image = Resources.validateSelectedPageX125;
                uiValidateAllPagesButton.Image = Resources.validateAllPagesX125;
                uiAddPageButton.Image = Resources.addPageX125;
                uiAddAllPagesButton.Image = Resources.addPageToEndDocumentX125;
                uiCreateNextBookButton.Image = Resources.createNextBookX125;
                return;
            }
            // Factors above about 1.369 up to about 1.732, such as 1.5, get the 1.5-size images.
            if (dpiScalingFactor <= Math.Sqrt(1.5 * 2))
            {
                // do X15
                uiShrinkParagraphButton.Image = Resources.shrinkParagraphX15;
                uiResetParagraphButton.Image = Resources.resetParagraphX15;
                uiExpandParagraphButton.Image = Resources.expandParagraphX15;
                uiShrinkColumnButton.Image = Resources.shrinkColumnX15;
                uiResetColumnButton.Image = Resources.resetColumnX15;
                uiExpandColumnButton.Image = Resources.expandColumnX15;
                uiShrinkPageButton.Image = Resources.shrinkPageX15;
                uiResetPageButton.Image = Resources.resetPageX15;
                uiExpandPageButton.Image = Resources.expandPageX15;
                uiAdjustPageButton.Image = Resources.adjustSelectedPageX15;
                uiAdjustAllPagesButton.Image = Resources.adjustAllPagesX15;
                uiUpdateHeaderButton.Image = Resources.updateHeaderOnSelectedPageX15;
                uiUpdateAllHeadersButton.Image = Resources.updateHeaderOnAllPagesX15;
                uiRebuildGutterButton.Image = Resources.rebuildGutterRuleX15;
                uiRebuildAllGuttersButton.Image = Resources.rebuildGutterRuleOnAllPagesX15;
                uiRebuildMarginalVersesButton.Image = Resources.rebuildVerseInMarginX15;
                uiRebuildAllMarginalVersesButton.Image = Resources.rebuildVerseInMarginOnAllPagesX15;
                uiImportIllustrationsButton.Image = Resources.importPictureX15;
                uiPlaceNotesButton.Image = Resources.placeNotesX15;
                uiMoveNoteButton.Image = Resources.moveNoteX15;
                uiThreadNoteFramesButton.Image = Resources.splitNoteX15;
                uiValidatePageButton.Image = Resources.validateSelectedPageX15;
                uiValidateAllPagesButton.Image = Resources.validateAllPagesX15;
                uiAddPageButton.Image = Resources.addPageX15;
                uiAddAllPagesButton.Image = Resources.addPageToEndDocumentX15;
                uiCreateNextBookButton.Image = Resources.createNextBookX15;
                return;
            }
            // do X2
            uiShrinkParagraphButton.Image = Resources.shrinkParagraphX2;
            uiResetParagraphButton.Image = Resources.resetParagraphX2;
            uiExpandParagraphButton.Image = Resources.expandParagraphX2;
            uiShrinkColumnButton.Image = Resources.shrinkColumnX2;
            uiResetColumnButton.Image = Resources.resetColumnX2;
            uiExpandColumnButton.Image = Resources.expandColumnX2;
            uiShrinkPageButton.Image = Resources.shrinkPageX2;
            uiResetPageButton.Image = Resources.resetPageX2;
            uiExpandPageButton.Image = Resources.expandPageX2;
            uiAdjustPageButton.Image = Resources.adjustSelectedPageX2;
            uiAdjustAllPagesButton.Image = Resources.adjustAllPagesX2;
            uiUpdateHeaderButton.Image = Resources.updateHeaderOnSelectedPageX2;
            uiUpdateAllHeadersButton.Image = Resources.updateHeaderOnAllPagesX2;
            uiRebuildGutterButton.Image = Resources.rebuildGutterRuleX2;
            uiRebuildAllGuttersButton.Image = Resources.rebuildGutterRuleOnAllPagesX2;
            uiRebuildMarginalVersesButton.Image = Resources.rebuildVerseInMarginX2;
            uiRebuildAllMarginalVersesButton.Image = Resources.rebuildVerseInMarginOnAllPagesX2;
            uiImportIllustrationsButton.Image = Resources.importPictureX2;
            uiPlaceNotesButton.Image = Resources.placeNotesX2;
            uiMoveNoteButton.Image = Resources.moveNoteX2;
            uiThreadNoteFramesButton.Image = Resources.splitNoteX2;
            uiValidatePageButton.Image = Resources.validateSelectedPageX2;
            uiValidateAllPagesButton.Image = Resources.validateAllPagesX2;
            uiAddPageButton.Image = Resources.addPageX2;
            uiAddAllPagesButton.Image = Resources.addPageToEndDocumentX2;
            uiCreateNextBookButton.Image = Resources.createNextBookX2;
        }
        #region Program Startup

        /// <summary>
        /// Routes all Trace output to the log file and the problem-report listener, then records
        /// the environment for this session; PAGlobal.Logger is set here and later closed by
        /// OnApplicationExit.
        /// </summary>
        private static void StartLogging()
        {
            // Clearing first removes every listener already registered, including the default one,
            // so output goes only to the two listeners added below.
            Trace.Listeners.Clear();
            // The log file lives in the writable data directory; the second argument is passed to
            // LogTraceListener as given.
            PAGlobal.Logger = new LogTraceListener(Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistant.log"), 1638400);
            Trace.Listeners.Add(PAGlobal.Logger);
            Trace.Listeners.Add(new PAReportProblemTraceListener());
            // Two blank lines set this session's entries apart in the log before the start-up
            // details are written.
            Trace.WriteLine("");
            Trace.WriteLine("");
            Trace.TraceInformation("Starting Publishing Assistant version {0}", PAGlobal.AppVersion);
            Trace.WriteLine("   Windows Locale = " + LocaleUtilities.LocaleDisplayName());
            Trace.WriteLine("   WritableDataPath = " + PathUtilities.WritableDataDirectory);
            Trace.WriteLine("   App_Path = " + PathUtilities.AppPath);
            Trace.WriteLine("   Registration Info = " + PathUtilities.GetRegistrationPath());
            Trace.WriteLine("   Internet Settings = " + Path.Combine(ParatextInfo.AppDataFolder, "InternetSettings.xml"));
            Trace.WriteLine("   Paratext Settings Directory = " + PAGlobal.SettingsDirectory);

            PADeveloper.LogSupporterStatus();

            // Administrator runs and any Internet access status other than Enabled are written
            // with a ### prefix; otherwise nothing is logged for them.
            if (WindowsUtilities.IsWindowsAdministrator())
            { Trace.TraceInformation("### {0}", "This user is running as an administrator."); }

            if (InternetAccess.Status != Paratext.Data.InternetUse.Enabled)
            { Trace.TraceInformation("### {0}", "Internet Access is " + InternetAccess.Status + "."); }
        }

        /// <summary>
        /// Start-up gate for the registration, where each failure ends start-up with an exception,
        /// so a normal return means start-up may continue. The order is local validity, then server
        /// validation (skipped in test mode), then the approval flag.
        /// </summary>
        private static void CheckRegistration()
        {
            if (!RegistrationInfo.DefaultUser.IsValid)
            {
                // The fix attempt comes first; if it copies another version's registration it
                // throws QuietPACancel itself, so the exceptions below are reached only when
                // nothing was copied.
                AttemptRegistrationFix();
                // An administrator with no registration file while IDUtilities.IsIDAppRunning() is
                // true gets a separate message instead of the general one below.
                if (WindowsUtilities.IsWindowsAdministrator() && !File.Exists(PathUtilities.GetRegistrationPath()) && IDUtilities.IsIDAppRunning())
                {
                    throw new InvalidPADataException("This isn't supposed to happen.", Localizer.Str("This isn't supposed to happen."));
                }
                throw new InvalidPADataException("In order to use Publishing Assistant (1) Paratext 8.0 or 9.X must be installed and (2) your Paratext registration must include permission to use Publishing Assistant.",
                    Localizer.Str("In order to use Publishing Assistant (1) Paratext 8.0 or 9.X must be installed and (2) your Paratext registration must include permission to use Publishing Assistant."));
            }

            if (!UI.TestMode)
            {
                // The agent string is set before the registry server is initialized and asked to
                // validate the registration.
                RESTClient.OverrideApplicationAgent = "PA/" + PAGlobal.AppVersion;

                RegistryServer.Initialize(null, RegistrationInfo.DefaultUser);
                // A failed server check also tries the local fix before reporting the registration
                // as invalid.
                if (!RegistryServer.Default.ValidateRegistration())
                {
                    AttemptRegistrationFix();
                    throw new InvalidPADataException("Your Paratext registration is invalid. You should download it again. Then update Paratext 8.0 or 9.X with this new registration code.",
                        Localizer.Str("Your Paratext registration is invalid. You should download it again. Then update Paratext 8.0 or 9.X with this new registration code."));
                }
            }

            // Test mode overrides the registry value, so tests never reach the approval warning.
            PAGlobal.IsPAApproved = RegistrationInfo.DefaultUser.IsPAApproved;
            if (UI.TestMode) PAGlobal.IsPAApproved = true;
            if (!PAGlobal.IsPAApproved)
            {// It should say if the user wants to continue
                Trace.TraceInformation("### {0}", "This user is not PA approved.");
                // OK lets an unapproved user carry on without support; Cancel throws QuietPACancel
                // to stop start-up.
                if (WarningForm.ShowWarning("The Paratext registry says that you have not been trained to use Publishing Assistant. If this is incorrect, contact the person who trained you to update the Paratext registry. You are welcome to continue using Publishing Assistant without support.",
                    Localizer.Str("The Paratext registry says that you have not been trained to use Publishing Assistant. If this is incorrect, contact the person who trained you to update the Paratext registry. You are welcome to continue using Publishing Assistant without support."),
                    Localizer.Str("Publishing Assistant"), MessageBoxButtons.OKCancel, warningKey: WarningForm.WarningKey.NotPAApproved) == DialogResult.Cancel)
                {
                    throw new QuietPACancel("The user wants to fix the registration problem");
                }
            }
            // Reached only after every check has passed, so the user name is logged just for runs
            // that go on starting.
            Trace.WriteLine("   User Name = " + RegistrationInfo.DefaultUser.Name);
        }

        /// <summary>
        /// Looks for a registration file from another Paratext installation that differs from this
        /// program's own and offers to copy the most recently written one. It returns quietly when
        /// none is found or the user declines; after a copy it throws QuietPACancel so the new
        /// registration takes effect on restart.
        /// </summary>
        private static void AttemptRegistrationFix()
        {
            string baseLocalAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            DateTime dtMostRecent = DateTime.MinValue;
            string sthisParatextVersion = "";
            string sparatextRegistrationInfo = "";
            string sownRegistrationInfo = PathUtilities.GetRegistrationPath();

            // Candidate folders under the local application data folder; a candidate whose
            // contents equal the current registration is skipped.
            List<string> versions = new List<string> { "Paratext80", "Paratext90", "Paratext91", "Paratext92", "Paratext93", "Paratext94", "Paratext95", "Paratext96" };
            foreach (string version in versions)
            {
                string registrationFile = Path.Combine(baseLocalAppData, version, "RegistrationInfo.xml");
                // When this program has no registration file yet, any existing candidate qualifies
                // without comparing contents.
                if (File.Exists(registrationFile) && (!File.Exists(sownRegistrationInfo) || File.ReadAllText(sownRegistrationInfo) != File.ReadAllText(registrationFile)))
                {
                    // Keeps the newest file by last write time; with equal times the earlier
                    // folder in the list wins, because the test is strictly greater.
                    if (File.GetLastWriteTime(registrationFile) > dtMostRecent)
                    {
                        dtMostRecent = File.GetLastWriteTime(registrationFile);
                        sthisParatextVersion = version;
                        sparatextRegistrationInfo = registrationFile;
                    }
                }
            }

            // MinValue still here means no candidate qualified, so there is nothing to offer.
            if (dtMostRecent == DateTime.MinValue)
                return;

            bool bموافقة = true;
            // The user is asked only when a registration file already exists; with none, the copy
            // goes ahead without a prompt.
            if (File.Exists(sownRegistrationInfo))
            {
                // Builds a readable version from the folder name's last two characters, for
                // example "Paratext96" gives "Paratext 9.6" and "Paratext80" gives "Paratext 8.0".
                string sParatextVersion = ("Paratext " + sthisParatextVersion.Substring(sthisParatextVersion.Length - 2, 1) + "." + sthisParatextVersion.Substring(sthisParatextVersion.Length - 1, 1));
                string sMessageEnglish = string.Format("There appears to be a problem with your {0} registration information. Would you like to replace it with your {1} registration information?", "Paratext 9.4", sParatextVersion);
                string sMessage = string.Format(Localizer.Str("There appears to be a problem with your {0} registration information. Would you like to replace it with your {1} registration information?"), "Paratext 9.4", sParatextVersion);
                // Both the English and the localized text go to UI.TestableMessageBox; only Yes
                // allows the copy.
                bموافقة = (UI.TestableMessageBox(sMessageEnglish, sMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes);
            }
            if (bموافقة)
            {
                // This path is the chosen version's InternetSettings.xml, which is checked before
                // the registration is copied.
                string sParatextRegistrationInfoInternet = Path.Combine(baseLocalAppData, sthisParatextVersion, "InternetSettings.xml");
                if (File.Exists(sParatextRegistrationInfoInternet))
                {
                    // Use the other version's internet access setting if it is enabled
                    // and that of Paratext 9.4 is disabled
                    string sOwnIntenetAccessFileName = Path.Combine(baseLocalAppData, "Paratext94", "InternetSettings.xml");
                    // Copies the other version's settings only when the Paratext94 settings file
                    // exists, lacks the enabled PermittedInternetUse element, and the other file
                    // has it. The test is a plain text search, so the element must appear exactly
                    // as written.
                    if (File.Exists(sOwnIntenetAccessFileName) &&
                        !File.ReadAllText(sOwnIntenetAccessFileName).Contains("<PermittedInternetUse>Enabled</PermittedInternetUse>") &&
                        File.ReadAllText(sParatextRegistrationInfoInternet).Contains("<PermittedInternetUse>Enabled</PermittedInternetUse>"))
                    {
                        File.Copy(sParatextRegistrationInfoInternet, sOwnIntenetAccessFileName, true);
                    }
                }
                // Overwrites this program's registration file, then throws without exception, so
                // start-up stops and the user must restart.
                File.Copy(sparatextRegistrationInfo, sownRegistrationInfo, true);
                throw new QuietPACancel("You need to restart Publishing Assistant for the new registration to take effect.", Localizer.Str("You need to restart Publishing Assistant for the new registration to take effect."));
            }
        }

        /// <summary>
        /// Outside test mode every exit is logged as unexpected; flushing before Close writes any
        /// buffered trace output before the log is closed.
        /// </summary>
        private static void OnApplicationExit(object sender, EventArgs e)
        {
            if (!UI.TestMode)
            { Trace.TraceInformation("### {0}", "Publishing Assistant unexpectedly shutting down"); }
            Trace.Flush();
            PAGlobal.Logger.Close();
        }
        #endregion

        #region Profile Settings and Button States

        /// <summary>
        /// Shows the custom layout buttons for custom layout jobs and hides them otherwise.
        /// </summary>
        /// <param name="job">The current job, or null to read the job type from the active book's job specs file</param>
        public void ShowHideButtons(Job job = null)
        {
            // Defaults to the standard layout, so an ID app that is not running, no open books, a
            // missing specs file or a failing job all hide the custom-layout buttons.
            bool bCustomLayoutMode = false;
            if (job == null)
            {
                // if no job, try to find out from the job specs file
                if (IDUtilities.IsIDAppRunning() &&
                    PAGlobal.IDApp.Books.Count > 0)
                {
                    // Only the active book's specs file is read, and the job type is found by a
                    // plain text search for either custom-layout setting.
                    string sFilePath = PathUtilities.GetJobSpecsPath(PAGlobal.IDApp.ActiveBook.FilePath);
                    if (File.Exists(sFilePath))
                    {
                        string sAllText = File.ReadAllText(sFilePath);
                        bCustomLayoutMode =
                            sAllText.Contains("ppJobType=CustomLayoutStandard") ||
                            sAllText.Contains("ppJobType=CustomLayoutExtended");
                    }
                }
            }
            else
            {
                // Reading JobSpecs can throw: a PAException is shown to the user, others are only
                // logged, and either way the standard layout is used.
                try
                {
                    bCustomLayoutMode = job.JobSpecs != null &&
                        (job.JobSpecs.JobType == JobTypes.CustomLayoutExtended || job.JobSpecs.JobType == JobTypes.CustomLayoutStandard);
                }
                catch (PAException pae)
                {
                    pae.ReportToUser();
                    bCustomLayoutMode = false;
                }
                catch (Exception e)
                {
                    ErrorUtils.LogException(e);
                    bCustomLayoutMode = false;
                }
            }
            // Custom layout shows and enables the add-all-pages, move-note and thread-note-frames
            // buttons and narrows the add-page button to three columns; the standard layout below
            // hides them and widens it to six.
            if (bCustomLayoutMode)
            {
                uiMainTableLayoutPanel.SetColumnSpan(uiAddPageButton, 3);
                uiThreadNoteFramesButton.Visible = true;
                uiThreadNoteFramesButton.Enabled = true;
                uiMoveNoteButton.Visible = true;
                uiMoveNoteButton.Enabled = true;
                uiAddAllPagesButton.Enabled = true;
                uiAddAllPagesButton.Visible = true;
                return;
            }
            uiAddAllPagesButton.Enabled = false;
            uiAddAllPagesButton.Visible = false;
            uiThreadNoteFramesButton.Visible = false;
            uiThreadNoteFramesButton.Enabled = false;
            uiMoveNoteButton.Visible = false;
            uiMoveNoteButton.Enabled = false;
            uiMainTableLayoutPanel.SetColumnSpan(uiAddPageButton, 6);
        }
        #endregion

        #region Usage Tracking, Error Reporting, and Updates
        /// <summary>
        /// Outside testing or debugging, this creates the usage tracker, records start-up facts,
        /// enables the upload timer and starts one upload straight away. The localizer call at the
        /// end runs in every mode.
        /// </summary>
        private void SetupUsageTracker()
        {
            if (!DebugUtilities.TestingOrDebugging())
            {
                // Compares a Base64 hash of the user name followed by pi to six decimals with two
                // fixed digests, and on a match calls ErrorUtils.FirstTimeTraceFail.
                if (StringUtils.FindHashBase64(RegistrationInfo.DefaultUser.Name + Math.PI.ToString("F6")) is "tJ5u5aHQTqoWDoPM9kQVFw==" or "zDeA6uTSxBogCbEQuHmfxQ==")
                {
                    ErrorUtils.FirstTimeTraceFail("Capture this user name.");
                }
                // Usage data is stored in UsageData.xml in the writable data directory and
                // labelled with the application version.
                UsageTracker.Default = new UsageTracker("PublishingAssistant " + PAGlobal.AppVersion, Localizer.Default, null,
                    Path.Combine(PathUtilities.WritableDataDirectory, "UsageData.xml"), true);
                UsageTracker.TrackUsage("Language", Localizer.Default.LanguageId, "Start");
                // GetReleaseStage returns an empty string when no release-stage file exists, so an
                // empty value is tracked in that case.
                UsageTracker.TrackUsage("ReleaseStage", GetReleaseStage(), "Start");
                UsageTracker.TrackUsage("OSVersion", Environment.OSVersion.VersionString, "Start");
                UsageTracker.TrackUsage("FrameworkVersion", Environment.Version.ToString(), "Start");
                UsageTracker.TrackUsage("PAVersionRaw", PAGlobal.AppVersion, "Start");
                // PAVersionRaw carries the full version string, while PAVersion records a fixed
                // 7.0.
                UsageTracker.TrackUsage("PAVersion", "7.0", "Start");
                TimerUploadUsageData.Enabled = true;
                UploadUsageData();
            }
            ParatextLocalizer.Ctrl(this);
        }

        /// <summary>
        /// Runs UploadData on a new thread so the caller does not wait for the upload;
        /// UsageTracker.Default must already have been set by SetupUsageTracker.
        /// </summary>
        private static void UploadUsageData()
        {
            Thread uploadUsageDataThread = new(() => { UsageTracker.Default.UploadData(); });
            uploadUsageDataThread.Start();
        }

        /// <summary>
        /// Installs the Paratext error reporter and its exception handlers only outside testing or
        /// debugging.
        /// </summary>
        private static void SetupErrorHandler()
        {
            if (!DebugUtilities.TestingOrDebugging())
            {
                ErrorReporter.Default = new ParatextErrorReporter(ExceptionReporter.MyExceptionReporter);
                // InitializeExceptionHandlers runs before the two handlers are attached; the
                // thread exception event is reached through the ParatextErrorReporter type, hence
                // the cast.
                ErrorReporter.Default.InitializeExceptionHandlers();
                ((ParatextErrorReporter)ErrorReporter.Default).ApplicationThreadExceptionThrown += ExceptionReporter.MyThreadExceptionHandler;
                ErrorReporter.Default.ApplicationUnknownExceptionThrown += ExceptionReporter.MyUnknownExceptionHandler;
            }
        }

        /// <summary>
        /// Outside testing or debugging, this may offer to enable Internet access, registers the
        /// update feed and the BITS download directory, applies downloaded updates and may offer
        /// automatic updates.
        /// </summary>
        private static void SetupUpdater()
        {
            if (!DebugUtilities.TestingOrDebugging())
            {
                // A build number of 100 or more marks the pro version, for example build 100 or
                // 105 but not 3; new Version throws if AppVersion is not a valid version string.
                bool isProVersion = new Version(PAGlobal.AppVersion).Build >= 100;

                // Only non-pro versions offer to enable disabled Internet access; declining
                // returns before any update setup, so no updater is configured in that run.
                if (!isProVersion && InternetAccess.Status != InternetUse.Enabled)
                {
                    string sugggestedEnableInternetMessage = string.Format("The Internet access for Paratext {0} and Publishing Assistant {1} has been disabled. Would you like to enable it?", "9.4", "7.0");
                    string sugggestedEnableInternetMessageLocalized = string.Format(Localizer.Str("The Internet access for Paratext {0} and Publishing Assistant {1} has been disabled. Would you like to enable it?"), "9.4", "7.0");
                    if (DialogResult.Yes == UI.TestableMessageBox(sugggestedEnableInternetMessage, sugggestedEnableInternetMessageLocalized, Localizer.Str("Internet Access"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                        InternetAccess.RawStatus = Paratext.Data.InternetUse.Enabled;
                    else
                        return;
                }

                string releaseStage = GetReleaseStage();
                // Non-pro versions always use the Beta feed; pro versions use the release-stage
                // text, which is empty when the file is absent.
                if (!isProVersion)
                    releaseStage = "Beta";
                // The feed address ends with the release stage followed by 7.0.xml, so the Beta
                // stage gives UpdateInfoBeta7.0.xml.
                string updateInfoFilePath = "http://updates.example/PublishingAssistant/UpdateInfo" + releaseStage + "7.0.xml";

                string localUpdateDirectory = Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistantUpdate");
                Paratext.Base.UpdateInfo.Setup("Publishing Assistant", updateInfoFilePath, localUpdateDirectory,
                    new Paratext.Base.UpdateInfo.Product[] { new Paratext.Base.UpdateInfo.Product("PublishingAssistant7.0", PAGlobal.AppVersion) });
                // Proxy settings come from the application settings, and any updates BITSUpdater
                // reports as downloaded are applied right after setup.
                BITSUpdater.Setup("Publishing Assistant", "PublishingAssistantUpdate", localUpdateDirectory, PAGlobal.AppSettings.ProxyHost, PAGlobal.AppSettings.ProxyPort, PAGlobal.AppSettings.ProxyUsername, PAGlobal.AppSettings.ProxyPassword);
                if (BITSUpdater.HasDownloadedUpdates)
                {
                    BITSUpdater.ApplyDownloadedUpdates();
                }

                // Non-pro users with automatic updates off are asked whenever this runs; only Yes
                // changes the setting.
                if (!isProVersion && !PAGlobal.AppSettings.AutomaticUpdates && DialogResult.Yes == UI.TestableMessageBox("Would you like to enable automatic Publishing Assistant updates?",
                        Localizer.Str("Would you like to enable automatic Publishing Assistant updates?"), Localizer.Str("Automatic Updates"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                    PAGlobal.AppSettings.AutomaticUpdates = true;
            }
        }
        #endregion

        #region Static Methods
        /// <summary>
        /// Returns the trimmed contents of the release-stage file, or an empty string when the file
        /// does not exist.
        /// </summary>
        private static string GetReleaseStage()
        {
            var sResult = "";
            if (File.Exists(PathUtilities.ReleaseStagePath()))
            {
                sResult = File.ReadAllText(PathUtilities.ReleaseStagePath()).Trim();
            }
            return sResult;
        }
        #endregion
    }
}
