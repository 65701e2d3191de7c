using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Ionic.Zip;
using Ionic.Zlib;
using PtxUtils;
using PtxUtils.Progress;
using System.Threading;
using Paratext.Data;

namespace Paratext.Base
{
	public class Zip : ZipBase
	{
		/// <summary>
		/// Stored with forward slashes and no drive root, so they compare directly against
		/// converted file paths.
		/// </summary>
		private readonly List<string> pathToIgnore = new List<string>();
		private readonly List<string> filesToBeZipped = new List<string>();
		private string zipLibComment = "";

		/// <summary>
		/// Add a list of files to be zipped to the Zip object.
		/// You can later call Zip.Zip() to fill and save the zip.
		/// </summary>
		/// <param name="files">a list of files to zip</param>
		public void AddFilesToBeZipped(List<string> files)
		{
			filesToBeZipped.AddRange(files);
		}

		/// <summary>
		/// choose the amount of compression.
		/// set on if you wish to compress the file to the max.
		/// </summary>
		/// <param name="on">true=compress; false=store</param>
		public void SetCompression(bool on)
		{
			// Needs Load to have run first, since zip is only created there.
			zip.CompressionLevel = on ? CompressionLevel.Default : CompressionLevel.None;
		}

		/// <summary>
		/// Ignore a path when storing the contained files in the zip file.
		/// This allows you to create a zip with a certain folder structure rather than
		/// just the filename.
		/// </summary>
		/// <param name="path">the path to ignore</param>
		public void AddPathToIgnore(string path)
		{
			path = ConvertFSPathToInternalZipPath(path);
			// Duplicates are dropped after conversion, so paths differing only in root or
			// separator count as one.
			if (pathToIgnore.Contains(path)) return;
			pathToIgnore.Add(path);
		}

		private static string ConvertFSPathToInternalZipPath(string path)
		{
			var root = System.IO.Path.GetPathRoot(path);
			// Dropping the root keeps stored names relative; for example C:\a\b.txt becomes
			// a/b.txt.
			path = path.Substring(root.Length);
			return path.Replace(System.IO.Path.DirectorySeparatorChar, '/'); // Zip internal file representation uses forward slash
		}

		/// <summary>
		/// Zip all files which were added.
		/// </summary>
		public void ZipFiles()
		{
			ZipFiles(new List<string>(), new List<string>());
		}

		/// <summary>
		/// Zip all files which were added but not in the excluded ones.
		/// </summary>
		/// <param name="filesToExclude">files which should not be added</param>
		/// <param name="foldersToExclude">folders whose contents should not be added</param>
		/// <returns>the number of processed files (not: the number of added files)</returns>
		public int ZipFiles(List<string> filesToExclude, List<string> foldersToExclude)
		{
			List<string> localFilenames = new List<string>();
			List<string> zipFilenames = new List<string>();

			// Missing files are skipped silently, and the folder test matches only a file's direct
			// folder, not its ancestors.
			foreach (string filename in filesToBeZipped)
				if (File.Exists(filename) &&
				    !filesToExclude.Contains(filename) &&
				    !foldersToExclude.Contains(FileUtils.GetFolderName(filename)))
				{
					localFilenames.Add(filename);

					var internalPathToIgnore = ConvertFSPathToInternalZipPath(filename);

					// find longest matching path in pathToIgnore -- with this implementation,
					// it makes no difference which file has what case
					int substitutionLength = 0;
					// The longest matching prefix wins; with a/ and a/b/ ignored, a/b/c.txt is
					// stored as c.txt.
					foreach (var path in pathToIgnore)
					{
						if (internalPathToIgnore.StartsWith(path, StringComparison.OrdinalIgnoreCase) &&
							path.Length > substitutionLength)
						{
							substitutionLength = path.Length;
						}
					}
					// A prefix without a trailing slash can leave a leading slash or cut through a
					// folder name.
					zipFilenames.Add(internalPathToIgnore.Substring(substitutionLength));
				}

			return ZipAndRenameFiles(localFilenames, zipFilenames);
		}


		public int ZipAndRenameFiles(List<string> localFilenames, List<string> zipFilenames)
		{
			int numberOfProcessedFiles = 0;
			int numberOfFilesForProcessing = localFilenames.Count;
			// The two lists are paired by index; a length mismatch only raises an assert and then
			// fails on indexing.
			System.Diagnostics.Trace.Assert(numberOfFilesForProcessing == zipFilenames.Count,
				"LocalFilenames and ZipFilenames must have the same number of elements.");

			if (Progress.Mgr.Cancelled)
				return 0;

			// Progress runs 0-50 while adding entries and 50-100 while writing them.
			using (var progress = Progress.Mgr.StartTask(0, 100, null))
			{
				// First pass: build list of files zipped and save them as a zip file
				for (int j = 0; j < numberOfFilesForProcessing; j++)
				{
					try
					{
						ZipEntry entry = zip.AddFile(localFilenames[j]);
						entry.FileName = zipFilenames[j];
						entry.Comment = zipLibComment;
						// Multiply before dividing so integer math does not round to zero; 3 of 4
						// files gives 300/4/2 = 37.
						progress.Value = ++numberOfProcessedFiles * 100 / numberOfFilesForProcessing / 2;
					}
					catch (Exception ex)
					{
						ErrorUtils.LogException(ex);
						ErrorUtils.LogParameters(
							"localFilenames[j]", localFilenames[j],
							"zipFilenames[j]", zipFilenames[j]
							);
						// Rethrown after logging, leaving earlier entries in the archive; the
						// caller still has to release it.
						throw;
					}
				}

				// Reset so the save phase counts written entries from zero.
				numberOfProcessedFiles = 0;
				EventHandler<SaveProgressEventArgs> handler = (s, e) =>
				{
					if (PADeveloper.IsBev)
					{
						Thread.Sleep(10);
					}
					// Only the after-entry event advances progress, one step per file written.
					if (e.EventType == ZipProgressEventType.Saving_AfterWriteEntry) // after each entry is written
						progress.Value = 50 + ++numberOfProcessedFiles * 100 / numberOfFilesForProcessing / 2;
				};
				zip.SaveProgress += handler;
				// Second pass: save zip file on disk
				zip.Save(m_zipFileName);
				// Not reached if Save throws, so the handler stays attached to this archive.
				zip.SaveProgress -= handler;

				// The count given in, not how many were written.
				return numberOfFilesForProcessing;
			}
		}

		public string ZipLibComment
		{
			set { zipLibComment = value; }
		}

		/// <summary>
		/// Create a zip archive with a random file name so the archive can be zipped and emailed.
		/// </summary>
		/// <param name="files">The collection of files to be compressed.</param>
		/// <param name="pathToIgnore">The path to strip out of the file names on compression.</param>
		/// <returns>The full path and file name for the zipped file.</returns>
		public static String MakeRandomlyNamedZipArchive(List<string> files, string pathToIgnore)
		{
			var tempZipFilePath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName() + ".zip");
			Zip zipper = new Zip();
			try
			{
				zipper.Load(tempZipFilePath);
				// Ensures the ignored prefix ends at a folder boundary, so stored names do not
				// start with a slash.
				if (!pathToIgnore.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal))
					pathToIgnore += System.IO.Path.DirectorySeparatorChar;

				zipper.AddPathToIgnore(pathToIgnore);
				zipper.AddFilesToBeZipped(files);
				zipper.ZipFiles();
			}
			finally
			{
				// Runs even on failure; the file path is still returned only when no exception
				// escapes.
				zipper.releaseZip();
			}
			return tempZipFilePath;
		}

		/// <summary>
		/// Zip the files in folder being zipped. Will zip directory only, or also any child directories as well.
		/// </summary>
		public static void ZipFolder(string directoryToZip, string outputZipName, bool recursive = false)
		{
			List<string> filesToZip =
				FileUtils.GetFilesInFolder(directoryToZip, "*.*", recursive).Select(x => x.FullName).ToList();
			Zip z = new Zip();
			try
			{
				z.Load(outputZipName);
				z.AddFilesToBeZipped(filesToZip);
				// Since we're passing in a folder, make sure we ignore the parent folder so the .zip can be unzipped
				// into a folder with the correct name.
				z.AddPathToIgnore(directoryToZip);
				z.ZipFiles();
			}
			finally
			{
				z.releaseZip();
			}
		}
	}
}
