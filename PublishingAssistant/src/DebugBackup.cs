#define TRACE

#region Using statements

using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Linq;
using System.Text;
using System.Diagnostics;
using ICursor = System.Windows.Forms.Cursor;
using Cursors = System.Windows.Forms.Cursors;
using SILUI = PtxUtils.UI;
using IDFile = System.IO.File;
using IDIllus = PublishingAssistant.Utilities;
using IDRegex = System.Text.RegularExpressions.Regex;
using Microsoft.Win32;
using PADocument = PublishingAssistant.Documents.PADocument;
using PAJobs = PublishingAssistant.JobTypes;

using Paratext.Data;
using ParatextData = Paratext.Data;
using Paratext.Base;
using Paratext.Data.ProjectFileAccess;
using PtxUtils;
using PtxUtils.Progress;
using NetLoc;
using SIL.Scripture;
using PublishingAssistant.Utilities;
using PublishingAssistant.Extensions;

using IDApp = InDesign.Application;
using IDDoc = InDesign.Document;
using IDGroup = InDesign.Group;
using IDLib = InDesign.Library;
using IDPar = InDesign.Paragraph;

using SILStrings = PtxUtils.StringUtils;

#endregion // Using statements

namespace PublishingAssistant
{
	/// <summary>
	/// Creates a zip file (.zop) backup of the most vital files of a job, for example when an exception
	/// trips the PA global exception handler, so that the problem can be reproduced later.
	/// </summary>
	public class DebugBackup
	{
		public static List<string> ExceptionBackup(out string backupFilePath, out string backupFileSize)
		{
#if TRACE
			Trace.TraceInformation("{0}", "ExceptionBackup DebugBackup (start) 2 (154)");
#endif
			PADocument activeDoc = null;
			PABook activeBook = null;
			backupFilePath = null;
			backupFileSize = null;
			string traceMessage = "Problem in ExceptionBackup.";
			List<string> filesInZip = new List<string>();

			try
			{
				string jobDirectory = null;
				string documentPath = null;
				string bookPath = null;
				string zipPath = null;
				string projectSubdirectory = null;
				bool isBackupDone = false;
				InDesign.Document activeDocument = null;

				void ReadActiveCache()
				{
					jobDirectory = ActiveCacheUtilities.LastActiveJobDirectory;
					documentPath = ActiveCacheUtilities.LastActiveDocumentPath;
					bookPath = ActiveCacheUtilities.LastActiveBookPath;
					zipPath = ActiveCacheUtilities.ZipPath.MakeNameBITSSafe();
					projectSubdirectory = ActiveCacheUtilities.ProjectSubdirectory;
					Trace.TraceInformation("### ExceptionBackup jobDirectory = " + jobDirectory);
					Trace.TraceInformation("### ExceptionBackup bookPath = " + bookPath);
					Trace.TraceInformation("### ExceptionBackup documentPath = " + documentPath);
				}

				ReadActiveCache();

				PtxUtils.ErrorUtils.IgnoreErrors("No exceptions can be tolerated in PA's exception handling code.", () =>
				{
					activeDocument = null;
					if (IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0)
						activeDocument = IDUtilities.GetActiveIdDoc();
				});
				if (activeDocument != null)
				{
					string openDocumentPath = "(unknown)";
					PtxUtils.ErrorUtils.IgnoreErrors("No exceptions can be tolerated in PA's exception handling code.", () =>
					{
						openDocumentPath = activeDocument.FullName;
					});
					Trace.TraceInformation("### Active Document = " + openDocumentPath);
					if(String.IsNullOrEmpty(documentPath) && openDocumentPath != "(unknown)")
					{
						if ((String.IsNullOrEmpty(jobDirectory)) || (openDocumentPath.StartsWith(jobDirectory, StringComparison.InvariantCultureIgnoreCase)))
						{
							ActiveCacheUtilities.RecordActiveNames(openDocumentPath);
							ReadActiveCache();
						}
					}
					string pageName = "(unknown)";
					PtxUtils.ErrorUtils.IgnoreErrors("No exceptions can be tolerated in PA's exception handling code.", () =>
					{
						InDesign.Page page = IDO.ActivePage(PAGlobal.IDApp.ActiveWindow);
						pageName = (page == null) ? "(null)" : page.Name;
					});
					Trace.TraceInformation("### Active Page = " + pageName);
					pageName = "(unknown)";
					PtxUtils.ErrorUtils.IgnoreErrors("No exceptions can be tolerated in PA's exception handling code.", () =>
					{
						InDesign.Page page = IDUtilities.GetSelectedPage(activeDocument);
						pageName = (page == null) ? "(null)" : page.Name;
					});
					Trace.TraceInformation("### Selected Page = " + pageName);
				}
				DetectOtherInstances();

				if (zipPath == null)
				{
					traceMessage = "Could not calculate zipPath.";
					return new List<string>();
				}
				string jobsParentParent = PathUtilities.GetJobsDirectory(PathUtilities.GetProjectDirectory(projectSubdirectory));
				string jobsFolderWithSlash = jobsParentParent + Path.DirectorySeparatorChar;
				if (zipPath.StartsWith(jobsFolderWithSlash, StringComparison.OrdinalIgnoreCase) && !zipPath.EndsWith(@":\", StringComparison.Ordinal) &&
					zipPath.IndexOf(Path.DirectorySeparatorChar, jobsFolderWithSlash.Length) >= 0)
				{
					// Several strings with a similar start to the path were captured. Check that the closest possible option for how the exceptions
					// folder is created is retained.
					string relevantSubstring = (zipPath.Replace(jobsFolderWithSlash, "", StringComparison.OrdinalIgnoreCase));
					relevantSubstring = relevantSubstring.Substring(0, relevantSubstring.IndexOf(Path.DirectorySeparatorChar));
					zipPath = Path.Combine(jobsParentParent, relevantSubstring);
				}
				else
				{
					zipPath = Path.Combine(jobsParentParent, "Exceptions");
					if (!Directory.Exists(jobsParentParent))
						Directory.CreateDirectory(jobsParentParent);
				}

				backupFilePath = zipPath + "_Exception_Backup";
				backupFilePath = PathUtils.GetCyclicFileName(backupFilePath, "zop");

				try
				{
					Trace.TraceInformation("{0}", "ExceptionBackup DebugBackup 81 (233)");
					if (PAGlobal.IDApp != null && ActiveCacheUtilities.ActiveDocument != null && ActiveCacheUtilities.ActiveDocument.IDDoc != null && ActiveCacheUtilities.ActiveDocument.IDDoc.FullName.Equals(documentPath, StringComparison.OrdinalIgnoreCase))
					{
						Trace.TraceInformation("{0}", "ExceptionBackup DebugBackup 85 (237)");
						if (ActiveCacheUtilities.GetActiveDocument(out activeDoc, out activeBook))
						{
							Trace.TraceInformation("{0}", "ExceptionBackup DebugBackup 88 (240)");
							List<string> docsOpenSinceJobStart = new List<string>();
							if (activeDoc != null)
								docsOpenSinceJobStart.Add(activeDoc.FilePath);
							isBackupDone = BackupWithID(activeBook, activeDoc, activeDoc.Job, backupFilePath, docsOpenSinceJobStart, new List<string>(), true, filesInZip);
						}
					}
				}
				catch (PAException e)
				{
					PtxUtils.ErrorUtils.LogException(e);
					Trace.TraceInformation("### {0}", "The standard debug backup failed. A non-ID debug backup will be attempted next.");
				}
				catch (COMException e)
				{
					if (PAUtilities.ObjectDisconnectedOrNoRPCServer(e))
					{
						Trace.TraceInformation("### {0}", "The standard debug backup failed because the RPC server is uncooperative. A non-ID debug backup will be attempted next.");
					}
					else
						throw;
				}

				if (!isBackupDone)
				{
					Trace.TraceInformation("{0}", "ExceptionBackup DebugBackup 112 (264)");
					filesInZip = new List<string>();
					List<string> docsOpenSinceJobStart = new List<string>();
					if (activeDoc != null)
						docsOpenSinceJobStart.Add(activeDoc.FilePath);
					isBackupDone = BackupWithoutID(bookPath, documentPath, jobDirectory, backupFilePath, docsOpenSinceJobStart, new List<string>(), true, filesInZip);
				}

				if (!File.Exists(backupFilePath))
				{
					Trace.TraceInformation("{0}", "ExceptionBackup DebugBackup 119 (271)");
					string msg = string.Format("Problem creating zip file: {0}.", backupFilePath);
					string log = string.Format("Problem creating zip file: {0}.", backupFilePath);
					UI.TestableMessageBox(msg, log, Localizer.Str("Backup"),
						MessageBoxButtons.OK, MessageBoxIcon.Error);
					traceMessage = "Exception backup not created.";
					return filesInZip;
				}
				double fileSize = FileUtilities.GetFileSize(backupFilePath);
				traceMessage = "Exception Backup Created:  " + backupFilePath + ", " + fileSize.ToString() + " bytes. ";
				if (!isBackupDone)
				{
					traceMessage = "Exception backup not complete.  " + traceMessage;
				}
				backupFileSize = FileSizeFormat(fileSize);
			}
			finally
			{
				Trace.TraceInformation(traceMessage);
			}
			return filesInZip;
		}

		private static void DetectOtherInstances()
		{
			try
			{
				var otherPAinstances = Process.GetProcessesByName("PublishingAssistant").ToList();
				if (otherPAinstances.Count == 1)
					return;
				if (otherPAinstances.Count == 0)
				{
					Trace.TraceInformation("### PA doesn't appear to be running??");
					return;
				}
				Trace.TraceInformation("### Multiple (" + otherPAinstances.Count.ToString() + ") PA copies are running:");
				foreach (Process proc in otherPAinstances)
					Trace.TraceInformation(WindowsUtilities.SafeFileName(proc) + " (" + WindowsUtilities.SafeProductVersion(proc) + ")");
			}
			catch (Exception e)
			{
				PtxUtils.ErrorUtils.LogException(e);
			}
		}

		// Member variables
		PABook m_Book;
		PADocument m_Doc;
		Job m_Job;
		ScrText m_Scr;
		ScrText m_ScrDiglotSecondary;
		bool m_BackupAllIllustrations;
		List<string> m_DocsToBackup;
		List<string> m_FilesToBackup;
		List<string> m_FilesInZip;
		List<string> m_LocalFilenamesToBeZipped;
		List<string> m_ZipFilenamesToBeZipped;
		List<string> m_TempFilesToDeleteAfterBackup;
		// Constants
		const string zipFontFolder = @"Windows\Fonts\";
		const string defaultParatextProjectsFolder = "My Paratext 8 Projects";

		// Used when there is no Book object
		string m_BookPath;
		string m_DocumentPath;
		string m_JobDirectory;
		string primaryProjectSubdirectory;

		// Boolean flag to indicate if we've already zipped the PTW peripheral files
		// so we can avoid adding them for every doc or every book.
		bool alreadyAddedPeriphs;
		bool alreadyAddedDiglotPeriphs;

		private Zip m_ZipStream;

		private bool BackupWithID(PABook book, PADocument doc, Job job, Zip zipStream,
			List<string> docsToBackup, List<string> filesToBackup,
			bool includeAllIllustrations, List<string> filesInZip)
		{
			m_Book = book;
			if (doc != null)
			{
				m_Doc = doc;
				if (m_Doc.Preferences.Diglot)
					m_ScrDiglotSecondary = ScrTextCollection.GetById(HexId.FromStr(m_Doc.Preferences.DiglotSecondaryProjectGuid));
			}
			if (job != null)
			{
				m_Scr = job.ScrText;
				m_Job = job;
			}
			m_BackupAllIllustrations = includeAllIllustrations;
			m_DocsToBackup = docsToBackup;
			m_FilesToBackup = filesToBackup;
			m_FilesInZip = filesInZip;
			m_FilesInZip.Clear();
			m_ZipStream = zipStream;
			m_TempFilesToDeleteAfterBackup = new List<string>();
			bool isBackupDone = false;
			try
			{
				ICursor.Current = Cursors.WaitCursor;
				m_Scr?.PersistChanges(false);
				m_ScrDiglotSecondary?.PersistChanges(false);
				ProgressUtils.ExecuteOnSameThread(Localizer.Str("Creating Backup Zip..."), CancelModes.None,
							  () => { isBackupDone = ZipAllFilesWithID(); });
			}
			finally
			{
				foreach (string filename in m_TempFilesToDeleteAfterBackup)
					File.Delete(filename);
				ICursor.Current = Cursors.Default;
			}
			return isBackupDone;
		}

		private void BackupWithoutID(string bookPath, string documentPath, string jobDirectory,
			Zip zipStream, List<string> docsToBackup, List<string> filesToBackup,
			bool forException, List<string> filesInZip)
		{
			m_BookPath = bookPath;
			m_DocumentPath = documentPath;
			m_JobDirectory = jobDirectory;

			PathPieces pathPieces = new PathPieces(jobDirectory, false);
			primaryProjectSubdirectory = pathPieces.ProjectSubdirectory;

			m_FilesInZip = filesInZip;
			m_FilesInZip.Clear();

			m_ZipStream = zipStream;
			m_DocsToBackup = docsToBackup;
			m_FilesToBackup = filesToBackup;
			m_TempFilesToDeleteAfterBackup = new List<string>();
			m_ZipFilenamesToBeZipped = new List<string>();
			m_LocalFilenamesToBeZipped = new List<string>();

			// LT-16069 -- try to find a ParatextProject for the job.
			if (m_Scr == null && primaryProjectSubdirectory != null)
			{
				PtxUtils.ErrorUtils.IgnoreErrors("The backup will try to proceed even if the project is missing", () => m_Scr = ParatextUtilities.ProjectBySubdirectory(primaryProjectSubdirectory), true);
			}

			try
			{
				ICursor.Current = Cursors.WaitCursor;
				CancelModes cancelMode = forException ? CancelModes.None : CancelModes.CancelIsOK;
				ProgressUtils.ExecuteOnSameThread(Localizer.Str("Creating Backup Zip..."), cancelMode,
							  () => ZipAllFilesWithoutID());
			}
			finally
			{
				foreach (string filename in m_TempFilesToDeleteAfterBackup)
					File.Delete(filename);
				ICursor.Current = Cursors.Default;
			}
		}

		public static bool BackupWithID(PABook book,
									PADocument doc, Job job, string zipPath,
									List<string> docsToBackup, List<string> filesToBackup,
									bool includeAllIllustrations, List<string> filesInZip)
		{
			using (Zip zipStream = new Zip())
			{
				zipStream.Load(zipPath, Encoding.UTF8);
				var backup = new DebugBackup();
				var isDone = backup.BackupWithID(book, doc, job, zipStream,
					docsToBackup, filesToBackup, includeAllIllustrations, filesInZip);
				return isDone;
			}
		}

		public static bool BackupWithoutID(string bookPath, string documentPath,
									 string jobDirectory, string zipPath,
									 List<string> docsToBackup, List<string> filesToBackup,
									 bool forException, List<string> filesInZip)
		{
			using (Zip zipStream = new Zip())
			{
				zipStream.Load(zipPath, Encoding.UTF8);
				var backup = new DebugBackup();
				backup.BackupWithoutID(bookPath, documentPath, jobDirectory,
					zipStream, docsToBackup, filesToBackup, forException, filesInZip);
				return true;
			}
		}

		public static string FileSizeFormat(double size)
		{
			if (size >= 1024 * 1024)
				return string.Format(Localizer.Str("{0} Mbytes"), (size / (1024 * 1024)).ToString("#,###.##"));
			else if (size >= 1024)
				return string.Format(Localizer.Str("{0} Kbytes"), (size / 1024).ToString("#,###.##"));
			else
				return string.Format(Localizer.Str("{0} Bytes"), size.ToString("#,###"));
		}

		bool ZipAllFilesWithID()
		{
			bool backupSucceeded = true;
			m_LocalFilenamesToBeZipped = new List<string>();
			m_ZipFilenamesToBeZipped = new List<string>();
			try
			{
				if (PAGlobal.IDVersion != null)
				{
					PAGlobal.AppSettings.SaveSetting("General", "ID_Version", PAGlobal.IDVersion.ReleaseName);
				}
				if (m_Job?.JobSpecs != null)
				{
					PAGlobal.AppSettings.SaveSetting("General", "ID_VersionRegion", m_Job.JobSpecs.GetValue("ppIDVersionRegion"));
				}

				if (!AddCommonFiles(m_Scr, m_Job))
				{
					backupSucceeded = false;
				}
				if (m_Book != null)
				{
					m_Book.Save(false);

					AddFiles(m_Book.IdBook.FullName);

					Job diglotSecondaryJob = null;
					if (m_Doc.Preferences.Diglot)
					{
						diglotSecondaryJob = new Job(m_Job.JobSpecs.GetValue("ppDiglotSecondaryProjectJob"), 
                                                    m_ScrDiglotSecondary, null);

						if (!AddCommonFiles(m_ScrDiglotSecondary, diglotSecondaryJob))
						{
							backupSucceeded = false;
						}
					}

					foreach (string docFileSpec in m_DocsToBackup)
					{
						if (File.Exists(docFileSpec))
						{
							DocumentMetadata.CheckForChangedMetadata(docFileSpec, true);
							if (!AddDocument(docFileSpec, diglotSecondaryJob))
							{
								backupSucceeded = false;
							}
						}
					}

					if (m_BackupAllIllustrations)
					{
						AddAllIllustrationsInFiguresFolders();
					}
				}
				foreach (string f in m_FilesToBackup)
				{
					if (File.Exists(f))
						AddFile(f, f);
				}

				AddLogFile();

				m_ZipStream.ZipAndRenameFiles(m_LocalFilenamesToBeZipped, m_ZipFilenamesToBeZipped);
			}
			catch (Exception e)
			{
				PtxUtils.ErrorUtils.LogException(e);
				backupSucceeded = false;
			}

			return backupSucceeded;
		}

		void ZipAllFilesWithoutID()
		{
			if (PAGlobal.IDVersion != null)
			{
				PAGlobal.AppSettings.SaveSetting("General", "ID_Version", PAGlobal.IDVersion.ReleaseName);
				PAGlobal.AppSettings.SaveSetting("General", "ID_VersionRegion", PAGlobal.IDVersion.RegionName);
			}
			else if (m_Job?.JobSpecs != null)
			{
				PAGlobal.AppSettings.SaveSetting("General", "ID_Version", m_Job.JobSpecs.GetValue("ppIDVersion"));
				PAGlobal.AppSettings.SaveSetting("General", "ID_VersionRegion", m_Job.JobSpecs.GetValue("ppIDVersionRegion"));
			}

			AddFiles(Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistant.ini"));
			AddFiles(Path.Combine(PathUtilities.WritableDataDirectory, "FontCatalog7.xml"));

			PtxUtils.ErrorUtils.LogParameters("PAM-13", "Font Catalog Exists:", File.Exists(Path.Combine(PathUtilities.WritableDataDirectory, "FontCatalog7.xml")));

			AddTemplate("default.isty");

			if (PAGlobal.IDApp != null)
			{
				PtxUtils.ErrorUtils.IgnoreErrors("Closing InDesign libraries is not critical", IDUtilities.CloseIDLibraries);
			}
			if (!String.IsNullOrWhiteSpace(primaryProjectSubdirectory))
			{
				AddFiles(Path.Combine(PAGlobal.SettingsDirectory, primaryProjectSubdirectory + ".*"));
				AddFiles(Path.Combine(PAGlobal.SettingsDirectory, primaryProjectSubdirectory, "*.*"));
				AddFiles(Path.Combine(PAGlobal.SettingsDirectory, primaryProjectSubdirectory, "Gather", "*.*"));
				AddCommonProjectFiles(primaryProjectSubdirectory);

				AddAllIllustrationsInFiguresFolders();

				if (m_BookPath != null)
					AddFiles(m_BookPath);
				if (m_DocumentPath != null)
				{
					AddFiles(m_DocumentPath);
					AddFiles(m_DocumentPath + ".Bad");
				}
				foreach (string f in m_DocsToBackup)
				{
					AddFiles(f);
					AddFiles(f + ".Bad");
				}
				if (m_JobDirectory != null && !m_JobDirectory.EndsWith(":", StringComparison.Ordinal) && Directory.Exists(m_JobDirectory))
				{
					AddFiles(Path.Combine(m_JobDirectory, "*.txt"));
					AddFiles(PathUtilities.GetObjectStylesPath(m_JobDirectory));
					AddFiles(Path.Combine(m_JobDirectory, "PythonNoteProcessing_*.py"));
					AddFiles(Path.Combine(m_JobDirectory, "*.ini"));
					AddFiles(Path.Combine(m_JobDirectory, "*.log"));
					AddFiles(Path.Combine(m_JobDirectory, @"Import\*.*"));
					AddFiles(Path.Combine(m_JobDirectory, @"ImportDiglot\*.*"));
					AddFiles(Path.Combine(m_JobDirectory, @"Libraries\*.*"));
					if (Directory.Exists(m_JobDirectory))
					{
						foreach (string dir in Directory.GetDirectories(m_JobDirectory))
						{
							string subdir = Path.GetFileName(dir);
							if (subdir.StartsWith("POD_", StringComparison.Ordinal))
							{
								AddFiles(Path.Combine(m_JobDirectory, subdir, "*.xml"));
								AddFiles(Path.Combine(m_JobDirectory, subdir, "*.pdf"));
							}
						}
					}
					AddFiles(Path.Combine(m_JobDirectory, "*.xml"));
					AddFiles(Path.Combine(m_JobDirectory, "*.indb"));
					var jobSpecsFile = Path.Combine(m_JobDirectory, "JobSpecs.ini");
					if (File.Exists(jobSpecsFile))
					{
						string jobSpecs = File.ReadAllText(jobSpecsFile);
						AddCategoryImagesWithoutID(m_JobDirectory, jobSpecs);

						ZipSecondaryProjectWithoutID(jobSpecs);
						ZipFontsWithoutIDFromJobSpecs(jobSpecs);
						ZipNumberScriptsWithoutIDFromJobSpecs(jobSpecs);
						ZipTemplateFromJobSpecs(jobSpecs);
					}
					var currentTxtFile = Path.Combine(m_JobDirectory, "current.txt");
					if (File.Exists(currentTxtFile))
						ZipFontsWithoutIDFromCurrentTxt(File.ReadAllText(currentTxtFile));
					AddSpecialDebugFiles(m_JobDirectory);
					AddFileList(m_JobDirectory);
				}
			}
			foreach (string f in m_FilesToBackup)
			{
				if (File.Exists(f))
					AddFile(f, f);
			}
			AddLogFile();
			m_ZipStream.ZipAndRenameFiles(m_LocalFilenamesToBeZipped, m_ZipFilenamesToBeZipped);
		}

		private void AddCategoryImagesWithoutID(string jobDirectory, string jobSpecs)
		{
			string jobType = IDRegex.Match(jobSpecs, "ppJobType=(.*)").Groups[1].Value.Trim();
			if (jobType.Trim().StartsWith("Custom", StringComparison.InvariantCultureIgnoreCase))
				AddCategoryImages(jobDirectory);
		}

		private void ZipTemplateFromJobSpecs(string jobSpecs)
		{
			string templateName = IDRegex.Match(jobSpecs, "ppUseSavedStylesheet=(.*)").Groups[1].Value.Trim();
			AddTemplate(templateName);
		}

		void ZipFontsWithoutIDFromCurrentTxt(string current)
		{
			var fontNames = new List<string>();
			foreach (System.Text.RegularExpressions.Match match in IDRegex.Matches(current, @"cFont:\tcurrent=(.*?)\toriginal"))
			{
				if (!fontNames.Contains(match.Groups[1].Value))
					fontNames.Add(match.Groups[1].Value);
			}
			if (fontNames.Contains("*default*"))
				fontNames.Remove("*default*");
			ZipFontNames(fontNames);
		}

		void ZipFontsWithoutIDFromJobSpecs(string jobSpecs)
		{
			var fontNames = new List<string>();
			foreach (System.Text.RegularExpressions.Match match in IDRegex.Matches(jobSpecs, @"pp.*?FontName=(.*)"))
			{
				if (!fontNames.Contains(match.Groups[1].Value.Trim()))
					fontNames.Add(match.Groups[1].Value.Trim());
			}
			ZipFontNames(fontNames);
		}

		void ZipNumberScriptsWithoutIDFromJobSpecs(string jobSpecs)
		{
			foreach (System.Text.RegularExpressions.Match match in IDRegex.Matches(jobSpecs, @"pp.*?NumberScriptName=(.*)"))
			{
				ZipNumberScript(match.Groups[1].Value.Trim());
			}
		}

		void ZipFontNames(List<string> fontNames)
		{
			PtxUtils.ErrorUtils.LogParameters("PAM-13", "FontCatalog.CurrentFontCatalog.Values.Count", FontCatalog.CurrentFontCatalog.Values.Count);
			foreach (var fontName in fontNames)
			{
				foreach (var fontFamilyItem in FontCatalog.CurrentFontCatalog.Values)
				{
					// InDesign doesn't include font style information on the end of the font name?
					if (fontFamilyItem.FontFamilyName.StartsWith(fontName, StringComparison.Ordinal))
					{
						foreach (FontStyleItem fontStyleItem in fontFamilyItem.FontStyleList.Values)
						{
							try
							{
								if (fontStyleItem.FontStyleName.StartsWith("+Fake", StringComparison.Ordinal))
								{
									Trace.TraceError("### +Fake style in font catalog: " + fontStyleItem.FontStyleName);
								}
								else
								{
									string fname = fontStyleItem.FileName;
									if (String.IsNullOrEmpty(fname))
									{
										PtxUtils.ErrorUtils.LogParameters("fontNames.Count", fontNames.Count, "fontName", fontName, "fontStyleItem.FontStyleName", fontStyleItem.FontStyleName, "fontStyleItem.FileName", fontStyleItem.FileName);
									}
									else
										AddFontFiles(fname);
								}
							}
							catch (Exception e)
							{
								PtxUtils.ErrorUtils.LogException(e);
								PtxUtils.ErrorUtils.LogParameters("fontNames.Count", fontNames.Count, "fontName", fontName, "fontStyleItem?.FontStyleName", fontStyleItem?.FontStyleName, "fontStyleItem?.FileName", fontStyleItem?.FileName);
								throw;
							}
						}
					}
				}
			}
		}

		void ZipSecondaryProjectWithoutID(string jobSpecs)
		{
			string diglot = IDRegex.Match(jobSpecs, @"ppDiglot=(.*)").Groups[1].Value.Trim();
			if (diglot.Trim().StartsWith("y", StringComparison.InvariantCultureIgnoreCase))
			{
				string diglotSecondaryProj = IDRegex.Match(jobSpecs, @"ppDiglotSecondaryProject=(.*)").Groups[1].Value.Trim();
				string diglotSecondaryProjGuid = IDRegex.Match(jobSpecs, @"ppDiglotSecondaryProjectGuid=(.*)").Groups[1].Value.Trim();
				if (String.IsNullOrEmpty(diglotSecondaryProjGuid) == false)
				{
					ScrText diglotSecondaryScrText = ScrTextCollection.FindById(HexId.FromStr(diglotSecondaryProjGuid), null, false, false);
					if (diglotSecondaryScrText != null)
						diglotSecondaryProj = new PathPieces(diglotSecondaryScrText.Directory, false).ProjectSubdirectory;
				}
				if (String.IsNullOrEmpty(diglotSecondaryProj) == false)
				{
					AddFiles(Path.Combine(PAGlobal.SettingsDirectory, diglotSecondaryProj + ".*"));
					AddFiles(Path.Combine(PAGlobal.SettingsDirectory, diglotSecondaryProj, "*.*"));
					AddFiles(Path.Combine(PAGlobal.SettingsDirectory, diglotSecondaryProj, "Gather", "*.*"));
					AddCommonProjectFiles(diglotSecondaryProj);

					string diglotSecondaryJob = IDRegex.Match(jobSpecs, @"ppDiglotSecondaryProjectJob=(.*)").Groups[1].Value.Trim();
					string secondaryJobDirectory =
						PathUtilities.GetJobDirectory(PathUtilities.GetProjectDirectory(diglotSecondaryProj), diglotSecondaryJob);
					AddFiles(Path.Combine(secondaryJobDirectory, "*.txt"));
					AddFiles(Path.Combine(secondaryJobDirectory, "*.indb"));
					AddFiles(Path.Combine(secondaryJobDirectory, "PythonNoteProcessing_*.py"));
					AddFiles(Path.Combine(secondaryJobDirectory, "*.ini"));
					AddFiles(Path.Combine(secondaryJobDirectory, "*.log"));
					AddFiles(Path.Combine(secondaryJobDirectory, @"Import\*.*"));
					var jobSpecsFile = Path.Combine(secondaryJobDirectory, "JobSpecs.ini");
					if (File.Exists(jobSpecsFile))
					{
						string secondaryJobSpecs = File.ReadAllText(jobSpecsFile);
						ZipFontsWithoutIDFromJobSpecs(secondaryJobSpecs);
						ZipNumberScriptsWithoutIDFromJobSpecs(secondaryJobSpecs);
					}
				}
			}
		}

		private void AddCommonProjectFiles(string projectSubdirectory)
		{
			string settingsPath = File.ReadAllText(Path.Combine(PAGlobal.SettingsDirectory, projectSubdirectory, "Settings.xml"));
			string stylesheet = IDRegex.Match(settingsPath, @"<StyleSheet>(.*)</StyleSheet>").Groups[1].Value;
			AddFiles(Path.Combine(PAGlobal.SettingsDirectory, stylesheet));

			// *.ldml
			AddFiles(Path.Combine(PAGlobal.SettingsDirectory, projectSubdirectory, "*.ldml"));

			// Encoding type
			string encodingType = IDRegex.Match(settingsPath, @"<Encoding>(.*)</Encoding>").Groups[1].Value;
			if (IDRegex.IsMatch(encodingType, @"^\d*$") == false)
			{
				AddFiles(Path.Combine(PAGlobal.SettingsDirectory, encodingType));
			}

			// Check for any custom USFM markers
			AddFiles(Path.Combine(PAGlobal.SettingsDirectory, projectSubdirectory, "custom.*"));

			// Check for custom versification
			ScrText scr = ParatextUtilities.ProjectBySubdirectory(projectSubdirectory);
			if (scr != null)
				AddVersificationFiles(scr);
		}

		bool AddCommonFiles(ScrText scr, Job job)
		{
			if (job != null && job.JobSpecs == null && File.Exists(PathUtilities.GetJobSpecsPath(job.JobDirectory)))
			{
				JobSpecs jobSpecs = new JobSpecs(job.JobName, scr, false);
				jobSpecs.GetSavedSpecs();
				job.JobSpecs = jobSpecs;
			}

			bool haveSavedSpecs = job?.JobSpecs != null;
			AddTemplate("default.isty");
			if (scr != null)
			{
				AddFiles(Path.Combine(scr.Directory, scr.Settings.LanguageID.Id + ".ldml"));
				// LT-9901 -- include any relevant map files
				AddFiles(Path.Combine(scr.Directory, @"map*.cct"));
				AddFiles(Path.Combine(scr.Directory, "*.map"));
				AddFiles(Path.Combine(scr.Directory, "*.tec"));
				AddVersificationFiles(scr);
				AddFiles(scr.Settings.DefaultStylesheetFileName);
				AddFiles(Path.Combine(scr.SettingsDirectory, scr.Settings.DefaultStylesheetFileName));
				AddFiles(Path.Combine(scr.Directory, scr.Settings.DefaultStylesheetFileName));

				AddFiles(Path.Combine(m_Job.ChangesDirectory, @"changes.txt"));
				AddFiles(Path.Combine(m_Job.ChangesDirectory, @"undoChanges.txt"));
				AddFiles(Path.Combine(m_Job.ChangesDirectory, @"finalChanges.txt"));
				AddFiles(Path.Combine(m_Job.ChangesDirectory, @"headerChanges.txt"));
				AddFiles(Path.Combine(m_Job.ChangesDirectory, @"captionChanges.txt"));
				AddFiles(Path.Combine(scr.Directory, @"hyphenatedWords.txt"));
				AddFiles(Path.Combine(scr.Directory, @"custom.sty"));
				AddFiles(Path.Combine(scr.Directory, @"frtbak.sty"));
				AddFiles(Path.Combine(scr.Directory, @"CheckingStatus.xml"));
				AddFiles(Path.Combine(scr.Directory, @"BookNames.xml"));
				AddFiles(Path.Combine(scr.Directory, @"Settings.xml"));
				AddFiles(Path.Combine(scr.Directory, @"map*.txt"));
				AddFiles(Path.Combine(scr.Directory, @"ProjectUserAccess.xml"));
				AddFiles(Path.Combine(scr.Directory, @"AlternateNumbering.py"));
				if (job != null)
				{
					AddFiles(Path.Combine(job.JobDirectory, "current*.txt"));

					if (haveSavedSpecs)
					{
						string templateName = job.JobSpecs.GetValue("ppUseSavedStylesheet");
						AddTemplate(templateName);
					}
					AddFiles(PathUtilities.GetObjectStylesPath(m_Job.JobDirectory));
					if (haveSavedSpecs)
					{
						if (job.JobSpecs.JobType == JobTypes.CustomLayoutExtended || job.JobSpecs.JobType == JobTypes.CustomLayoutStandard)
						{
							AddCategoryImages(job.JobDirectory);
						}
					}
					AddFiles(Path.Combine(job.JobDirectory, "PythonNoteProcessing_*.py"));
					string[] dirs = Directory.GetDirectories(job.JobDirectory);
					foreach (string dir in dirs)
					{
						string subdir = Path.GetFileName(dir);
						if (subdir.StartsWith("POD_", StringComparison.Ordinal))
						{
							AddFiles(Path.Combine(job.JobDirectory, subdir, "*.xml"));
							AddFiles(Path.Combine(job.JobDirectory, subdir, "*.pdf"));
						}
					}
					AddFiles(Path.Combine(job.JobDirectory, "*.xml"));
					AddFiles(Path.Combine(job.JobDirectory, job.JobName + ".indb"));
					AddFiles(Path.Combine(job.JobDirectory, "NRComposer.ini"));
					AddFiles(Path.Combine(job.JobDirectory, "JobSpecs*.ini"));
					AddFiles(Path.Combine(job.JobDirectory, "AdjustmentProps.ini"));
					AddFiles(Path.Combine(job.JobDirectory, "PyCreateDocResults.log"));
					AddFiles(Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistant.ini"));
					AddFiles(Path.Combine(PathUtilities.WritableDataDirectory, "FontCatalog7.xml"));
					PtxUtils.ErrorUtils.LogParameters("PAM-13", "Font Catalog Exists:", File.Exists(Path.Combine(PathUtilities.WritableDataDirectory, "FontCatalog7.xml")));

					if (haveSavedSpecs)
					{
						ZipNumberScript(job.JobSpecs.GetValue("ppChapterNumberScriptName"));
						ZipNumberScript(job.JobSpecs.GetValue("ppVerseNumberScriptName"));
						ZipNumberScript(job.JobSpecs.GetValue("ppPageNumberScriptName"));
					}
					AddSpecialDebugFiles(job.JobDirectory);

					AddFileList(job.JobDirectory);
				}
			}
			return true;
		}

		private void AddVersificationFiles(ScrText scr)
		{
			string versificationFilePath = scr.Settings.Versification.FullPath;
			if (versificationFilePath != "")
				AddFiles(versificationFilePath);
			AddFiles(Path.Combine(scr.Directory, "custom.vrs"));
		}

		private void AddCategoryImages(string jobDirectory)
		{
			PtxUtils.ErrorUtils.IgnoreErrors("The backup should continue, even if StudyBibleLayout.xml is corrupted", () =>
			{
				string StudyBibleLayoutFilename = PathUtilities.GetStudyBibleLayoutFilePath(jobDirectory);
				if (File.Exists(StudyBibleLayoutFilename))
				{
					AddFiles(StudyBibleLayoutFilename);
					var PageDef = StudyBible.SBPageDefinition.InitializeFromFile(jobDirectory);
					foreach (StudyBible.SBCategory cat in PageDef.CategoryDefs)
					{
						if (cat.UseCategorySettings && cat.ImageFileName != "")
						{
							if (!Directory.Exists(Path.Combine(jobDirectory, "Category Images")))
								PathUtilities.CreateFolder(Path.Combine(jobDirectory, "Category Images"));
							string newName = Path.Combine(jobDirectory, "Category Images", FileUtils.GetFileName(cat.ImageFileName));
							if (newName != cat.ImageFileName)
								FileUtils.CopyFile(cat.ImageFileName, newName, true);
							AddFiles(newName);
						}
					}
				}
			});
		}

		private void ZipNumberScript(string numberScriptName)
		{
			if (String.IsNullOrEmpty(NumberScripts.NumberScripts.FileSpec(numberScriptName)))
			{
				var filenames = Directory.GetFiles(PathUtilities.NumberScriptPath(), numberScriptName + ".*");
				foreach (var fname in filenames)
					AddFiles(fname);
			}
			else
				AddFiles(NumberScripts.NumberScripts.FileSpec(numberScriptName));
		}

		private void AddTemplate(string fname)
		{
			if (fname.EndsWith(".tb", StringComparison.OrdinalIgnoreCase) &&
				File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, fname)))
			{
				AddFiles(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, fname));
				fname = @"tb_" + fname.Substring(0, fname.LastIndexOf(@".tb", StringComparison.OrdinalIgnoreCase)) + @".isty";
			}
			if (fname.EndsWith(".isty", StringComparison.OrdinalIgnoreCase) &&
				File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, fname)))
			{
				AddFiles(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, fname));
				AddFiles(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, fname.Replace(".isty", @"*.istyp")));
			}
		}

		void AddFileList(string s)
		{
			DirectoryInfo di;
			string contents = "";
			FileInfo[] fileArray;
			string filename;

			di = new DirectoryInfo(s);
			fileArray = di.GetFiles("*.*", SearchOption.AllDirectories);

			foreach (FileInfo fi in fileArray)
				contents = contents + fi.LastWriteTime.ToString() + @" " + fi.Length.ToString("N0").PadLeft(13) + @" " + fi.FullName + "\r\n";

			filename = Path.Combine(PathUtilities.WritableDataDirectory, "FileList.txt");
			File.WriteAllText(filename, contents, Encoding.UTF8);
			AddFiles(filename);
		}

		void AddSpecialDebugFiles(string jobPath)
		{
			string path = Path.Combine(jobPath, "Debug");
			DirectoryInfo di = new DirectoryInfo(path);
			if (di.Exists)
			{
				FileInfo[] fileArray = di.GetFiles();
				foreach (FileInfo fi in fileArray)
				{
					TimeSpan t = DateTime.Now - fi.LastWriteTime;
					var seconds = t.TotalSeconds;
					if (seconds < (10 * 60))
						AddFiles(fi.FullName);
					else if (seconds > (60 * 60))
						File.Delete(fi.FullName);
				}
			}
		}

		private void AddLogFile()
		{
			PAGlobal.Logger.Flush();
			File.WriteAllText(Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistantLog.txt"), PAGlobal.Logger.LogData);
			AddFiles(Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistantLog.txt"));
		}

		/// <summary>
		/// Adds the document.
		/// </summary>
		/// <param name="docFileSpec">The doc file spec.</param>
		/// <param name="diglotSecondaryJob">secondary diglot job needed to find those docs</param>
		/// <returns></returns>
		private bool AddDocument(string docFileSpec, Job diglotSecondaryJob)
		{
			string dir = docFileSpec;
			string bookname = "";

			// open the Indesign doc. The real file, not the "ZOP" file.
			// if the doc is modified and unsaved, save a copy , and make sure
			//  it gets included in Zip.
			bool docAdded = true;
			IDDoc iddoc = IDUtilities.IsDocOpen(docFileSpec);
			if (iddoc != null && iddoc.Modified)
			{
				dir = docFileSpec + ".Bad";
				DebugUtilities.MySaveACopy(iddoc, dir);
				if (!File.Exists(dir))
					dir = docFileSpec;
			}

			iddoc = (IDDoc)PAGlobal.IDApp.Open(docFileSpec, true, InDesign.idOpenOptions.idDefaultValue);
			AddFile(dir, docFileSpec);
			if (dir.EndsWith(@".Bad", StringComparison.Ordinal))
				m_TempFilesToDeleteAfterBackup.Add(dir);

			Job job = m_Job;
			if (job.JobSpecs.JobType == JobTypes.CustomLayoutExtended ||
				job.JobSpecs.JobType == JobTypes.CustomLayoutStandard)
			{
				// Custom indesign documents may reference local libraries. Getting IDML from such an iddoc may cause a crash.
				if (Directory.Exists(Path.Combine(job.JobDirectory, "Libraries")))
				{
					for (int i = PAGlobal.IDApp.Libraries.Count; i >= 1; i--)
					{
						if (PAGlobal.IDApp.Libraries.IDItem(i).Name.StartsWith(bookname, StringComparison.Ordinal))
						{
							PAGlobal.IDApp.Libraries.IDItem(i).Close();
							IDBugFixUtilities.IDSleep(63);
						}
					}
				}
			}

			AddFontsInDocument(iddoc);
			AddFigsInDocument(iddoc);
			bookname = System.IO.Path.GetFileName(iddoc.FullName);
			bookname = bookname.Left(bookname.Length - 5);

			AddFiles(Path.Combine(job.ImportDirectory, bookname + "*.txt"));
			AddFiles(Path.Combine(job.ImportDirectory, bookname + ".ini"));

			// For Cover doc only grab A2OTH files, which are used by Why and Update Text.
			if (bookname.Contains("ZZCVR"))
			{
				AddFiles(Path.Combine(job.ImportDirectory, "A2OTH*.txt"));
				AddFiles(Path.Combine(job.ImportDirectory, "A2OTH*.ini"));
			}

			if (m_Doc != null && m_Doc.Preferences.Diglot)
			{
                // The XML files from the primary project
                AddFiles(Path.Combine(job.ImportDiglotDirectory, bookname + "*.txt"));

                AddFiles(Path.Combine(diglotSecondaryJob.ImportDirectory, bookname + "*.txt"));
				AddFiles(Path.Combine(job.ImportDiglotDirectory, bookname + "*.txt"));

				// The .ini files
				AddFiles(Path.Combine(job.ImportDiglotDirectory, bookname + ".ini"));
				AddFiles(Path.Combine(diglotSecondaryJob.ImportDirectory, bookname + ".ini"));

				if (!AddPtwBookFiles(bookname, m_ScrDiglotSecondary, ref alreadyAddedDiglotPeriphs, iddoc))
				{
					docAdded = false;
				}
			}
			if (!AddPtwBookFiles(bookname, m_Scr, ref alreadyAddedPeriphs, iddoc))
			{
				docAdded = false;
			}

			// If Custom InDesign Layout, grab Indesign INDL's
			if (job.JobSpecs.JobType == JobTypes.CustomLayoutExtended ||
				job.JobSpecs.JobType == JobTypes.CustomLayoutStandard)
			{
				AddFiles(Path.Combine(job.JobDirectory, "Libraries", bookname + "_*.indl"));
			}

			// Conditionally close the iddoc
			if (!iddoc.Modified)
			{
				iddoc.Close(InDesign.idSaveOptions.idAsk, Type.Missing, Type.Missing, false);
			}

			return docAdded;
		}
		private void AddFontsInDocument(InDesign.Document idDoc)
		{
			var localFontPaths = new HashSet<string>();

			void RecordFontPath(InDesign.Font font)
			{
				// For example, CharisSILB.ttf and VeraSeBdIt.TTF are installed in the per-user fonts area.
				string fontPath = font.Location;
				if (fontPath == "System Font")
				{
					// Get the file name from the registry for "installed" fonts (such as those uses for mathematical notations)
					// for which there is no fontPath.
					// It is pretty difficult to find the (installed only for current user) font file if you don't know its name.
					// From: https://stackoverflow.com/questions/24130724/can-i-get-a-fonts-file-path-from-the-fontfamily-and-fontstyle,
					// we learn that the String (key) for the font-to-file mapping (in HKCU\Software\Microsoft\Windows NT\CurrentVersion\Fonts)
					// appears to be a combination of the font family and font style(s).
					string fontName = font.FontFamily;
					var fonts = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Windows NT\CurrentVersion\Fonts");
					if (fonts != null)
					{
						foreach (var key in fonts.GetValueNames())
						{
							if (key.StartsWith(fontName, StringComparison.Ordinal))
							{
								localFontPaths.Add(fonts.GetValue(key).ToString());
							}
						}
						fonts.Close();
					}
				}
				else
					AddFontFiles(fontPath);
			}

			foreach (InDesign.Font font in idDoc.Fonts.IDToEnumerable())
			{
				if (font.Status == InDesign.idFontStatus.idNotAvailable)
				{
					bool foundFont = false;
					if (font.Name.EndsWith("\tItalicItalic", StringComparison.Ordinal))
					{
						// e.g. "CharisSILB\tBoldItalicItalic"
						InDesign.Font italicFont = PAGlobal.IDApp.Fonts.IDItem(font.Name.Replace("\tItalicItalic", "\tItalic"));
						if ((italicFont.Status == InDesign.idFontStatus.idInstalled || italicFont.Status == InDesign.idFontStatus.idSubstituted) && italicFont.Index > 0)
						{
							RecordFontPath(italicFont);
							foundFont = true;
						}
					}
					else if (font.Name.EndsWith("\tBoldBold", StringComparison.Ordinal))
					{
						// e.g. "Liberation Serif\tRegularBoldBold"
						InDesign.Font boldFont = PAGlobal.IDApp.Fonts.IDItem(font.Name.Replace("\tBoldBold", "\tBold"));
						if ((boldFont.Status == InDesign.idFontStatus.idInstalled || boldFont.Status == InDesign.idFontStatus.idSubstituted) && boldFont.Index > 0)
						{
							RecordFontPath(boldFont);
							foundFont = true;
						}
					}
					else if (font.Name.EndsWith("\tRegularRegular", StringComparison.Ordinal))
					{
						InDesign.Font regularFont = PAGlobal.IDApp.Fonts.IDItem(font.Name.Replace("\tRegularRegular", "\tRegular"));
						if ((regularFont.Status == InDesign.idFontStatus.idInstalled || regularFont.Status == InDesign.idFontStatus.idSubstituted))
						{
							if (regularFont.Index > 0)
							{
								RecordFontPath(regularFont);
								foundFont = true;
							}
						}
					}

					if (!foundFont)
					{
						Trace.TraceInformation("### Font not available for debug backup: {0}", font.Name);
					}
				}
				else
				{
					RecordFontPath(font);
				}
			}
			foreach (string fontPath in localFontPaths)
			{
				AddFontFiles(fontPath);
			}
		}

		private void AddFontFiles(string fontFileName)
		{
			AddFiles(fontFileName, zipFontFolder);

			// if it's a type 1 font, get the associated pfb / pfm pair
			if (fontFileName.EndsWith(@".pfb", StringComparison.OrdinalIgnoreCase))
			{
				// replace the .pfb with .pfm
				fontFileName = fontFileName.Substring(0, fontFileName.LastIndexOf(@".", StringComparison.Ordinal)) + @".pfm";
				AddFiles(fontFileName, zipFontFolder);
			}
		}

		/// <summary>
		/// Zips the linked image files of the graphics used by the document.
		/// </summary>
		/// <param name="iddoc"></param>
		private void AddFigsInDocument(IDDoc iddoc)
		{
			for (int iAllGraphics = 1; iAllGraphics <= iddoc.AllGraphics.Count; iAllGraphics++)
			{
				if (IDIllus.IllustrationUtilities.IsKnownImageType(iddoc.AllGraphics[iAllGraphics]))
				{
					InDesign.Link link = IDO.ItemLink(iddoc.AllGraphics[iAllGraphics]);

					if (link != null)
					{
						string linkFilePath = link.IDFilePath();
						this.AddFile(linkFilePath, Path.Combine(m_Scr.Directory, "local", @"figures", FileUtils.GetFileName(linkFilePath)));
					}
				}
			}
		}



		/// <summary>
		/// Zips the file so that it is backed up and easy to recreate later on when
		/// we need to make new documents with PtW.
		/// </summary>
		/// <param name="docname"></param>
		/// <param name="scr"></param>
		/// <param name="iddoc"></param>
		private bool AddPtwBookFiles(string docname, ScrText scr, ref bool alreadyAddedPeriphs, IDDoc iddoc)
		{
			VerseRef srf = new VerseRef();
			bool wasSuccessful = true;
			srf.Versification = scr.Settings.Versification;
			if (docname.ToLowerInvariant().Contains("periph"))
			{
				// Since we do not expect any peripherals in the book frames (except in some odd
				// cases like Genesis containing a picture of a psalm, we want to include all
				// peripherals.
				if (!alreadyAddedPeriphs)
				{
					AddAllPtwPeripheralFiles(srf, scr, docname);
					alreadyAddedPeriphs = true;
				}
			}
			else
			{
				// In all other cases we check for the presence file file names? More work to recreate the logic for
				// naming the books, but we don't want to include everything for each doc since that could be
				// a tremendous amount of files.
				switch (docname.ToLowerInvariant())
				{
					case "pub":
					case "toc":
					case "pref":
					case "intro":
					case "conc":
					case "glo":
					case "idx":
					case "chron":
					case "wm":
					case "maps":
					case "cov":
					case "spine":
					case "xxa":
					case "xxb":
					case "xxc":
					case "xxd":
					case "xxe":
					case "xxf":
					case "xxg":
					case "frt":
					case "bak":
					case "oth":
					case "nidx":
					case "cnc":
					case "ndx":
						if (!alreadyAddedPeriphs)
						{
							AddAllPtwPeripheralFiles(srf, scr, docname);
							alreadyAddedPeriphs = true;
						}
						break;
					default:
						List<IDTextFrame> idTextFrames = new List<IDTextFrame>();
						foreach (IDTextFrame aFrame in iddoc.TextFrames.IDToEnumerable())
						{
							if (aFrame.Label.StartsWith("intro", StringComparison.Ordinal) ||
								aFrame.Label.StartsWith("body", StringComparison.Ordinal))
							{
								if (aFrame.IDContents().Length > 3)
									idTextFrames.Add(aFrame);
							}
						}

						List<string> strPtWBookNames = new List<string>();
						foreach (IDTextFrame aFrame in idTextFrames)
						{
							foreach (IDPar ptiBookName in IDUtilities.GetParagraphsInFrameByStyleName(aFrame, "mt space before"))
							{
								string bookName = ptiBookName.IDContents().Trim();
								// make sure the paragraph contains a reference to a book...
								if (bookName.Contains(" "))
								{
									bookName = bookName.Substring(0, bookName.IndexOf(" ", StringComparison.Ordinal)).Trim();
								}
								if ((Canon.BookIdToNumber(bookName) > 0) && !strPtWBookNames.Contains(bookName))
								{
									strPtWBookNames.Add(bookName);
								}
							}
						}

						// LT-15098 and its children indicate that we must also try to include the doc name as a potential PTW book name.
						// However, the docname may end with "Old Testament", "New Testament", "Old Testament Introductions", etc.
						// So we will just try to grab the last three characters, which is usually correct (unless of course
						// there is a proper book name of a different length.
						if (docname.Length >= 3)
						{
							string possibleBookName = docname.Substring(docname.Length - 3);
							if ((Canon.BookIdToNumber(possibleBookName) > 0) && !strPtWBookNames.Contains(possibleBookName))
							{
								strPtWBookNames.Add(possibleBookName);
							}
						}

						foreach (string strPtWBookName in strPtWBookNames)
						{
							if (!AddPtwFile(strPtWBookName + " 1:0", srf, scr))
							{
								wasSuccessful = false;
							}
						}
						break;
				}
			}
			return wasSuccessful;
		}

		private void AddAllPtwPeripheralFiles(VerseRef srf, ScrText scr, string docname)
		{
			foreach (int id in new BookSet(true).SelectedBookNumbers)
			{
				string bookName = Canon.BookNumberToId(id);

				if (!Canon.IsCanonical(bookName))
				{
					if (!AddPtwFile(bookName + " 1:0", srf, scr))
					{
						// LT-5692 It is possible that our peripheral book file names don't match the names in Paratext, so adding
						// any file that contains the docname inside it.
						string filename = GetFileNameInFolderIfOnlyOneExists(scr.Directory, "*" + docname + "*" + scr.Settings.FileNamePostPart);
						if (filename.Length > 0)
						{
							AddFiles(filename);
						}
					}
				}
			}
		}

		private string GetFileNameInFolderIfOnlyOneExists(string folder, string filter)
		{
			int count = 0;
			string foundFileName = "";
			foreach (FileInfo fileInfo in FileUtils.GetFilesInFolder(folder, "*" + filter + "*", false))
			{
				if (!fileInfo.Name.EndsWith(".bak", StringComparison.InvariantCultureIgnoreCase))
				{
					count++;
					foundFileName = fileInfo.FullName;
				}
			}
			if (count == 1)
				return foundFileName;
			else
				return "";
		}

		/// <summary>
		/// Adds the file, making sure the zipped name is resolved correctly.
		/// </summary>
		/// <param name="localFilename">The local filename.</param>
		/// <param name="zipFilename">the name to give the file when it gets into the zip file</param>
		private void AddFile(string localFilename, string zipFilename)
		{
			if (!m_FilesInZip.Contains(localFilename, StringComparer.OrdinalIgnoreCase))
			{
				if (!File.Exists(localFilename))
				{
					Trace.TraceInformation("### This file does not exist for backing up: {0}", localFilename);
				}
				else
				{
					string basedZipFilename = SetBaseFolderToMyParatextProjects(zipFilename);
					AddFile(localFilename, basedZipFilename, m_LocalFilenamesToBeZipped, m_ZipFilenamesToBeZipped, m_FilesInZip);
				}
			}
		}

		/// <summary>
		/// Adds the file to the lists of files to be zipped, replacing an earlier entry whose zip name
		/// is the local filename without its root and making sure no zip name is used twice.
		/// </summary>
		/// <param name="localFilename">The local filename.</param>
		/// <param name="zipName">Name of the zip.</param>
		/// <param name="localFileList">The local file list.</param>
		/// <param name="zipFileList">The zip file list.</param>
		/// <param name="fileList">The list of files going into the zip.</param>
		protected static void AddFile(string localFilename, string zipName, List<string> localFileList, List<string> zipFileList, List<string> fileList)
		{
			if (localFilename.EndsWith(".idlk", StringComparison.InvariantCultureIgnoreCase))
			{
				return;
			}

			fileList.Add(localFilename);
			string previousFile = null;
			string previousZipName = null;
			if (fileList.Contains(localFilename, StringComparer.OrdinalIgnoreCase))
			{
				// Since the localFilename was already in the Zip folder, we need
				// to get rid of anything that matches this zipFilename
				string shortenedLocalFilename = localFilename.EnsureNotStartsWith(Path.GetPathRoot(localFilename), StringComparison.Ordinal);
				if (zipFileList.Contains(shortenedLocalFilename, StringComparer.InvariantCultureIgnoreCase))
				{
					int index = zipFileList.TakeWhile(n => String.Compare(n, shortenedLocalFilename, StringComparison.CurrentCultureIgnoreCase) != 0).Count();
					previousFile = localFileList[index];
					localFileList.RemoveAt(index);
					previousZipName = zipFileList[index];
					zipFileList.RemoveAt(index);
					fileList.RemoveAt(index);
				}
			}

			while (zipFileList.Contains(zipName, StringComparer.InvariantCultureIgnoreCase))
			{
				// Since there is already a file with this zipFilename in the Zip folder, we need
				// to append a _V2.
				int pos = zipName.LastIndexOf('.');
				zipName = zipName.Substring(0, pos) + @"_V2" + zipName.Substring(pos);
			}

			zipFileList.Add(zipName);
			localFileList.Add(localFilename);

			if (previousFile != null)
			{
				AddFile(previousFile, previousZipName, localFileList, zipFileList, fileList);
			}
		}

		/// <summary>
		/// Adds the files, making sure the zipped name is unchanged.
		/// </summary>
		/// <param name="fileSpec">The file spec.</param>
		/// <param name="alternateZipFolder">The folder to put the files in within the zip, if any.</param>
		private void AddFiles(string fileSpec, string alternateZipFolder = "")
		{
			if (String.IsNullOrEmpty(fileSpec))
				return;
			string folder = FileUtils.GetFolderName(fileSpec);
			string filter = FileUtils.GetFileName(fileSpec);
			if (Directory.Exists(folder))
			{
				try
				{
					foreach (FileInfo fileInfo in FileUtils.GetFilesInFolder(folder, filter, false))
					{
						if (filter == "*.*" &&
							fileInfo.Name.EndsWith(@".zip", StringComparison.InvariantCultureIgnoreCase))
						{
							continue;
						}
						if (alternateZipFolder != "")
							this.AddFile(fileInfo.FullName, Path.Combine(alternateZipFolder, fileInfo.Name));
						else
							this.AddFile(fileInfo.FullName, fileInfo.FullName);
					}
				}
				catch (Exception e)
				{
					PtxUtils.ErrorUtils.LogException(e);
					PtxUtils.ErrorUtils.LogParameters("folder", folder, "filter", filter);
					throw;
				}
			}
		}

		/// <summary>
		/// If the fullname begins with the Paratext settings directory, the base of the zipped path
		/// is adjusted to always be "My Paratext 8 Projects", so that the settings files can be
		/// correctly restored.
		/// </summary>
		/// <param name="fullname"></param>
		/// <returns></returns>
		private string SetBaseFolderToMyParatextProjects(string fullname)
		{
			if (fullname.StartsWith(PAGlobal.SettingsDirectory, StringComparison.OrdinalIgnoreCase))
			{
				return fullname.Replace(PAGlobal.SettingsDirectory.EnsureEndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal), defaultParatextProjectsFolder + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase);
			}
			return fullname;
		}

		/// <summary>
		/// Adds the Ptw file to the backup zip file.
		/// </summary>
		/// <param name="ref">The Ptw 7 shorthand-versified verse reference</param>
		/// <param name="srf">The.</param>
		/// <param name="scr">The scr.</param>
		/// <returns></returns>
		private bool AddPtwFile(string @ref, VerseRef srf, ScrText scr)
		{
			srf.Parse(@ref);
			AddFiles(scr.BookFilePath(srf.BookNum));
			return true;
		}

		private void AddAllIllustrationsInFiguresFolders()
		{
			//two folders: local/figures and just figures
			DirectoryInfo figsBaseDir = new DirectoryInfo(Path.Combine(m_Scr.Directory, "figures"));
			if (figsBaseDir.Exists)
			{
				foreach (FileInfo fileInfo in figsBaseDir.GetFiles("*.*"))
					this.AddFile(fileInfo.FullName, fileInfo.FullName);
			}
			DirectoryInfo localFigsDir = new DirectoryInfo(Path.Combine(m_Scr.Directory, "local", "figures"));
			if (localFigsDir.Exists)
			{
				foreach (FileInfo fileInfo in localFigsDir.GetFiles("*.*"))
					this.AddFile(fileInfo.FullName, fileInfo.FullName);
			}
		}

	}
}
