/*
 * Static helpers for a publishing tool that drives InDesign documents built from Paratext
 * Scripture books. They parse book file names and section names, build header and footer tagged
 * text and difference reports, compute page line fit, find jobs, and set up the proxy, update
 * checks and an elevated helper process. They also run the program's lifecycle through shared
 * static state. CheckForOtherInstances takes a named mutex and keeps it in paInstance until
 * CloseProgram releases it. InitTask hides the forms before a task, and FinalizeTask shows them
 * again afterwards, either directly or through CleanupAndRelaunchMainForm after CleanupProgram.
 * Most other state lives in PAGlobal and the ActiveCacheUtilities document.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using Microsoft.CSharp.RuntimeBinder;
using Microsoft.Win32;
using NetLoc;
using Paratext.Base;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using Paratext.Data.ProjectFileAccess;
using PtxUtils;
using PtxUtils.Extensions;
using PublishingAssistant.PAForms;
using SIL.Scripture;

namespace PublishingAssistant.Utilities
{
	public static class PAUtilities
	{
		public const string HEADER_DIVIDER = "------------------------------------------";
		public const int HWND_TOPMOST = -1;
		public static bool UserRefusedElevation = false;
		/// <summary>
		/// Holds the single-instance mutex while this process owns it; it is set to null when
		/// another instance already holds it, so CloseProgram's null-conditional release is
		/// skipped.
		/// </summary>
		private static Mutex paInstance;
		/// <summary>
		/// Counts missing-localization reports across the whole process, so only the first 100 are
		/// logged.
		/// </summary>
		private static int localizationErrorCount;

		/// <summary>
		/// Gives the two-character file prefix for a book number: numbers below 100 are zero-padded
		/// decimals, for example 5 becomes "05". Numbers of 100 and up have 60 added and are
		/// written as two hex digits, for example 100 becomes 160, which is "A0", and 101 becomes
		/// "A1".
		/// </summary>
		public static string BookFileNameDigits(int bookNum)
		{
			checked
			{
				if (bookNum >= 100)
				{
					return (bookNum + 60).ToString("X2");
				}
				return bookNum.ToString("D2");
			}
		}

		/// <summary>
		/// Checks that the first two characters of the name match the prefix BookFileNameDigits
		/// gives for the book id in characters 2 to 4. A name shorter than five characters fails at
		/// once, before Substring could throw.
		/// </summary>
		public static bool ValidateBookDigitsAndName(string fileName)
		{
			checked
			{
				if (fileName.Length < 5)
				{
					return false;
				}
				int bookNum = Canon.BookIdToNumber(fileName.Substring(2, 3));
				return BookFileNameDigits(bookNum) == fileName.Substring(0, 2);
			}
		}

		/// <summary>
		/// Returns true only for the six listed HRESULT values in the exception's ErrorCode; any
		/// other COM error gives false.
		/// </summary>
		public static bool ObjectDisconnectedOrNoRPCServer(COMException e)
		{
			if (e.ErrorCode == -2147023174 ||
				e.ErrorCode == -2147417848 ||
				e.ErrorCode == -2147023170 ||
				e.ErrorCode == -2147023179 ||
				e.ErrorCode == -2147417851 ||
				e.ErrorCode == -2147417856)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Treats characters 2 to 4 of the name as a book id, the same layout
		/// ValidateBookDigitsAndName uses. The name counts only when that id maps to a positive
		/// number selected in Canon.ScriptureBooks; names shorter than five characters give false.
		/// </summary>
		public static bool DocIsScriptureBook(string docName)
		{
			BookSet scriptureBooks = Canon.ScriptureBooks;
			checked
			{
				if (docName.Length < 5)
				{
					return false;
				}
				int num = Canon.BookIdToNumber(docName.Substring(2, 3));
				if (num > 0)
				{
					return scriptureBooks.IsSelected(num);
				}
				return false;
			}
		}

		/// <summary>
		/// Scripture books get an empty prefix. A name containing "periph " (case-sensitive) gets
		/// the text after its first occurrence with spaces turned to underscores, for example "FRT
		/// periph Title Page" gives "Title_Page".
		/// </summary>
		public static string GetSectionPrefix(string docName)
		{
			if (!DocIsScriptureBook(docName))
			{
				checked
				{
					if (docName.Contains("periph "))
					{
						return docName.Substring(docName.IndexOf("periph ", StringComparison.Ordinal) + "periph ".Length).Replace(" ", "_");
					}
					// The switch matches on the lowercased name, but most cases hand back the name
					// in its original case. Names that match no case also fall through to the
					// original name.
					string text = docName.ToLowerInvariant();
					switch (text)
					{
						case "pub":
						case "pref":
						case "intro":
						case "wm":
						case "glo":
						case "idx":
						case "chron":
						case "maps":
						case "cov":
						case "spine":
							return docName;
						case "cnc":
						case "conc":
							return "A8CNC";
						case "aatdx":
							return "AATDX";
						case "ndx":
						case "nidx":
							return "B1NDX";
						case "toc":
						case "table of contents":
							return "contents";
					}
				}
				return docName;
			}
			return "";
		}

		/// <summary>
		/// Starts a tagged-text block with the Unicode-Windows tag and a paragraph-style tag. When
		/// no style is passed, it is derived from header or footer and the page side, for example
		/// "head LeftPg" or "foot RightPg".
		/// </summary>
		public static string LeadingFormatting(bool isHeader, InDesign.Page page, string paraStyle = "")
		{
			if (paraStyle == "")
			{
				paraStyle = ((isHeader ? "head " : "foot ") + ((page.Side == InDesign.idPageSideOptions.idLeftHand) ? "LeftPg" : "RightPg"));
			}
			return "<UNICODE-WIN>" + "\r\n" + "<ParaStyle:" + paraStyle + ">";
		}

		/// <summary>
		/// Maps raw header or footer text through a changes table. If headerchanges.txt exists in
		/// the job's changes directory, the HeaderChanges table is used; otherwise FinalChanges is
		/// used. The suffix tells MapText whether this is a header or a footer.
		/// </summary>
		public static string HeaderChanges(string rawText, Job job, bool isHeader)
		{
			string suffix = isHeader ? "Header" : "Footer";
			if (File.Exists(Path.Combine(job.ChangesDirectory, "headerchanges.txt")))
			{
				return ChangesTables.MapText(rawText, "HeaderChanges", job, suffix);
			}
			return ChangesTables.MapText(rawText, "FinalChanges", job, suffix);
		}

		// Return difference using quasi-hex (if there are control characters).
		public static LocalizedString FormatHeaderDifferences(string current, string expected, bool isHeader)
		{
			checked
			{
				// Find the location of the first character that differs between the current and expected value.
				int differenceAt = 0;
				// differenceAt stops at the shorter length when one string is a prefix of the
				// other. For example, "Ab" against "Ac" stops at 1 and is reported as location 2.
				// Because it never passes either length, the Substring calls below cannot run past
				// the end.
				while (differenceAt < current.Length && differenceAt < expected.Length && current[differenceAt] == expected[differenceAt])
				{
					differenceAt++;
				}

				// Replace all control characters with spaces for the non-geek part.
				string currentWithoutControls = current;
				string expectedWithoutControls = expected;
				// Replaces code points 0 to 31 in both strings; with a byte counter the loop ends
				// when it reaches 32.
				for (byte controlCount = 0; controlCount <= 31; controlCount++)
				{
					currentWithoutControls = currentWithoutControls.Replace(((char)controlCount).ToString(), " ");
					expectedWithoutControls = expectedWithoutControls.Replace(((char)controlCount).ToString(), " ");
				}

				string tmpEnglishAppendix = isHeader ? "header" : "footer";
				tmpEnglishAppendix = "\r\n\r\nDetails:\r\n\r\n" +
					string.Format("The current and expected {0} values differ in location {1}.", tmpEnglishAppendix, differenceAt + 1);
				tmpEnglishAppendix += "\r\nCurrent:  " + currentWithoutControls.Substring(0, differenceAt) + " >>> " + currentWithoutControls.Substring(differenceAt);
				tmpEnglishAppendix += "\r\nExpected: " + expectedWithoutControls.Substring(0, differenceAt) + " >>> " + expectedWithoutControls.Substring(differenceAt);
				tmpEnglishAppendix += "\r\n\r\nGeek Details:";
				// Append the geek details.
				tmpEnglishAppendix += "\r\n\r\nCurrent: " + StringUtilities.QuasiHexString(current.Substring(Math.Max(0, differenceAt - 5), Math.Min(differenceAt, 5))) + " >>>" + StringUtilities.QuasiHexString(current.Substring(differenceAt, Math.Min(5, current.Length - differenceAt)));
				tmpEnglishAppendix += "\r\nExpected:" + StringUtilities.QuasiHexString(expected.Substring(Math.Max(0, differenceAt - 5), Math.Min(differenceAt, 5))) + " >>>" + StringUtilities.QuasiHexString(expected.Substring(differenceAt, Math.Min(5, expected.Length - differenceAt)));
				
				// Builds the same report again with localized labels, so LocalizedString carries
				// both the English text and the user-language text.
				string tmpAppendix = isHeader ? Localizer.Str("header") : Localizer.Str("footer");
				tmpAppendix = "\r\n\r\n" + Localizer.Str("Details:") + "\r\n\r\n" +
					string.Format(Localizer.Str("The current and expected {0} values differ in location {1}."), tmpAppendix, differenceAt + 1);
				tmpAppendix += "\r\n" + Localizer.Str("Current:") + "  " + currentWithoutControls.Substring(0, differenceAt) + " >>> " + currentWithoutControls.Substring(differenceAt);
				tmpAppendix += "\r\n" + Localizer.Str("Expected:") + " " + expectedWithoutControls.Substring(0, differenceAt) + " >>> " + expectedWithoutControls.Substring(differenceAt);
				tmpAppendix += "\r\n\r\n" + Localizer.Str("Geek Details:");
				// Append the geek details.
				tmpAppendix += "\r\n\r\n" + Localizer.Str("Current:") + " " + StringUtilities.QuasiHexString(current.Substring(Math.Max(0, differenceAt - 5), Math.Min(differenceAt, 5))) + " >>>" + StringUtilities.QuasiHexString(current.Substring(differenceAt, Math.Min(5, current.Length - differenceAt)));
				tmpAppendix += "\r\n" + Localizer.Str("Expected:") + StringUtilities.QuasiHexString(expected.Substring(Math.Max(0, differenceAt - 5), Math.Min(differenceAt, 5))) + " >>>" + StringUtilities.QuasiHexString(expected.Substring(differenceAt, Math.Min(5, expected.Length - differenceAt)));
				
				return new LocalizedString(tmpEnglishAppendix, tmpAppendix);
			}
		}

		/// <summary>
		/// Builds an alternation that also accepts spacing variants of the separator. For "-", the
		/// escaped form "\-" becomes "\- |\-", and because that contains a space it ends up as "\-"
		/// plus a no-break space, then "|\-|\- |\-". Longer separators are only given the
		/// no-break-space variant when their escaped form contains a space.
		/// </summary>
		public static Regex MakeSeparatorRegex(string separator, RegexOptions reOptionRtlHandling)
		{
			string escapedSeparator = Regex.Escape(separator);
			if (separator.Length == 1) // often range and sequence separator
				escapedSeparator += @" |" + escapedSeparator;
			// A no-break space is accepted wherever a space is.
			if (escapedSeparator.Contains(" "))
				escapedSeparator = escapedSeparator.Replace(" ", "\u00A0") + "|" + escapedSeparator;
			return new Regex(escapedSeparator, RegexOptions.Compiled | reOptionRtlHandling);
		}

		/// <summary>
		/// Determines the book number from a document name.
		/// </summary>
		public static int GuessBookNum(InDesign.BookContent bc)
		{
			return GuessBookNum(bc.Name);
		}

		/// <summary>
		/// Determines the book number from a document name, using IDUtilities.BookIdFromFileName. That method checks whether the BookId is valid.
		/// </summary>
		public static int GuessBookNum(string bookName)
		{
			// Returns -1 when no three-character book id can be taken from the name; otherwise
			// returns the canon number of that id.
			string guessBookCode = IDUtilities.BookIdFromFileName(bookName);
			return guessBookCode.Length == 3 ? Canon.BookIdToNumber(guessBookCode) : -1;
		}

		/// <summary>
		/// Writes the object's text to the trace only when the system date's year is 1900; at any
		/// other time the call has no effect.
		/// </summary>
		public static void UseVariable(object o)
		{
			if (DateTime.Today.Year == 1900)
				Trace.TraceInformation(o.ToString());
		}

		public static void CheckForUpdatesAsync()
		{
			// Nothing runs under testing or debugging. With automatic updates on, the BITS updater
			// checks in the background; otherwise a timer file's last write time limits manual
			// checks.
			if (!DebugUtilities.TestingOrDebugging())
			{
				if (PAGlobal.AppSettings.AutomaticUpdates)
				{
					BITSUpdater.CheckForUpdateAsync();
				}
				else
				{
					// Create the update timer file if it doesn't exist
					if (!File.Exists(PAGlobal.UPDATE_TIMER_PATH))
						File.WriteAllText(PAGlobal.UPDATE_TIMER_PATH, DateTime.Now.ToString(CultureInfo.InvariantCulture));

					// Get the last time the update timer was run
					DateTime lastUpdateCheckTime = File.GetLastWriteTime(PAGlobal.UPDATE_TIMER_PATH);

					// Any BITS transfer is cancelled in manual mode. A check happens only when
					// more than seven whole days have passed, and rewriting the file afterwards
					// moves its write time forward, which restarts the seven-day wait.
					BITSUpdater.Cancel();
					if ((DateTime.Now - lastUpdateCheckTime).Days > 7)
					{
						UpdaterForm.CheckForUpdateAsync(default(UpdateInfo.Priorities));
						File.WriteAllText(PAGlobal.UPDATE_TIMER_PATH, DateTime.Now.ToString(CultureInfo.InvariantCulture));
					}
				}
			}
		}
		
		// Create a new Job instance
		public static Job InitJob(PABook book)
		{
			// An older version's job (in its project's InDesign folder: the VB program's) is found in its own folder,
			// so that the document's location is checked (and such a document refused) as the program means to
			PathPieces thePathPieces = new PathPieces(book.IdBook.FilePath, true);
			// The job directory is handed to Job only when PathPieces flags the path with PA6;
			// otherwise null is passed.
			string jobName = thePathPieces.JobName;
			ScrText thisProject = thePathPieces.Project;
			
			return new Job(jobName, thePathPieces.PA6 ? thePathPieces.JobDirectory : null, thisProject, book);
		}

		#region Housekeeping functions : Cleanup et al

		/// <summary>
		/// Tears down after a task without exiting. The active document is closed, then disposed
		/// and cleared so the next task starts with no document. The InDesign running check is
		/// wrapped so that a failure there cannot raise a second exception. The problem reporter's
		/// exception count is reset for the next job.
		/// </summary>
		public static void CleanupProgram()
		{
			// Close the current ActiveCacheUtilities document and its window
			if (ActiveCacheUtilities.ActiveDocument != null)
			{
				ActiveCacheUtilities.ActiveDocument.Close();
			}

			// Close the progress form
			if (PAGlobal.ProgressForm.Created)
			{
				PAGlobal.ProgressForm.Close();
			}

			// Close the open document and window in ID, just to be clean.
			if (ActiveCacheUtilities.ActiveDocument != null)
				ActiveCacheUtilities.ActiveDocument.Dispose();
			ActiveCacheUtilities.ActiveDocument = null;

			ErrorUtils.IgnoreErrors<bool>("We shouldn't throw a second exception.", IDUtilities.IsIDAppRunning, true);
			// Reset ErrorUtils count for safety when we create the next job
			ProblemReporter.ResetExceptionsEncountered();
		}

		public static void RecordMissingLocalizations(string languageId, string path, string defaultValue)
		{
			if (languageId != "en" && defaultValue != "")
			{
				checked
				{
					// Post-increment gives the count before this call, so calls 1 to 100 are
					// logged and later ones are dropped.
					int num = localizationErrorCount++;
					if (num < 100)
					{
						ErrorUtils.LogStackTrace("### The localized version of a string is missing: Language==\"" + languageId + "\", Path==\"" + path + "\", Original Value==\"" + defaultValue + "\"");
						// The trace failure fires on the first day of the month, or otherwise on a
						// one-in-100 random draw, so it is not raised on every missing string.
						if (DateTime.Today.Day == 1 || new Random().Next(100) == 1)
						{
							ErrorUtils.FirstTimeTraceFail("Missing localizations.");
						}
					}
				}
			}
		}

		public static void SetupProxy()
		{
			if (!DebugUtilities.TestingOrDebugging())
			{
				// sets a default proxy for all web connections
				try
				{
					// With no host configured, the system proxy is used with the default
					// credentials. With a host but no user name, a WebProxy is built but never
					// assigned, so the previous default proxy stays. Any exception is reported
					// rather than rethrown.
					if (string.IsNullOrEmpty(PAGlobal.AppSettings.ProxyHost))
					{
						WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy();
						WebRequest.DefaultWebProxy.Credentials = CredentialCache.DefaultCredentials;
					}
					else
					{
						var proxy = new WebProxy(PAGlobal.AppSettings.ProxyHost, PAGlobal.AppSettings.ProxyPort);
						if (!string.IsNullOrEmpty(PAGlobal.AppSettings.ProxyUsername))
						{
							proxy.Credentials = new NetworkCredential(PAGlobal.AppSettings.ProxyUsername, PAGlobal.AppSettings.ProxyPassword);
							WebRequest.DefaultWebProxy = proxy; // Only set this if we have a credential, or it really screws things up.
						}
					}
				}
				catch (Exception ex)
				{
					ErrorReporter.Default.ReportException(ex);
				}
			}
		}

		public static bool DocIsFrontMatter(string docName)
		{
			// Case-sensitive match: any name containing "FRT" anywhere counts as front matter.
			return docName.Contains("FRT");
		}

		/// <summary>
		/// Maps each data type to its parameter name. Unlisted members fall back to their enum name
		/// with every "mt" replaced by "pp", for example "mtFoo" gives "ppFoo"; an "mt" inside the
		/// name is replaced too.
		/// </summary>
		public static string ParameterName(MtData datatype)
		{
			switch (datatype)
			{
				case MtData.mtHeaderChapVerseSeparator:
					return "ppRunningHeaderChapterVerseSeparator";
				case MtData.mtHeaderConsecutiveSeparator:
					return "ppRunningHeaderConsecutiveSeparator";
				case MtData.mtHeaderNonConsecutiveSeparator:
					return "ppRunningHeaderNonConsecutiveSeparator";
				case MtData.mtHeaderNonConsecutiveSeparatorVerseOnly:
					return "ppRunningHeaderNonConsecutiveSeparatorVerseOnly";
				case MtData.mtHeaderSpaceBelow:
					return "ppRunningHeaderSpaceBelow";
				case MtData.mtFNoteRenumberingOptions:
					return "ppFNoteNumbering";
				case MtData.mtXRefRenumberingOptions:
					return "ppXRefNumbering";
				case MtData.mtEFNoteRenumberingOptions:
					return "ppEFNoteNumbering";
				case MtData.mtDefaultFontName:
					return "ppFontName";
				case MtData.mtDefaultFontSize:
					return "ppFontSize";
				case MtData.mtCJKLayout:
					return "ppChineseJapaneseLayout";
				case MtData.mtConcContinuationCharLocation:
					return "ppConcContinuationCharLoc";
				case MtData.mtRequiresIDME:
					return "ppIDME";
				case MtData.mtParaJust:
					return "ppParagraphJustification";
				case MtData.mtDefaultComposer:
					return "ppNRComposer";
				case MtData.mtNoteLineSize:
					return "ppSpacingInterlineNotes";
				case MtData.mtBodyLineSize:
					return "ppSpacingInterline";
				case MtData.mtTopMargin:
					return "ppMarginTop";
				case MtData.mtBottomMargin:
					return "ppMarginBottom";
				case MtData.mtInsideMargin:
					return "ppMarginInside";
				case MtData.mtOutsideMargin:
					return "ppMarginOutside";
				case MtData.mtNoteFrameBottomInsetSpacing:
					return "ppNoteframeBIS";
				case MtData.mtDefaultFontStyle:
					return "ppFontStyle";
				default:
					return datatype.ToString().Replace("mt", "pp");
			}
		}

		public static bool NoteFrameIsNotPageWide(PADocPreferences docPreferences)
		{
			// True only for the four column-based note frame styles; every other style is treated
			// as page-wide.
			return docPreferences.NoteFrameStyle == NoteFrameStylesEnum.NfInsideCol || docPreferences.NoteFrameStyle == NoteFrameStylesEnum.NfLeftCol || docPreferences.NoteFrameStyle == NoteFrameStylesEnum.NfOutsideCol || docPreferences.NoteFrameStyle == NoteFrameStylesEnum.NfRightCol;
		}

		/// <summary>
		/// Shuts down in order: the active document, temporary images, the progress form, the
		/// console windows, a final log flush, the main form (unless it is already exiting), the
		/// keyboard hook, and then the instance mutex. The process exits with code 0 unless
		/// UI.TestMode is set, so tests keep running.
		/// </summary>
		public static void CloseProgram()
		{
			// Close the current ActiveCacheUtilities document and its window
			if (ActiveCacheUtilities.ActiveDocument != null)
			{
				ActiveCacheUtilities.ActiveDocument.Close();
			}

			ResourceUtilities.TryClearTempImages();

			if (PAGlobal.ProgressForm.Created)
			{
				PAGlobal.ProgressForm.Close();
				PAGlobal.ProgressForm.Dispose();
			}

			foreach (ConsoleWindow consoleWindow in PAGlobal.ConsoleWindows)
			{
				if (consoleWindow?.Created == true)
				{
					consoleWindow.Close();
					consoleWindow.Dispose();
				}
			}

			if (PAGlobal.Logger != null)
			{
				Trace.TraceInformation("{0}", "Publishing Assistant shutting down");
				PAGlobal.Logger.Flush();
			}

			// Close the main form
			if (PAGlobal.PublishingAssistantForm != null && !PAGlobal.Exiting)
			{
				PAGlobal.PublishingAssistantForm.Close();
				PAGlobal.PublishingAssistantForm.Dispose();
			}

			// Make sure the keyboard hook gets removed
			PAKeymander.Stop();

			paInstance?.ReleaseMutex();
			if (!UI.TestMode)
				Environment.Exit(0);
		}

		public static void CheckForOtherInstances()
		{
			// The mutex name is fixed, so every process using it on this machine competes for the
			// same mutex. The call waits up to one second to take ownership.
			paInstance = new Mutex(false, "PublishingAssistant7.0");
			try
			{
				if (paInstance.WaitOne(1000, true) == false)
				{
					string englishMessage = string.Format("Another instance of Publishing Assistant {0} is already running. Do you wish to continue running this second instance?", "7.0");
					string localizedMessage = string.Format(Localizer.Str("Another instance of Publishing Assistant {0} is already running. Do you wish to continue running this second instance?"), "7.0");
					// Nulling the field means this instance never releases a mutex it does not
					// own. Answering No throws QuietPACancel to stop startup.
					paInstance = null;
					if (DialogResult.No == UI.TestableMessageBox(englishMessage, localizedMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation))
						throw new QuietPACancel("The user cancelled the second instance of Publishing Assistant.", null);
				}
			}
			catch (AbandonedMutexException)
			{
				// A previous instance exited without releasing the mutex; carry on.
			}
		}

		/// <summary>
		/// Runs CleanupProgram first and then restores the user interface through FinalizeTask,
		/// passing false so focus does not go to InDesign. The UI is restored only when the main
		/// form exists and the program is not exiting.
		/// </summary>
		public static void CleanupAndRelaunchMainForm(OperationOptions options)
		{
			CleanupProgram();
			if (PAGlobal.PublishingAssistantForm != null && !PAGlobal.Exiting)
			{
				FinalizeTask(false, options);
			}
		}

		/// <summary>
		/// Undoes InitTask: it shows the main and illustration forms again, offers the problem log,
		/// and optionally focuses InDesign. It also clears the cancel flag so the next task is not
		/// cancelled at once, and sets FontCatalog back to idling.
		/// </summary>
		public static void FinalizeTask(bool usingID, OperationOptions options)
		{
			if (!PAGlobal.PublishingAssistantForm.Visible)
			{
				PAGlobal.PublishingAssistantForm.Visible = true;
			}

			// Show the tuning form again, if it was visible already
			if (PAGlobal.IllustrationAdjustmentsForm != null && !PAGlobal.IllustrationAdjustmentsForm.IsDisposed)
			{
				PAGlobal.IllustrationAdjustmentsForm.Visible = true;
			}

			OptionallyShowProblemLog(options);

			// Set the input focus to InDesign, if we were using it.
			if (usingID)
				WindowUtilities.SetFocusToId();

			CancelUtilities.ProgressCancel = false;

			FontCatalog.JustIdling = true;
		}

		public static void OptionallyShowProblemLog(OperationOptions options)
		{
			// Only runs when logging is on and errors were recorded. The list is written before
			// the question, so the log file is current when it is opened.
			if ((options.LogErrors || options.LogTaggedTextErrors) && options.ErrorsExist)
			{
				options.WriteLoggedErrorList();
				if (UI.TestableMessageBox("Some warnings and/or errors occurred. Would you like to see them now?",
					Localizer.Str("Some warnings and/or errors occurred. Would you like to see them now?"), null, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
					ClickViewIgnoredProblemsLog();
			}
		}

		/// <summary>
		/// Replicate button functionality for use from an external form
		/// </summary>
		public static void ClickViewIgnoredProblemsLog()
		{
			// Splits the log path into its file name and the directory part, trailing separator
			// included. For example, "dir\log.txt" gives "log.txt" and "dir\".
			string processName = Path.GetFileName(PathUtilities.GetIgnoredProblemsLogPath());
			string directoryName = PathUtilities.GetIgnoredProblemsLogPath().Substring(0, PathUtilities.GetIgnoredProblemsLogPath().Length - processName.Length);
			ShellUtilities.OpenFileInApplication(processName, directoryName, "");
		}

		/// <summary>
		/// Marks FontCatalog as busy; when hideMainForm is true it also hides the main and
		/// illustration forms until FinalizeTask shows them again.
		/// </summary>
		public static void InitTask(bool hideMainForm)
		{
			FontCatalog.JustIdling = false;
			if (hideMainForm)
			{
				// Hide the main form while we're publishing
				PAGlobal.PublishingAssistantForm.Visible = false;

				// Hide the tuning form while we're publishing
				if (PAGlobal.IllustrationAdjustmentsForm != null)
				{
					PAGlobal.IllustrationAdjustmentsForm.Visible = false;
				}
			}
		}

		#endregion

		public static bool CalculatePageFit(out int lines, out double residualSpace, double pageHeight, double topMargin, double bottomMargin, double headerLeading, double headerFontSize, double bodyFontSize, double bodyDescenderPadding, double headerSpaceBelow, bool hasFooter, double bodyLeading, MeasuringUnits inputUnits, bool breakingChange)
		{
			checked
			{
				// The result is the number of lines of text per page, and the unused space.

				double usableTextHeight = pageHeight - topMargin - bottomMargin;
				// Scales the body descender padding to the header font. For example, a 10-point
				// header with 3 units of padding on a 12-point body gives 10 × 3 / 12 = 2.5.
				double topBlankSpace = headerFontSize * (bodyDescenderPadding / bodyFontSize);
				double firstVerticalSpace;
				double totalFootnotesAboveSpacing;
				// The two modes differ in where topBlankSpace goes and in what is reserved above a
				// footer; breakingChange picks the newer layout.
				if (breakingChange)
				{
					var leadingMax = Math.Max(bodyLeading, headerLeading);

					firstVerticalSpace = headerLeading + headerSpaceBelow;
					totalFootnotesAboveSpacing = topBlankSpace + leadingMax + headerSpaceBelow - bodyDescenderPadding;
				}
				else
				{
					firstVerticalSpace = headerLeading + topBlankSpace + headerSpaceBelow;
					totalFootnotesAboveSpacing = firstVerticalSpace;
				}


				// Without a footer no space is reserved for it.
				if (!hasFooter)
					totalFootnotesAboveSpacing = 0;

				// Worked example: page 600, margins 40 and 40, header leading 12, space below 6,
				// no footer, padding 3. That gives 520 − 20.5 − 0 − 3 = 496.5. At body leading 14
				// this is 35 lines with 6.5 left over, so the result is false.
				double availableHeight = usableTextHeight - firstVerticalSpace - totalFootnotesAboveSpacing - bodyDescenderPadding;
				// The tolerance is 0.1 mm, expressed in the caller's units.
				double newSpaceResolution = UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuMillimeters, inputUnits);
				// number of lines per page
				lines = (int)MathUtilities.PrettyDarnCloseFloor(availableHeight / bodyLeading);
				residualSpace = availableHeight - (lines * bodyLeading);
				// If the residual space is practically a whole line, count it as another line.
				if (MathUtilities.DoubleEquals(residualSpace, bodyLeading, newSpaceResolution))
				{
					lines++;
					residualSpace -= bodyLeading;
					return true;
				}
				// Returns true when the lines fill the height within the tolerance, either with
				// nothing left over or with a leftover that was counted as one more line.
				return MathUtilities.DoubleEquals(residualSpace, 0, newSpaceResolution);
			}
		}

		public static double CalculateNoteFrameBottomInsetSpacing(double pageHeight, double topMargin, double bottomMargin, double headerLeading, double headerFontSize, double bodyFontSize, double bodyDescenderPadding, double headerSpaceBelow, bool hasFooter, double bodyLeading, MeasuringUnits inputUnits, bool breakingChange)
		{
			// Uses only the residual from CalculatePageFit. In the example above, 6.5 + 3 = 9.5,
			// which is less than the leading of 14, so the result is 9.5. A value of one leading
			// or more has one leading taken off.
			CalculatePageFit(out var _, out var num, pageHeight, topMargin, bottomMargin, headerLeading, headerFontSize, bodyFontSize, bodyDescenderPadding, headerSpaceBelow, hasFooter, bodyLeading, inputUnits, breakingChange);
			double num2 = num + bodyDescenderPadding;
			return num2 >= bodyLeading ? num2 - bodyLeading : num2;
		}

		// This function is a near copy of GetJobs() - best to keep the 2 in sync.
		public static List<Job> GetLocalJobsForScrText(ScrText scr)
		{
			List<Job> theAllProjectsJobs = new List<Job>();
			if (Directory.Exists(PathUtilities.GetJobsDirectory(scr)))
			{
				// Keeps the current project and job globals so they can be put back after the
				// loop, whatever building the Jobs does to them.
				HexId currentProject = PAGlobal.CurrentProjectGuid;
				string currentJob = PAGlobal.CurrentJobName;

				// Process all subdirectories within the project folder
				DirectoryInfo di = new DirectoryInfo(PathUtilities.GetJobsDirectory(scr));
				foreach (var projectDir in di.GetDirectories())
				{
					string theJobName = projectDir.Name;
					// Make sure we have a real job
					if (File.Exists(PathUtilities.GetBookFilePath(scr, theJobName)))
					{
						try
						{
							Job newJob = new Job(theJobName, scr, null);

							// throw an exception if the Job is a duplicate
							if (theAllProjectsJobs.Contains(newJob))
							{
								string otherJobName = theAllProjectsJobs.First(x => x.Equals(newJob)).JobName;
								throw new InvalidPADataException(
									string.Format("There is a duplicate job GUID ({0}) in project {1}. The job names are {2} and {3}.", newJob.JobSettings.JobGuid, scr.Name, newJob.JobName, otherJobName),
									string.Format(Localizer.Str("There is a duplicate job GUID ({0}) in project {1}. The job names are {2} and {3}."), newJob.JobSettings.JobGuid, scr.Name, newJob.JobName, otherJobName));
							}
							theAllProjectsJobs.Add(newJob);
						}
						catch (PAException paEx)
						{
							paEx.ReportToUser();
						}
					}
				}

				PAGlobal.CurrentProjectGuid = currentProject;
				PAGlobal.CurrentJobName = currentJob;
			}
			return theAllProjectsJobs;
		}

		public static bool ElevatePAAccessToInDesignFoldersAndRegistry(string englishMessage, string localizedMessage, string englisherrorMessage, string localizederrorMessage)
		{
			// Each error message gets the helper executable's path in its {0} slot, ready for the
			// messages shown later.
			string englishDebugMessage = string.Format(englisherrorMessage,
				$@"{Path.Combine(System.Windows.Forms.Application.StartupPath, @"ElevateRegAccessToIndesignFoldersAndRegistry.exe")}");
			string localizedDebugMessage = string.Format(localizederrorMessage,
				$@"{Path.Combine(System.Windows.Forms.Application.StartupPath, @"ElevateRegAccessToIndesignFoldersAndRegistry.exe")}");

			if (UI.TestableMessageBox(englishMessage, localizedMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
			{
				using (Process importDataExcelProc = new Process())
				{
					importDataExcelProc.StartInfo.FileName = Path.Combine(PathUtilities.AppPath, @"ElevatePAAccessToIndesignFoldersAndRegistry.exe");

					// The temporary file is passed as the helper's only argument, and its contents
					// are read back afterwards as the helper's output.
					string tempFileName = Path.GetTempFileName();
					bool userClickedNo = false;
					importDataExcelProc.StartInfo.Arguments = $"\"{tempFileName}\"";
					importDataExcelProc.StartInfo.CreateNoWindow = true;
					importDataExcelProc.StartInfo.UseShellExecute = true; // Needed for the elevation to pick up
					try
					{
						importDataExcelProc.Start();
						importDataExcelProc.WaitForExit();
					}
					catch (Win32Exception w32Ex)
					{
						// error code 1223 means "The operation was canceled by the user"
						if (w32Ex.NativeErrorCode != 1223)
							throw;
						else
							userClickedNo = true;
					}

					// Every output line is traced, and a single trace failure is raised if any
					// line mentions "Exception".
					if (File.Exists(tempFileName))
					{
						bool exceptionStringFound = false;
						var tempElevatorExeOutput = File.ReadAllLines(tempFileName);
						foreach (string s in tempElevatorExeOutput)
						{
							Trace.TraceInformation($@">>> {s}");
							if (s.Contains("Exception"))
								exceptionStringFound = true;
						}

						if (exceptionStringFound)
							ErrorUtils.FirstTimeTraceFail("ElevatePAAccessToInDesignFoldersAndRegistry Exception");
					}

					// Checked before ExitCode, because a process whose start was cancelled has no
					// exit code to read.
					if (userClickedNo)
					{
						Trace.TraceInformation("~~~ The user rejected the UAC prompt.");

						UI.TestableMessageBox(englishDebugMessage, localizedDebugMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
					else if (importDataExcelProc.ExitCode == 0)
					{
						return true;
					}
					else
					{
						Trace.TraceInformation("~~~ The UAC elevate failed.");
						UI.TestableMessageBox(englishDebugMessage, localizedDebugMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					}
				}
			}
			else
			{
				Trace.TraceInformation("~~~ The user decided not to use ElevatePAAccessToInDesignFoldersAndRegistry.");
				UI.TestableMessageBox(englishDebugMessage, localizedDebugMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

				// don't prompt again to elevate.
				UserRefusedElevation = true;
			}

			return false;
		}

		/// <summary>
		/// Multiline mode with "\r$" matches only lines that end in a carriage return before the
		/// line feed. For example, "Name=old\r\n" with fieldName "Name" and newContents "new"
		/// becomes "Name=new\r\n". A last line with no "\r" is left unchanged.
		/// </summary>
		public static string IniReplace(string iniContents, string fieldName, string newContents)
		{
			return Regex.Replace(iniContents, "^" + fieldName + "=[^\r]*\r$", fieldName + "=" + newContents + "\r", RegexOptions.Multiline);
		}
	}
}
