/*
 * Splits an absolute path into the pieces of a project's job layout: settings root, projects
 * directory, project subdirectory, jobs folder ("PA7", or "InDesign" for old jobs), job name,
 * subdirectory within the job, file name and extension. The constructor removes one
 * separator-delimited segment at a time and returns at the first segment that does not fit, so
 * every piece after that point stays null. The derived properties combine the pieces that were
 * set. The Validate methods throw InvalidPADataException according to which pieces were found.
 */
using Paratext.Data;
using System;
using System.IO;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	public class PathPieces
	{
		/// <summary>
		/// When the first segment under the root has this name, it is kept as a prefix of
		/// ProjectSubdirectory, so "_projectsById\abc" becomes the project subdirectory.
		/// </summary>
		public const string PROJECTS_BY_ID = "_projectsById";
		// The system's folder separator (\ on Windows, / under Mono on Linux), which the paths taken apart here hold
		private static readonly string Separator = Path.DirectorySeparatorChar.ToString();

		/// <summary>
		/// Shared by all instances. When it is non-null it replaces
		/// ScrTextCollection.SettingsDirectory as the root that paths are matched against.
		/// </summary>
		protected static string paratextSettingsDirectory;
		/// <summary>
		/// The trailing separator is removed so that the "root + Separator" prefix test and the
		/// "Length + 1" offsets below work whether or not the configured folder ends with one.
		/// </summary>
		private static string ParatextSettingsDirectoryWithoutSlash
		{
			get
			{
				return (paratextSettingsDirectory != null) ? paratextSettingsDirectory.EnsureNotEndsWith(Separator) : ScrTextCollection.SettingsDirectory.EnsureNotEndsWith(Separator);
			}
		}
		/// <summary>
		/// Fields left null or false mean that parsing stopped before reaching that piece.
		/// </summary>
		public string Settings;
		public string ProjectsDirectory;
		public string ProjectSubdirectory;
		public string Jobs;
		public string JobName;
		public string SubdirectoryWithinJob;
		public string Name;
		public string Extension;
		public bool Paratext7;
		public bool PA6;
		/// <summary>
		/// Kept only for the error messages in the Validate methods; it is stored even when the
		/// path is null.
		/// </summary>
		private string originalPath;

		/// <summary>
		/// Decompose a path to the pieces we are interested in, based on the directory structure of a PA Book. We support
		/// two versions of the structure: the current structure (PA7), and an old structure (PA6) which is supported so that
		/// we can offer to clean it up.
		/// </summary>
		public PathPieces(string path, bool allowOldJobs = false)
		{
			originalPath = path;
			if (path == null)
				return;

			int start;
			var p7SettingsFolder = PAGlobal.P7SettingsFolder.EnsureNotEndsWith(Separator);
			// The Paratext 7 settings folder is only taken into account when old jobs are allowed (and it
			// is set: an empty one with the separator would be the root of every path under Mono).
			if (allowOldJobs && p7SettingsFolder.Length > 0 && path.StartsWith(p7SettingsFolder + Separator, StringComparison.OrdinalIgnoreCase))
			{
				Paratext7 = true;
				// start indexes the first character after the root and its separator.
				start = p7SettingsFolder.Length + 1;
				Settings = p7SettingsFolder;
			}
			else if (allowOldJobs && path.Equals(p7SettingsFolder, System.StringComparison.OrdinalIgnoreCase))
			{
				// Only if the string exactly equals the settings directory...
				Paratext7 = true;
				Settings = p7SettingsFolder;
				return;
			}
			else if (path.StartsWith(ParatextSettingsDirectoryWithoutSlash + Separator, StringComparison.OrdinalIgnoreCase))
			{
				// Example: a root of "C:\Proj" (length 7) gives start 8, the first character of
				// the project segment.
				start = ParatextSettingsDirectoryWithoutSlash.Length + 1;
				Settings = ParatextSettingsDirectoryWithoutSlash;
			}
			else
			{
				if (path.Equals(ParatextSettingsDirectoryWithoutSlash, System.StringComparison.OrdinalIgnoreCase))
				{
					// Only if the string exactly equals the settings directory...
					Settings = ParatextSettingsDirectoryWithoutSlash;
					return;
				}

				// Path.GetTempPath ends with a separator, so start lands on the segment after it
				// and the temp folder serves as the projects directory. Settings is still filled
				// in so that validation treats the path as being under the root.
				if (path.StartsWith(Path.Combine(Path.GetTempPath(), "Dummy"), StringComparison.Ordinal))
				{
					// Unit testing...
					start = Path.GetTempPath().Length;
					Settings = ParatextSettingsDirectoryWithoutSlash;
				}
				else
				{
					return;
				}
			}

			// This is the root without its trailing separator; in the two settings-folder branches
			// it equals Settings.
			ProjectsDirectory = path.Substring(0, start - 1);

			// i holds the part of the path not yet parsed; each step below cuts its leading
			// segment from it.
			var i = path.Substring(start);
			string projectsByIdPrefix = "";
			if (i.StartsWith(PROJECTS_BY_ID + Separator, StringComparison.Ordinal))
			{
				projectsByIdPrefix = i.Substring(0, PROJECTS_BY_ID.Length + 1);
				i = i.Substring(PROJECTS_BY_ID.Length + 1);
			}

			// A single remaining segment can only be a project folder. It is kept only if that
			// folder exists on disk, and Jobs stays null in every case.
			if (!i.Contains(Separator))
			{
				if (i.Length > 0)
				{
					ProjectSubdirectory = projectsByIdPrefix + i;
					if (!Directory.Exists(Path.Combine(ProjectsDirectory, ProjectSubdirectory)))
					{
						ProjectSubdirectory = null;
					}
				}
				return;
			}

			// Trace for "root\ABC\PA7\MyJob\Book.indb": ProjectSubdirectory "ABC", Jobs "PA7",
			// JobName "MyJob", SubdirectoryWithinJob "", Name "Book.indb", Extension "indb".
			start = i.IndexOf(Separator, StringComparison.Ordinal);
			ProjectSubdirectory = projectsByIdPrefix + i.Substring(0, start);

			i = i.Substring(start + 1);
			// The "InDesign" jobs folder is recognised only when old jobs are allowed, and it
			// marks the path as PA6.
			if (allowOldJobs && i.StartsWith("InDesign" + Separator, StringComparison.OrdinalIgnoreCase))
			{
				PA6 = true;
				start = "InDesign".Length + 1;
				Jobs = i.Substring(0, start - 1);
				i = i.Substring(start);
			}
			else
			{
				if (allowOldJobs && i.Equals("InDesign", System.StringComparison.OrdinalIgnoreCase))
				{
					// Only if the string exactly equals the job directory...
					PA6 = true;
					Jobs = i;
					return;
				}

				// Any jobs folder other than PA7 (or InDesign above) stops parsing, so JobName
				// stays null and validation reports the wrong folder.
				if (i.StartsWith("PA7" + Separator, System.StringComparison.OrdinalIgnoreCase))
				{
					start = "PA7".Length + 1;
					Jobs = i.Substring(0, start - 1);
					i = i.Substring(start);
				}
				else
				{
					if (i.Equals("PA7", System.StringComparison.OrdinalIgnoreCase))
					{
						// Only if the string exactly equals the job directory...
						Jobs = i;
						return;
					}
					return;
				}
			}

			// A path that ends at the job folder sets JobName but leaves Name and
			// SubdirectoryWithinJob null.
			if (!i.Contains(Separator))
			{
				if (i.Length > 0)
					JobName = i;
				return;
			}

			start = i.IndexOf(Separator, StringComparison.Ordinal);
			JobName = i.Substring(0, start);

			i = i.Substring(start + 1);
			// A trailing separator after the job name leaves Name null.
			if (i == string.Empty)
				return;

			// Everything between the job folder and the last segment becomes
			// SubdirectoryWithinJob. For example, "Import\Sub\a.txt" gives "Import\Sub" and the
			// name "a.txt".
			if (i.Contains(Separator))
			{
				start = i.LastIndexOf(Separator, StringComparison.Ordinal);
				SubdirectoryWithinJob = i.Substring(0, start);
				i = i.Substring(start + 1);
			}
			else
			{
				// An empty string rather than null marks a file that sits directly in the job
				// folder. The Validate methods accept only null or empty here.
				SubdirectoryWithinJob = @"";
			}

			Name = i;

			// Only the text after the last dot is used, so "a.b.idml" gives "idml". A name with no
			// dot gives "".
			if (i.Contains("."))
			{
				start = i.LastIndexOf(".", StringComparison.Ordinal);
				Extension = i.Substring(start + 1);
			}
			else
			{
				Extension = @"";
			}
		}

		public string JobDirectory
		{
			// Path.Combine throws on a null argument, so this needs all four pieces to have been
			// parsed.
			get { return Path.Combine(ProjectsDirectory, ProjectSubdirectory, Jobs, JobName); }
		}

		public string BookPath
		{
			get { return PathUtilities.GetBookFilePath(ProjectDirectory, JobName); }
		}

		public string ProjectDirectory
		{
			get { return Path.Combine(ProjectsDirectory, ProjectSubdirectory); }
		}

		public static void ValidateBookLocation(string path)
		{
			// Old jobs are allowed while parsing so that a PA6 book is identified and reported as
			// such, instead of failing the folder checks.
			var pathPieces = new PathPieces(path, true);
			pathPieces.ValidateBookLocation();
		}

		public string NameWithoutExtension
		{
			// Cuts at the last dot, so "Book.indb" becomes "Book". It is null when no file name
			// was parsed.
			get { return Name?.Substring(0, Name.LastIndexOf(".", StringComparison.Ordinal)); }
		}

		public string ImportBasePath
		{
			// Example: "<JobDirectory>\Import\Book" for the file "Book.indb".
			get { return Path.Combine(JobDirectory, "Import", NameWithoutExtension); }
		}

		public ScrText Project
		{
			get
			{
				if (ProjectSubdirectory == null)
					return null;

				var directory = ProjectDirectory;
				// Scans every known project and compares directories case-insensitively. It
				// returns null when none matches.
				foreach (var project in ScrTextCollection.ScrTexts(IncludeProjects.Everything))
				{
					if (project.Directory.Equals(directory, StringComparison.OrdinalIgnoreCase))
						return project;
				}
				return null;
			}
		}

		/// <summary>
		/// The checks run in this order: PA6 first, then whether the path is under the root, then
		/// whether it is directly in a job folder. A path that ends at the job folder itself also
		/// passes.
		/// </summary>
		public void ValidateBookLocation()
		{
			if (PA6)
			{
				var msg = $"The open InDesign book (\"{originalPath}\") is a Publishing Assistant 6.x book. You should migrate it to Publishing Assistant 7.";
				var msgLoc = string.Format(Localizer.Str("The open InDesign book (\"{0}\") is a Publishing Assistant 6.x book. You should migrate it to Publishing Assistant 7."), originalPath);
				throw new InvalidPADataException(msg, msgLoc);
			}
			if (string.IsNullOrEmpty(Settings))
			{
				var msg = $"The open InDesign book (\"{originalPath}\") is not in your Paratext Projects folder (\"{ScrTextCollection.SettingsDirectory}\").";
				var msgLoc = string.Format(Localizer.Str("The open InDesign book (\"{0}\") is not in your Paratext Projects folder (\"{1}\")."), originalPath, ScrTextCollection.SettingsDirectory);
				throw new InvalidPADataException(msg, msgLoc);
			}
			if (string.IsNullOrEmpty(JobName) || !string.IsNullOrEmpty(SubdirectoryWithinJob))
			{
				var msg = $"The open InDesign book (\"{originalPath}\") is not in the correct folder. It should be in \"{ScrTextCollection.SettingsDirectory}<Project>\\PA7\\<Job>\".";
				var msgLoc = string.Format(Localizer.Str("The open InDesign book (\"{0}\") is not in the correct folder. It should be in \"{1}<Project>\\PA7\\<Job>\"."), originalPath, ScrTextCollection.SettingsDirectory);
				throw new InvalidPADataException(msg, msgLoc);
			}
		}

		/// <summary>
		/// Applies the same three checks as ValidateBookLocation, with messages that refer to a
		/// document.
		/// </summary>
		public void ValidateDocumentLocation()
		{
			if (PA6)
			{
				var msg = $"The open InDesign document (\"{originalPath}\") is a Publishing Assistant 6.x document. You should migrate it to Publishing Assistant 7.";
				var msgLoc = string.Format(Localizer.Str("The open InDesign document (\"{0}\") is a Publishing Assistant 6.x document. You should migrate it to Publishing Assistant 7."), originalPath);
				throw new InvalidPADataException(msg, msgLoc);
			}
			if (string.IsNullOrEmpty(Settings))
			{
				var msg = $"The open InDesign document (\"{originalPath}\") is not in your Paratext Projects folder (\"{ScrTextCollection.SettingsDirectory}\").";
				var msgLoc = string.Format(Localizer.Str("The open InDesign document (\"{0}\") is not in your Paratext Projects folder (\"{1}\")."), originalPath, ScrTextCollection.SettingsDirectory);
				throw new InvalidPADataException(msg, msgLoc);
			}
			if (string.IsNullOrEmpty(JobName) || !string.IsNullOrEmpty(SubdirectoryWithinJob))
			{
				var msg = $"The open InDesign document (\"{originalPath}\") is not in the correct folder. It should be in \"{ScrTextCollection.SettingsDirectory}<Project>\\PA7\\<Job>\".";
				var msgLoc = string.Format(Localizer.Str("The open InDesign document (\"{0}\") is not in the correct folder. It should be in \"{1}<Project>\\PA7\\<Job>\"."), originalPath, ScrTextCollection.SettingsDirectory);
				throw new InvalidPADataException(msg, msgLoc);
			}
		}

	}
}
