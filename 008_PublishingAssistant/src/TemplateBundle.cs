using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using JetBrains.Annotations;
using Paratext.Base;
using Paratext.Data;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>Class to make it easier to handle template bundles</summary>
	public class TemplateBundle
	{
		/// <summary>The underlying file used by this class</summary>
		private readonly Unzip zipFile;
		/// <summary>List of all files in the zip file, in their expanded relative paths</summary>
		private List<string> filesInZip;
		/// <summary>List of file names (not relative zip paths) (only used when creating a zip file)</summary>
		private List<string> localFileNames;
		/// <summary>List of files names, with their relative paths inside the zip file as used by zip utilities</summary>
		private List<string> zipFileNames;
		/// <summary>Name (and Path) of the bundle file on disk</summary>
		private readonly string bundleFilename;

		/// <summary>Open an existing template bundle file for reading</summary>
		/// <param name="dbFileName">Full path and name of the template bundle</param>
		/// <param name="createNewZipFile">Indicates whether we are to create a new zip file, or open
		/// an existing one.</param>
		public TemplateBundle(string dbFileName, bool createNewZipFile)
		{
			if (!createNewZipFile)
			{
				// A bundle opened for reading is loaded at once. A bundle being created only
				// records its file name, so zipFile stays null and only WriteFilesToZip may be
				// used.
				zipFile = new Unzip();
				zipFile.Load(dbFileName, Encoding.UTF8);
			}
			else
			{
				bundleFilename = dbFileName;
			}
		}

		/// <summary>
		/// Makes the list of zip members from the chosen template bundle
		/// </summary>
		private List<ZipMember> GetFileList()
		{
			// Entries ending in a slash or backslash are folder entries and are skipped, since
			// they have no content to extract.
			return (from zipMember in zipFile.ListAll()
					where !(zipMember.FileName.EndsWith(@"/", StringComparison.Ordinal) || zipMember.FileName.EndsWith(@"\", StringComparison.Ordinal))
					select zipMember).ToList();
		}

		/// <summary>Extracts the zip entry and writes it to the given file</summary>
		private void ExtractAndWriteFile(ZipMember zipEntry, string fileSpec)
		{
			zipFile.Extract(zipEntry);
			Unzip.WriteMember(zipEntry, fileSpec);
		}

		/// <returns>True if the file exists in its extracted location and is the same size as
		/// the file in the zip file; false otherwise.</returns>
		private bool ExtractAndCompareFile(ZipMember zipEntry, string path)
		{
			zipFile.Extract(zipEntry);
			return Unzip.CompareMember(zipEntry, path);
		}

		/// <summary>
		/// Takes current template bundle and extracts files into project directory
		/// </summary>
		/// <returns>The file name of the Stylesheet in the template bundle; empty if there isnt one</returns>
		[MustUseReturnValue]
		public string ExtractFilesInTemplateBundle(Job job)
		{
			var fileListToWalk = GetFileList();

			string stylesheetName = "";
			if (fileListToWalk.Count == 0)
			{
				return stylesheetName;
			}
			foreach (ZipMember zipEntry in fileListToWalk)
			{
				string path = CalculateDestinationPath(zipEntry, job);
				// A null path means the entry would land outside its target folder, so it is
				// skipped without extracting.
				if (path == null)
					continue;
				ExtractAndWriteFile(zipEntry, path);
				// If the bundle holds more than one stylesheet, the last one extracted is the one
				// returned.
				if (path.EndsWith(@".isty", StringComparison.InvariantCultureIgnoreCase))
					stylesheetName = Path.GetFileName(path);
			}
			return stylesheetName;
		}

		/// <summary>Compares all of the files in the current template bundle with the files in the
		/// project folder that would be expanded from the template bundle and returns a list of
		/// the files that are different.</summary>
		[MustUseReturnValue]
		public string CompareFilesInTemplateBundle(Job job)
		{
			List<ZipMember> fileListToWalk = GetFileList();

			string retVal = "";
			if (fileListToWalk.Count == 0)
				return retVal;

			foreach (ZipMember zipEntry in fileListToWalk)
			{
				string path = CalculateDestinationPath(zipEntry, job);
				if (path == null)
					continue;
				if (!ExtractAndCompareFile(zipEntry, path))
					retVal += ", " + Path.GetFileName(path);
			}
			// Each name is added with a leading ", ", which is cut from the front. For "a.txt" and
			// "b.txt" this gives "a.txt, b.txt"; with no differences the result is empty.
			return retVal.Length < 2 ? retVal : retVal.Substring(2);
		}

		/// <summary>
		/// Calculates where a file from the template bundle is to be extracted to; null if the
		/// entry would end up outside of its destination folder
		/// </summary>
		private static string CalculateDestinationPath(ZipMember zipEntry, Job job)
		{
			// Entries under figures or job are matched with either separator, since bundles may
			// use forward slashes or backslashes.
			if (zipEntry.FileName.StartsWith("figures/", StringComparison.InvariantCultureIgnoreCase))
			{
				// Replace removes every "figures/" in the name, not only the leading one.
				var zipEntryName = zipEntry.FileName.Replace("figures/", "");
				return CombineWithinFolder(Path.Combine(job.ScrText.Directory, @"local\figures"), zipEntryName);
			}
			if (zipEntry.FileName.StartsWith(@"figures\", StringComparison.InvariantCultureIgnoreCase))
			{
				var zipEntryName = zipEntry.FileName.Replace(@"figures\", "");
				return CombineWithinFolder(Path.Combine(job.ScrText.Directory, @"local\figures"), zipEntryName);
			}
			if (zipEntry.FileName.StartsWith("job/", StringComparison.InvariantCultureIgnoreCase))
			{
				var zipEntryName = zipEntry.FileName.Replace("job/", "");
				return CombineWithinFolder(job.JobPath, zipEntryName);
			}
			if (zipEntry.FileName.StartsWith(@"job\", StringComparison.InvariantCultureIgnoreCase))
			{
				var zipEntryName = zipEntry.FileName.Replace(@"job\", "");
				return CombineWithinFolder(job.JobPath, zipEntryName);
			}
			// Everything else goes in the styles and templates folder
			var name = zipEntry.FileName;
			// Stylesheet files get a "tb_" prefix so they do not overwrite a stylesheet of the
			// same name already in the folder.
			if (name.Contains(@".isty"))
				name = "tb_" + zipEntry.FileName;
			return CombineWithinFolder(PAGlobal.StylesAndTemplatesFolder, name);
		}

		/// <summary>Combines the folder and the name; null if the result lies outside of the folder</summary>
		private static string CombineWithinFolder(string baseFolder, string relativeName)
		{
			// A null or empty base is resolved against the current directory.
			string fullBase = Path.GetFullPath(string.IsNullOrEmpty(baseFolder) ? "." : baseFolder);
			// The trailing separator keeps a sibling folder that shares the prefix from passing
			// the check (for example "figures2" against "figures").
			if (!fullBase.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal))
				fullBase += Path.DirectorySeparatorChar;
			string combined = Path.Combine(baseFolder ?? "", relativeName);
			// The full path is checked so that ".." or rooted names in the entry cannot escape the
			// base folder. The comparison ignores case, as Windows paths do.
			if (!Path.GetFullPath(combined).StartsWith(fullBase, StringComparison.OrdinalIgnoreCase))
				return null;
			return combined;
		}

		/// <summary>
		/// Creates the stylesheet zip file that contains:
		///  .isty, .tb_istypp and .tb_istypb (for a custom one)
		///  user settings files that start with "_tb"
		///  temp settings file
		///  images
		///  objectstylesmasterdoc.indd
		/// </summary>
		/// <param name="job">The job</param>
		/// <param name="newTemplateName">The new template name</param>
		public void WriteFilesToZip(Job job, string newTemplateName)
		{
			filesInZip = new List<string>();
			using (Zip myzip = new Zip())
			{
				myzip.Load(bundleFilename, Encoding.UTF8);
				localFileNames = new List<string>();
				zipFileNames = new List<string>();
				var f = Path.Combine(PAGlobal.StylesAndTemplatesFolder, newTemplateName + ".isty");
				if (File.Exists(f))
				{
					AddFiles(f);
					// Part files are added only when the main .isty exists.
					var files = FileUtils.GetFilesInFolder(PAGlobal.StylesAndTemplatesFolder, newTemplateName + "_*.istyp");
					foreach (FileInfo file in files)
						AddFiles(file.FullName);
				}
				var files2 = FileUtils.GetFilesInFolder(PAGlobal.StylesAndTemplatesFolder, newTemplateName + ".isty.jpg");
				foreach (FileInfo file in files2)
					AddFiles(file.FullName);

				// Gets the settings text files of the job, skipping logs, copies and temporary files
				List<FileInfo> files3 = FileUtils.GetFilesInFolder(job.JobPath, "*.txt");
				foreach (FileInfo file in files3)
				{
					if (!file.Name.EndsWith("log.txt", StringComparison.CurrentCultureIgnoreCase) &&
						!file.Name.EndsWith("copy.txt", StringComparison.CurrentCultureIgnoreCase) &&
						!file.Name.EndsWith("temp.txt", StringComparison.CurrentCultureIgnoreCase) &&
						!file.Name.StartsWith("temp_", StringComparison.CurrentCultureIgnoreCase))
					{
						AddFiles(file.FullName);
					}
				}

				// Add the category image files that are given with a full path
				if (SBUtilities.DeserializableFileExists(job.JobPath))
				{
					var defs = SBPageDefinition.InitializeFromFile(job.JobPath);
					// A colon marks an absolute Windows path such as "C:\...". Relative image
					// names are not bundled here.
					var q = from categoryDef in defs.CategoryDefs where categoryDef.ImageFileName.Contains(@":") select categoryDef;
					foreach (var c in q)
					{
						AddFiles(c.ImageFileName);
					}
				}

				if (File.Exists(Path.Combine(job.JobPath, @"objectstylesmasterdoc.indd")))
					AddFiles(Path.Combine(job.JobPath, @"objectstylesmasterdoc.indd"));

				// Both lists are filled in step, so each local file is stored under the zip name
				// at the same index.
				myzip.ZipAndRenameFiles(localFileNames, zipFileNames);
			}
		}

		/// <summary>
		/// Adds the files.
		/// </summary>
		/// <param name="fileSpec">File spec.</param>
		/// <param name="verifyFile">True to stop when a file does not exist</param>
		private void AddFiles(string fileSpec, bool verifyFile = true)
		{
			// Paratext apparently can't handle fully qualified file names...
			string path = FileUtils.GetFolderName(fileSpec);
			// The file name part may hold wildcards, so one call can add several files.
			string spec = FileUtils.GetFileName(fileSpec);
			List<FileInfo> files = FileUtils.GetFilesInFolder(path, spec);
			foreach (FileInfo file in files)
			{
				// The first missing file ends the whole call, and any files after it in the match
				// are not added either.
				if (verifyFile && !File.Exists(file.FullName))
					return;

				// filesInZip keeps any file from being added twice when several patterns match it.
				if (!filesInZip.Contains(file.FullName))
				{
					filesInZip.Add(file.FullName);
					localFileNames.Add(file.FullName);
					zipFileNames.Add(SetBaseFolder(file.FullName));
				}
			}
		}

		/// <summary>
		/// Returns the relative path for the file argumanet relative to the figures folder,
		/// the styles and templates folder or the settings folder
		/// </summary>
		/// <param name="fullname">The full file path and name</param>
		private static string SetBaseFolder(string fullname)
		{
			if (fullname.StartsWith(PAGlobal.SettingsFolder, StringComparison.InvariantCultureIgnoreCase))
			{
				if (fullname.Contains("\\figures"))
				{
					var s = fullname.Replace(PAGlobal.SettingsFolder.EnsureEndsWith(@"\"), "");
					// The path is kept from the "figures" folder down, so it lands under figures/
					// when extracted.
					s = s.Substring(s.IndexOf(@"\figures", StringComparison.CurrentCultureIgnoreCase) + 1);
					return s;
				}
				if (fullname.StartsWith(PAGlobal.StylesAndTemplatesFolder, StringComparison.InvariantCultureIgnoreCase))
				{
					return fullname.Replace(PAGlobal.StylesAndTemplatesFolder.EnsureEndsWith(@"\"), "");
				}
				// The project dependent files go in a job folder
				var t = fullname.Replace(PAGlobal.SettingsFolder.EnsureEndsWith(@"\"), "");
				// A file in a subfolder of the settings folder is stored as job\<name>. Only the
				// file name is kept; any deeper folders are dropped.
				if (t.IndexOf(@"\") != t.LastIndexOf(@"\"))
					return @"job" + t.Substring(t.LastIndexOf(@"\"));
				return t;

			}
			// Something went wrong, so send back the filename by itself.
			return fullname.Substring(fullname.LastIndexOf(@"\") + 1);
		}
	}
}
