/*
 * Packs a job's template files into a zip bundle and unpacks such bundles back into the template,
 * job and figures folders. A bundle is opened in one of two modes: with an existing zip for
 * extraction and comparison, or with only a target filename for writing. Writing builds two
 * parallel lists, local paths and in-zip names, and then zips them in one call. In-zip names
 * follow a layout that CalculateDestinationPath maps back to folders on extraction: "figures\…",
 * "job\…" and template files at the styles folder root.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

using Paratext.Base;
using Paratext.Data;

using PtxUtils;

using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant

	{
	public class TemplateBundle
		{
		#region member variables

		/// <summary>
		/// Loaded only when an existing bundle is opened; the extract and compare methods need that
		/// mode.
		/// </summary>
		private readonly Unzip zipFile;

		/// <summary>
		/// Filled by AddFile so that a file found twice is zipped once.
		/// </summary>
		private List<string> pathsAlreadyInZip;
		/// <summary>
		/// localPaths and zipPaths stay index-aligned: entry n of each describes the same file.
		/// </summary>
		private List<string> localPaths;
		private List<string> zipPaths;
		/// <summary>
		/// Set only when no existing bundle is opened; WriteFilesToZip needs that mode.
		/// </summary>
		private readonly string bundleFilename;

		#endregion

		public TemplateBundle(string bundlePath, bool openExistingBundle)
			{

			if (openExistingBundle)
				{
				zipFile = new Unzip();
				zipFile.Load(bundlePath, Encoding.UTF8);
				}
			else
				{
				this.bundleFilename = bundlePath;
				}
			}

		private List<ZipMember> GetFileList()
			{
			// Entries whose names end in a slash or backslash are folder entries and are dropped,
			// so only files are extracted or compared.
			return zipFile.ListAll().Where(zipMember => !(zipMember.FileName.EndsWith("/", StringComparison.Ordinal)
														|| zipMember.FileName.EndsWith("\\", StringComparison.Ordinal))).ToList();
			}

		private void ExtractAndWriteFile(ZipMember zipEntry, string fileSpec)
			{
			zipFile.Extract(zipEntry);
			Unzip.WriteMember(zipEntry, fileSpec);
			}

		private bool ExtractAndCompareFile(ZipMember zipEntry, string path)
			{
			zipFile.Extract(zipEntry);

			return Unzip.CompareMember(zipEntry, path);
			}

		public string ExtractFilesInTemplateBundle(Job job)
			{
			List<ZipMember> fileList = GetFileList();
			string mainStyleSheetName = "";

			foreach (ZipMember zipEntry in fileList)
				{
				var destinationPath = CalculateDestinationPath(zipEntry, job);

				ExtractAndWriteFile(zipEntry, destinationPath);

				// The name comes from the destination path, so it carries the "tb_" prefix. If
				// several .isty entries exist, the last one wins; with none, "" is returned.
				if (destinationPath.EndsWith(".isty", StringComparison.InvariantCultureIgnoreCase))
					mainStyleSheetName = Path.GetFileName(destinationPath);
				}

			return mainStyleSheetName;
			}

		public string ExtractStylesheetsFromTemplateBundle(Job job)
			{
			List<ZipMember> fileList = GetFileList();
			string mainStyleSheetName = "";

			// The destination is computed for every entry, so an entry outside its folder throws
			// even if its type would not be written.
			foreach (ZipMember zipEntry in fileList)
				{
				var destinationPath = CalculateDestinationPath(zipEntry, job);

				if (destinationPath.EndsWith(".isty", StringComparison.InvariantCultureIgnoreCase))
					{
					ExtractAndWriteFile(zipEntry, destinationPath);
					mainStyleSheetName = Path.GetFileName(destinationPath);
					}
				else if (destinationPath.EndsWith(".istyp", StringComparison.InvariantCultureIgnoreCase))
					ExtractAndWriteFile(zipEntry, destinationPath);
				else if (destinationPath.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase)
						|| destinationPath.EndsWith(".jpeg", StringComparison.InvariantCultureIgnoreCase))
					ExtractAndWriteFile(zipEntry, destinationPath);
				}

			return mainStyleSheetName;
			}

		public string CompareFilesInTemplateBundle(Job job)
			{
			List<ZipMember> fileList = GetFileList();
			string differentFiles = "";

			foreach (ZipMember zipEntry in fileList)
				{
				var destinationPath = CalculateDestinationPath(zipEntry, job);
				// Entries are extracted to memory and compared with the file already at the
				// destination.
				if (!ExtractAndCompareFile(zipEntry, destinationPath))
					differentFiles += ", " + Path.GetFileName(destinationPath);
				}

			// Each mismatch adds ", name", and the first two characters are cut. For example ",
			// a.txt, b.isty" becomes "a.txt, b.isty". With no mismatches the result is "".
			return differentFiles.Length >= 2 ? differentFiles.Substring(2) : differentFiles;
			}

		private static string CalculateDestinationPath(ZipMember zipEntry, Job job)
			{
			// Separators are normalised and the first segment is stripped. For example,
			// "job/ptx.txt" becomes "ptx.txt" in the job folder. "styles/Foo.isty" becomes
			// "tb_Foo.isty" in the styles folder. A name with no separator keeps its whole name.
			string entryPath = zipEntry.FileName.Replace("/", "\\");
			string relativePath = entryPath;
			int separatorIndex = entryPath.IndexOf("\\", StringComparison.Ordinal);
			if (separatorIndex >= 0)
				relativePath = entryPath.Substring(separatorIndex + 1);

			if (entryPath.StartsWith("figures\\", StringComparison.InvariantCultureIgnoreCase))
				return CombineWithinFolder(Path.Combine(job.ScrText.Directory, "local", "figures"), relativePath);

			if (entryPath.StartsWith("job\\", StringComparison.InvariantCultureIgnoreCase))
				return CombineWithinFolder(job.JobDirectory, relativePath);

			if (relativePath.EndsWith(".isty", StringComparison.InvariantCultureIgnoreCase)
				|| relativePath.EndsWith(".istyp", StringComparison.InvariantCultureIgnoreCase))
				relativePath = "tb_" + relativePath;

			return CombineWithinFolder(PathUtilities.StylesAndTemplatesDirectory, relativePath);
			}

		private static string CombineWithinFolder(string baseDirectory, string relativePath)
			{
			// Both paths are fully resolved before the prefix test, so ".." segments are counted.
			// The trailing separator stops a sibling folder such as "figures2" from matching
			// "figures". The unresolved combined path is what is returned.
			string combined = Path.Combine(baseDirectory ?? "", relativePath);
			string fullBase = Path.GetFullPath(string.IsNullOrEmpty(baseDirectory) ? "." : baseDirectory)
				.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
			string fullPath = Path.GetFullPath(combined);
			if (!fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase))
				throw new InvalidDataException("Template bundle entry lies outside its destination folder: " + relativePath);
			return combined;
			}

		public void WriteFilesToZip(Job job, string newTemplateName)
			{
			// These lists must be fresh before any AddFile call, since AddFile appends to all
			// three.
			pathsAlreadyInZip = new List<string>();

			using (Zip zipFile = new Zip())
				{
				zipFile.Load(bundleFilename, Encoding.UTF8);

				localPaths = new List<string>();
				zipPaths = new List<string>();

				if (File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, newTemplateName + ".isty")))
					{
					AddFile(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, newTemplateName + ".isty"));
					foreach (var file in FileUtils.GetFilesInFolder(PathUtilities.StylesAndTemplatesDirectory, newTemplateName + "_*.istyp"))
						AddFile(file.FullName);
					}
				// The template preview image is added even when the .isty itself does not exist.
				foreach (var file in FileUtils.GetFilesInFolder(PathUtilities.StylesAndTemplatesDirectory, newTemplateName + ".isty.jpg"))
					AddFile(file.FullName);
				foreach (var file in FileUtils.GetFilesInFolder(job.JobDirectory, "*.txt"))
					{
					// Job .txt files are kept unless their names end in log.txt, copy.txt or
					// temp.txt, or start with temp_.
					if (!file.Name.EndsWith("log.txt", StringComparison.OrdinalIgnoreCase)
						&& !file.Name.EndsWith("copy.txt", StringComparison.OrdinalIgnoreCase)
						&& !file.Name.EndsWith("temp.txt", StringComparison.OrdinalIgnoreCase)
						&& !file.Name.StartsWith("temp_", StringComparison.OrdinalIgnoreCase))
						{
						AddFile(file.FullName);
						}
					}

				if (SBUtilities.DeserializableFileExists(job.JobDirectory))
					{
					AddFile(PathUtilities.GetStudyBibleLayoutFilePath(job.JobDirectory));

					SBPageDefinition sbPageDefinition = SBPageDefinition.InitializeFromFile(job.JobDirectory);
					// Only category image names containing a colon are added. Names that do not
					// exist on disk are then dropped by AddFile.
					var categoriesWithImages = sbPageDefinition.CategoryDefs.Where(categoryDef => categoryDef.ImageFileName.Contains(@":"));

					foreach (var categoryDef in categoriesWithImages)
						AddFile(categoryDef.ImageFileName);
					}

				if (File.Exists(PathUtilities.GetObjectStylesPath(job.JobDirectory)))
					AddFile(PathUtilities.GetObjectStylesPath(job.JobDirectory));

				zipFile.ZipAndRenameFiles(localPaths, zipPaths);
				}
			}

		private void AddFile(string path)
			{
			// Missing files are traced and skipped rather than thrown, so the bundle is still
			// written without them.
			if (!File.Exists(path))
				{
				ErrorUtils.FirstTimeTraceFail("Yep, it's needed.");
				return;
				}
			if (!pathsAlreadyInZip.Contains(path))
				{
				pathsAlreadyInZip.Add(path);
				localPaths.Add(path);
				zipPaths.Add(SetBaseFolder(path));
				}
			}

		private static string SetBaseFolder(string fullname)
			{
			string separator = Path.DirectorySeparatorChar.ToString();
			// Under the settings folder, figures keep their path from "figures" on. Template files
			// become relative to the styles folder. Anything else becomes relative to the settings
			// folder. If that still has two or more separators, it is collapsed to "job\" plus the
			// file name. For example, "Jobs\MyJob\a.txt" becomes "job\a.txt".
			if (fullname.StartsWith(PAGlobal.SettingsDirectory, StringComparison.InvariantCultureIgnoreCase))
				{
				string tembase;
				if(fullname.Contains(separator + "figures"))
					{
					tembase = fullname.Replace(StringUtilities.EnsureEndsWith(PAGlobal.SettingsDirectory, separator), "");
					tembase = tembase.Substring(tembase.IndexOf(separator + "figures", StringComparison.OrdinalIgnoreCase) + 1);
					return tembase;
					}
				if(fullname.StartsWith(PathUtilities.StylesAndTemplatesDirectory, StringComparison.InvariantCultureIgnoreCase))
					return fullname.Replace(StringUtilities.EnsureEndsWith(PathUtilities.StylesAndTemplatesDirectory, separator), "");

				tembase = fullname.Replace(StringUtilities.EnsureEndsWith(PAGlobal.SettingsDirectory, separator), "");

				if (tembase.IndexOf(separator, StringComparison.Ordinal) != tembase.LastIndexOf(separator, StringComparison.Ordinal))
					return "job" + tembase.Substring(tembase.LastIndexOf(separator, StringComparison.Ordinal));

				return tembase;
				}

			// Outside the settings folder only the file name is kept, with its leading separator,
			// for example "\pic.jpg".
			return fullname.Substring(fullname.LastIndexOf(separator, StringComparison.Ordinal));
			}
		}
	}
