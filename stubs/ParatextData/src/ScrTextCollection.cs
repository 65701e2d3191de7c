// Replacement of outside code: the list of the translation projects in the projects folder,
// written from the callers in this repo (ScrTextCollection.Initialize/Get/Find/ScrTexts/...).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.Languages;
using PtxUtils;

namespace Paratext.Data
{
	/// <summary>Which projects a listing includes.</summary>
	[Flags]
	public enum IncludeProjects
	{
		/// <summary>Standard projects the user can read.</summary>
		None = 0,
		/// <summary>Only projects whose text is editable.</summary>
		OnlyEditable = 1,
		/// <summary>Resources too.</summary>
		Resources = 2,
		/// <summary>Project-note projects (consultant and anthropology notes) too.</summary>
		ConsultantNotes = 4,
		/// <summary>Projects whose notes the user can edit.</summary>
		NotesEditable = 8,
		/// <summary>Projects only reachable through their backup folders too.</summary>
		WithBackupPaths = 16,
		/// <summary>Only projects of this program's kind (no projects of other programs).</summary>
		ParatextOnly = 32,
		/// <summary>Only projects the user may open.</summary>
		AccessibleOnly = 64,
		AccessibleEditable = AccessibleOnly | OnlyEditable,
		IncludeDataEditableAndConsultantNotes = OnlyEditable | ConsultantNotes,
		All = Resources | ConsultantNotes,
		AllProjects = All,
		Everything = Resources | ConsultantNotes | WithBackupPaths,
	}

	/// <summary>The kind of a project (setting TranslationInfo).</summary>
	public enum ProjectType
	{
		NotSelected,
		Standard,
		BackTranslation,
		Daughter,
		Transliteration,
		TransliterationManual,
		TransliterationWithEncoder,
		Auxiliary,
		Resource,
		AuxiliaryResource,
		StudyBible,
		StudyBibleAdditions,
		ConsultantNotes,
		GlobalConsultantNotes,
		GlobalAnthropologyNotes,
		MarbleResource,
		SourceLanguage,
	}

	public static class ProjectTypeExtensions
	{
		/// <summary>Projects that hold only notes (no Scripture text of their own).</summary>
		public static bool IsNoteType(this ProjectType type) =>
			type == ProjectType.ConsultantNotes || type == ProjectType.GlobalConsultantNotes || type == ProjectType.GlobalAnthropologyNotes;

		/// <summary>Notes shared by all projects (not tied to one project's text).</summary>
		public static bool IsGlobalNoteType(this ProjectType type) =>
			type == ProjectType.GlobalConsultantNotes || type == ProjectType.GlobalAnthropologyNotes;

		/// <summary>Kinds of project a Paratext Live session may work on: Scripture that is not a study Bible's additions.</summary>
		public static bool IsEligibleForParatextLive(this ProjectType type) => type.IsScripture() && type != ProjectType.StudyBibleAdditions;

		public static bool IsEligibleForParatextLive(this Enum<ProjectType> type) => type.Value.IsEligibleForParatextLive();

		/// <summary>Projects that hold Scripture text (every kind but the note kinds).</summary>
		public static bool IsScripture(this ProjectType type) => type != ProjectType.NotSelected && !type.IsNoteType();

		/// <summary>Projects based on another that are covered by its licence.</summary>
		public static bool SharesProjectLicenseWithParent(this ProjectType type) =>
			type == ProjectType.BackTranslation || type == ProjectType.Transliteration || type == ProjectType.TransliterationManual ||
			type == ProjectType.TransliterationWithEncoder || type == ProjectType.Auxiliary || type == ProjectType.StudyBibleAdditions;

		public static bool SharesProjectLicenseWithParent(this Enum<ProjectType> type) => type.Value.SharesProjectLicenseWithParent();

		/// <summary>Kinds of project that are never registered (notes projects, resources).</summary>
		public static bool ProjectTypeNotRegistered(this ProjectType type) =>
			type.IsNoteType() || type == ProjectType.Resource || type == ProjectType.AuxiliaryResource || type == ProjectType.MarbleResource;

		public static bool ProjectTypeNotRegistered(this Enum<ProjectType> type) => type.Value.ProjectTypeNotRegistered();

		/// <summary>Kinds of project that must be registered with a licence of their own.</summary>
		public static bool NeedOwnProjectLicense(this ProjectType type) =>
			type != ProjectType.NotSelected && !type.SharesProjectLicenseWithParent() && !type.ProjectTypeNotRegistered();

		public static bool NeedOwnProjectLicense(this Enum<ProjectType> type) => type.Value.NeedOwnProjectLicense();
	}

	/// <summary>Why a project cannot be opened by this version.</summary>
	public enum UnsupportedReason
	{
		Supported,
		FcbhAudio,
		CannotUpgrade,
		Unknown,
	}

	public class ScrTextBooksPresentChangedEventArgs : EventArgs
	{
		public ScrTextBooksPresentChangedEventArgs(ScrText scrText)
		{
			ScrText = scrText;
		}

		public ScrText ScrText { get; }
	}

	/// <summary>
	/// The projects of the projects folder: each sub-folder that holds a Settings.xml is a project.
	/// The folder is set by Initialize (the program reads it from its settings, never a fixed path).
	/// </summary>
	public static class ScrTextCollection
	{
		private static readonly List<ScrText> scrTexts = new List<ScrText>();
		private static readonly List<string> errorMessages = new List<string>();

		/// <summary>The projects folder.</summary>
		public static string SettingsDirectory { get; private set; }

		/// <summary>Where the word-analysis data of all projects is kept (a folder in the projects folder).</summary>
		public static string GlossingDirectory => SettingsDirectory == null ? null : Path.Combine(SettingsDirectory, "_Glossing");

		/// <summary>Raised when a project's books change (a book file written or removed).</summary>
		public static event EventHandler<ScrTextBooksPresentChangedEventArgs> ScrTextBooksPresentChangedEvent;

		/// <summary>The problems met while loading the projects, one a line.</summary>
		public static string ErrorMessagesFormatted => string.Join(Environment.NewLine, errorMessages);

		/// <summary>Loads the projects of the given folder (none when it is empty or missing).</summary>
		public static void Initialize(string settingsDirectory = null, bool unused = true)
		{
			SettingsDirectory = string.IsNullOrEmpty(settingsDirectory) ? null : Path.GetFullPath(settingsDirectory);
			RefreshScrTexts();
		}

		/// <summary>Reads the projects folder again.</summary>
		public static void RefreshScrTexts(bool unused = false)
		{
			lock (scrTexts)
			{
				scrTexts.Clear();
				errorMessages.Clear();
				if (SettingsDirectory == null || !Directory.Exists(SettingsDirectory))
				{
					errorMessages.Add("Projects folder not found: " + (SettingsDirectory ?? "(not set)"));
					return;
				}
				foreach (string dir in Directory.GetDirectories(SettingsDirectory).OrderBy(d => d, StringComparer.OrdinalIgnoreCase))
				{
					if (!File.Exists(Path.Combine(dir, ProjectSettings.FileName)))
						continue;
					try
					{
						scrTexts.Add(new ScrText(dir));
					}
					catch (Exception e)
					{
						errorMessages.Add("Project " + Path.GetFileName(dir) + " could not be loaded: " + e.Message);
					}
				}
			}
		}

		/// <summary>The projects the flags include, in name order.</summary>
		public static IEnumerable<ScrText> ScrTexts(IncludeProjects include = IncludeProjects.None)
		{
			List<ScrText> copy;
			lock (scrTexts)
				copy = scrTexts.ToList();
			return copy.Where(s => Includes(s, include));
		}

		private static bool Includes(ScrText scrText, IncludeProjects include)
		{
			bool isNotes = scrText.Settings.TranslationInfo.Type.IsNoteType();
			if (scrText.IsResourceProject && (include & IncludeProjects.Resources) == 0)
				return false;
			if (isNotes && (include & IncludeProjects.ConsultantNotes) == 0)
				return false;
			if ((include & IncludeProjects.OnlyEditable) != 0 && !scrText.Settings.IsEditableText && !isNotes)
				return false;
			return true;
		}

		/// <summary>The project of that name (without regard to case), or null.</summary>
		public static ScrText Find(string name, bool includeInaccessible = false, bool includeResources = true)
		{
			if (string.IsNullOrEmpty(name))
				return null;
			return ScrTexts(IncludeProjects.Everything).FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
		}

		/// <summary>The project of that name; throws when there is none.</summary>
		public static ScrText Get(string name, bool includeInaccessible = false, bool includeResources = true)
		{
			return Find(name, includeInaccessible, includeResources) ??
				throw new ProjectNotFoundException("Project not found: " + name);
		}

		/// <summary>The project of that id (or, when no project has it, of that name), or null.</summary>
		public static ScrText FindById(HexId id, string name = null, bool includeInaccessible = false, bool includeResources = true)
		{
			if (id != null)
			{
				var byId = ScrTexts(IncludeProjects.Everything).FirstOrDefault(s => s.Guid == id);
				if (byId != null)
					return byId;
			}
			return Find(name, includeInaccessible, includeResources);
		}

		/// <summary>The project of that id; throws when there is none.</summary>
		public static ScrText GetById(HexId id, string name = null, bool includeInaccessible = false)
		{
			return FindById(id, name, includeInaccessible) ??
				throw new ProjectNotFoundException("Project not found: " + (name ?? id?.ToString()));
		}

		public static bool IsPresent(string name, bool includeInaccessible = false) => Find(name, includeInaccessible) != null;

		/// <summary>The projects here are of the kinds this version reads.</summary>
		public static UnsupportedReason IsUnsupportedProjectById(HexId id) => UnsupportedReason.Supported;

		/// <summary>Adds a project (replacing one of the same name).</summary>
		public static void Add(ScrText scrText, bool unused1 = false, bool unused2 = false)
		{
			lock (scrTexts)
			{
				scrTexts.RemoveAll(s => string.Equals(s.Name, scrText.Name, StringComparison.OrdinalIgnoreCase));
				scrTexts.Add(scrText);
				scrTexts.Sort((a, b) => string.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase));
			}
		}

		/// <summary>Takes a project out of the list; its files stay (its caller reloads it from them and adds it again).</summary>
		public static void Remove(ScrText scrText, bool unused = false)
		{
			lock (scrTexts)
				scrTexts.Remove(scrText);
		}

		/// <summary>The language of the first project whose language has that id, or null.</summary>
		public static ScrLanguage FindLanguage(string languageId)
		{
			if (string.IsNullOrEmpty(languageId))
				return null;
			return ScrTexts(IncludeProjects.Everything).FirstOrDefault(s => s.Settings.LanguageID.Id == languageId)?.Language;
		}

		/// <summary>One project for each language.</summary>
		public static IEnumerable<ScrText> ScrTextsWithUniqueLanguages(bool includeResources)
		{
			var include = includeResources ? IncludeProjects.Resources : IncludeProjects.None;
			return ScrTexts(include).GroupBy(s => s.Settings.LanguageID.Id).Select(g => g.First());
		}

		internal static void OnBooksPresentChanged(ScrText scrText)
		{
			ScrTextBooksPresentChangedEvent?.Invoke(null, new ScrTextBooksPresentChangedEventArgs(scrText));
		}
	}

	public class ProjectNotFoundException : Exception
	{
		public ProjectNotFoundException(string message) : base(message)
		{
		}
	}
}
