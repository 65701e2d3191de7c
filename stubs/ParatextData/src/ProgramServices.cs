// Replacement of outside code: book names, running programs, unflattening USFM, projects of the older host
// version, the registry-server client and project permissions, written from the callers in this repo.
// Stand-in for the registry server: it is never available and refuses every registration.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using Microsoft.Win32;
using Paratext.Data.Languages;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.Users;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>The names of one book.</summary>
	public class BookNameInfo
	{
		public BookNameInfo(string bookCode, string abbreviation, string shortName, string longName)
		{
			BookCode = bookCode;
			Abbreviation = abbreviation ?? "";
			ShortName = shortName ?? "";
			LongName = longName ?? "";
		}

		public string BookCode { get; }
		public string Abbreviation { get; }
		public string ShortName { get; }
		public string LongName { get; }
	}

	/// <summary>
	/// A project's book names, from BookNames.xml in its folder:
	/// &lt;BookNames&gt;&lt;book code="RUT" abbr="Ru" short="Ruth" long="The Book of Ruth" /&gt;...
	/// </summary>
	public class BookNames
	{
		private readonly Dictionary<int, BookNameInfo> names = new Dictionary<int, BookNameInfo>();

		private BookNames(ScrText scrText)
		{
			string file = Path.Combine(scrText.Directory, "BookNames.xml");
			if (!File.Exists(file))
				return;
			foreach (var book in XDocument.Load(file).Root.Elements("book"))
			{
				string code = (string)book.Attribute("code");
				int num = Canon.BookIdToNumber(code);
				if (num > 0)
					names[num] = new BookNameInfo(code, (string)book.Attribute("abbr"), (string)book.Attribute("short"), (string)book.Attribute("long"));
			}
		}

		public static BookNames Get(ScrText scrText) => new BookNames(scrText);

		public IEnumerable<BookNameInfo> GetBookNames() => names.OrderBy(n => n.Key).Select(n => n.Value);

		private BookNameInfo Info(int bookNum) => names.TryGetValue(bookNum, out var info) ? info : null;

		/// <summary>The abbreviation, or "" when the file does not give it.</summary>
		public string GetAbbreviation(int bookNum) => Info(bookNum)?.Abbreviation ?? "";
		public string GetShortName(int bookNum) => Info(bookNum)?.ShortName ?? "";
		public string GetLongName(int bookNum) => Info(bookNum)?.LongName ?? "";
	}

	/// <summary>Runs another program.</summary>
	public class ExeRunner : IDisposable
	{
		private Process process;

		public string ExecutableFullPath { get; set; }
		public string WorkingDirectory { get; set; }
		/// <summary>Do not wait for the program to end.</summary>
		public bool ReturnWhileRunning { get; set; }
		public int ExitCode => process != null && process.HasExited ? process.ExitCode : 0;

		public void Run(string arguments) => Run(WorkingDirectory, arguments, 0);

		/// <summary>Starts the program in the folder; unless it may keep running, waits for its end (at most timeout ms when that is above 0).</summary>
		public void Run(string workingDirectory, string arguments, int timeout)
		{
			var info = new ProcessStartInfo(ExecutableFullPath, arguments ?? "") { UseShellExecute = false };
			if (!string.IsNullOrEmpty(workingDirectory))
				info.WorkingDirectory = workingDirectory;
			process = Process.Start(info);
			if (!ReturnWhileRunning)
				process?.WaitForExit(timeout > 0 ? timeout : -1);
		}

		public void Dispose() => process?.Dispose();
	}

	/// <summary>
	/// Puts back the structure that a "flattened" text lost: a paragraph marker written in the middle of a line
	/// begins a new line again, as the stylesheet's paragraph, chapter and verse markers do in USFM.
	/// </summary>
	public class UsfmFlattener
	{
		private readonly ScrStylesheet stylesheet;

		public UsfmFlattener(ScrStylesheet stylesheet)
		{
			this.stylesheet = stylesheet;
		}

		public string Unflatten(string usfm) => UsfmToken.NormalizeUsfm(stylesheet, usfm, false);
	}

	/// <summary>A project of the older host version (its NAME.ssf settings file in the older projects folder).</summary>
	public class Paratext7ProjectInfo
	{
		internal Paratext7ProjectInfo(ScrText scrText)
		{
			ScrText = scrText;
		}

		private ScrText ScrText { get; }
		public ProjectSettings Settings => ScrText.Settings;
		public string ShortName => ScrText.Name;
		public string FullName => ScrText.FullName;
		public string Directory => ScrText.Directory;
		public HexId Guid => ScrText.Guid;
		public string Language => Settings.LanguageName;
		public TranslationInformation TranslationInfo => Settings.TranslationInfo;
	}

	/// <summary>
	/// Finds the projects of the older host version. Its projects folder is the default value of
	/// HKLM SOFTWARE[\WOW6432Node]\ScrChecks\1.0\Settings_Directory, as its installer leaves it.
	/// </summary>
	public class Paratext7ProjectLocator
	{
		public Paratext7ProjectLocator(string settingsDirectory = null)
		{
			SettingsDirectory = settingsDirectory ?? ReadSettingsDirectory();
		}

		/// <summary>The older projects folder ("" when it is not installed).</summary>
		public string SettingsDirectory { get; }

		private static string ReadSettingsDirectory()
		{
			foreach (string key in new[] { @"HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\ScrChecks\1.0\Settings_Directory", @"HKEY_LOCAL_MACHINE\SOFTWARE\ScrChecks\1.0\Settings_Directory" })
			{
				if (Registry.GetValue(key, "", null) is string dir && dir.Length > 0)
					return dir;
			}
			return "";
		}

		/// <summary>
		/// The projects: each NAME.ssf file whose project folder (its Directory setting, else NAME beside it)
		/// exists; with inclUnacceptable, also those whose folder is missing.
		/// </summary>
		public IEnumerable<Paratext7ProjectInfo> AllProjects(bool inclUnacceptable = false)
		{
			if (string.IsNullOrEmpty(SettingsDirectory) || !System.IO.Directory.Exists(SettingsDirectory))
				yield break;
			foreach (string ssf in System.IO.Directory.GetFiles(SettingsDirectory, "*.ssf"))
			{
				string dir;
				try
				{
					dir = (string)XDocument.Load(ssf).Root.Element("Directory");
				}
				catch (Exception e) when (e is IOException || e is System.Xml.XmlException)
				{
					continue;
				}
				if (string.IsNullOrEmpty(dir) || !System.IO.Directory.Exists(dir))
					dir = Path.Combine(SettingsDirectory, Path.GetFileNameWithoutExtension(ssf));
				if (System.IO.Directory.Exists(dir) || inclUnacceptable)
					yield return new Paratext7ProjectInfo(new ScrText(dir, ssf));
			}
		}
	}
}

namespace Paratext.Data.RegistryServerAccess
{
	/// <summary>
	/// The client of the registry server that validates registrations and project licences.
	/// Stand-in: the server is never available; it refuses every registration and knows no licence.
	/// </summary>
	public class RegistryServer
	{
		private RegistryServer(ParatextUser user)
		{
			User = user;
		}

		public static RegistryServer Default { get; private set; } = new RegistryServer(ParatextUser.Unregistered);

		public static bool IsAvailable => false;

		public ParatextUser User { get; }

		public static void Initialize(object unused = null, ParatextUser user = null)
		{
			Default = new RegistryServer(user ?? RegistrationInfo.DefaultUser);
		}

		/// <summary>Always false: no registration is confirmed.</summary>
		public bool ValidateRegistration() => false;

		public bool HasProjectRegistrationBeenRemoved(ScrText scrText) => false;

		public IEnumerable<ProjectLicense> GetLicensesForUserProjects(bool refresh) => Enumerable.Empty<ProjectLicense>();

		public ProjectLicense GetProjectLicense(HexId projectId, bool refresh) => null;

		/// <summary>Registering a project needs the server: not reachable.</summary>
		public static void AddNewProject(string shortName, string fullName, HexId guid, object language, ProjectType type,
			HexId baseProjectGuid, ParatextUser user)
		{
			throw new CannotConnectException("The registry server is not reachable.");
		}

		public static void ViewRegistration(HexId projectGuid)
		{
			throw new CannotConnectException("The registry server is not reachable.");
		}
	}

	/// <summary>A project's registration as the registry server gives it.</summary>
	public class ProjectMetadata
	{
		public ProjectMetadata(HexId projectGuid, string fullName, string copyright, ProjectVisibility visibility, LanguageId languageId)
		{
			ProjectGuid = projectGuid;
			FullName = fullName;
			Copyright = copyright;
			Visibility = visibility;
			LanguageId = languageId;
		}

		public HexId ProjectGuid { get; }
		public string FullName { get; }
		public string Copyright { get; }
		public ProjectVisibility Visibility { get; }
		public LanguageId LanguageId { get; }
		public ProjectLicense License { get; set; }
		public bool ValidLicense => License != null && License.Type.IsValidRegisteredProject();
	}

	/// <summary>
	/// The registrations of projects the registry server gave, kept for when it cannot be reached.
	/// Stand-in: the server is never reached, so there are none.
	/// </summary>
	public class RegistryMetaDataManager
	{
		private readonly Dictionary<HexId, ProjectMetadata> metadata = new Dictionary<HexId, ProjectMetadata>();

		public static RegistryMetaDataManager Default { get; } = new RegistryMetaDataManager();

		/// <summary>Asks the server for the registrations: false, as it cannot be reached.</summary>
		public bool PollForMetaData(ScrText scrText) => RegistryServer.IsAvailable;

		/// <summary>The registration kept for the project, or null.</summary>
		public ProjectMetadata GetMatchingMetaData(ScrText scrText) => Find(scrText?.Guid);

		public ProjectMetadata GetMatchingMetaData(Paratext7ProjectInfo projectInfo) => Find(projectInfo?.Guid);

		private ProjectMetadata Find(HexId guid) => guid != null && metadata.TryGetValue(guid, out var data) ? data : null;
	}
}
