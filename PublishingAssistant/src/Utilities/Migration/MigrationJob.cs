using System;
using System.IO;
using System.Linq;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// A job folder of any program version, as the migration and copy of jobs read it: a PA7
	/// job (PA7 folder of a project), an older one (InDesign folder, JobSpecs5.ini) or a PA2 job
	/// (its specs in the import INI files).
	/// </summary>
	public class MigrationJob
	{
		private readonly IniFile jobSpecs;

		public MigrationJob(string jobDirectory)
		{
			JobDirectory = jobDirectory.TrimEnd('\\', '/');
			JobName = Path.GetFileName(JobDirectory);
			var parent = Path.GetDirectoryName(JobDirectory);
			var parentName = Path.GetFileName(parent);
			ProjectDirectory = parentName.Equals(PathUtilities.PA_JOBS_SUBDIRECTORY, StringComparison.OrdinalIgnoreCase) ||
				parentName.Equals(PathUtilities.PA6_JOBS_SUBDIRECTORY, StringComparison.OrdinalIgnoreCase)
				? Path.GetDirectoryName(parent)
				: parent;
			var specsPath = new[] { PathUtilities.PA5_JOB_SPECS_INI_FILE, PathUtilities.JOB_SPECS_INI_FILE }
				.Select(name => Path.Combine(JobDirectory, name)).FirstOrDefault(File.Exists);
			JobSpecsPath = specsPath ?? Path.Combine(JobDirectory, PathUtilities.JOB_SPECS_INI_FILE);
			if (specsPath != null)
			{
				jobSpecs = new IniFile(specsPath);
				jobSpecs.Load();
			}
			JobCreatedVersion = DetectVersion();
		}

		public MigrationJob(Job job) : this(job.JobDirectory)
		{
		}

		public string JobDirectory { get; }
		public string JobName { get; }
		public string ProjectDirectory { get; }
		public string ProjectName => Path.GetFileName(ProjectDirectory);
		public string JobSpecsPath { get; }
		public string BookPath => Path.Combine(JobDirectory, JobName + ".indb");
		public string ImportDirectory => PathUtilities.GetImportDirectory(JobDirectory);
		/// <summary>The settings file of the job's project (PA2 jobs kept some specs there).</summary>
		public string ParatextSettingsPath => Path.Combine(ProjectDirectory, "Settings.xml");
		public JobCreatedTypes JobCreatedVersion { get; }
		public bool IsValid => JobCreatedVersion != JobCreatedTypes.Unknown;
		public bool IsDiglot => Spec("ppDiglot").Equals("Yes", StringComparison.OrdinalIgnoreCase);
		public bool IsStudyBible => Spec("ppJobType").StartsWith("CustomLayout", StringComparison.Ordinal);
		public bool IsCustomLayoutExtended => Spec("ppJobType") == nameof(JobTypes.CustomLayoutExtended);
		public string SecondaryProjectName => Spec("ppDiglotSecondaryProject");

		public override string ToString() => JobName;

		private string Spec(string key) => jobSpecs?.Read("TypesettingSpecs", key) ?? "";

		/// <summary>
		/// The version that made the job, from the data version in its specs ("7.x" is PA7); a job
		/// folder without specs whose import folder holds INI files is a PA2 job.
		/// </summary>
		private JobCreatedTypes DetectVersion()
		{
			if (jobSpecs == null)
				return Directory.Exists(ImportDirectory) && Directory.GetFiles(ImportDirectory, "*.ini").Any()
					? JobCreatedTypes.PA2
					: JobCreatedTypes.Unknown;
			if (int.TryParse(Spec("ppPADataVersion").Split('.').First(), out var major) &&
				Enum.IsDefined(typeof(JobCreatedTypes), major - 5 + (int)JobCreatedTypes.PA5))
				return (JobCreatedTypes)(major - 5 + (int)JobCreatedTypes.PA5);
			return JobSpecsPath.EndsWith(PathUtilities.PA5_JOB_SPECS_INI_FILE, StringComparison.Ordinal)
				? JobCreatedTypes.PA5
				: JobCreatedTypes.PA3;
		}
	}
}
