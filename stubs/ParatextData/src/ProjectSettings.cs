// Replacement of outside code: a translation project's settings (its Settings.xml file),
// written from the callers in this repo (ScrText.Settings.*).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Paratext.Data.Languages;
using SIL.Scripture;

namespace Paratext.Data.ProjectSettingsAccess
{
	/// <summary>
	/// The settings of one project, read from the project folder's Settings.xml: a root element
	/// holding one element per setting (e.g. &lt;FullName&gt;), and &lt;Naming PrePart PostPart BookNameForm&gt;
	/// for the book file names.
	/// </summary>
	public class ProjectSettings
	{
		public const string FileName = "Settings.xml";

		private readonly ScrText scrText;
		private readonly Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.Ordinal);
		private ScrVers versification;

		public ProjectSettings(ScrText scrText)
		{
			this.scrText = scrText;
		}

		internal void Load(string path)
		{
			values.Clear();
			versification = null;
			var root = XDocument.Load(path).Root;
			foreach (var element in root.Elements())
			{
				if (element.Name.LocalName == "Naming")
				{
					values["FileNamePrePart"] = (string)element.Attribute("PrePart") ?? "";
					values["FileNamePostPart"] = (string)element.Attribute("PostPart") ?? "";
					values["FileNameBookNameForm"] = (string)element.Attribute("BookNameForm") ?? "";
				}
				else
					values[element.Name.LocalName] = element.Value;
			}
		}

		/// <summary>Writes the settings to the project folder's Settings.xml.</summary>
		public void Save()
		{
			var root = new XElement("ScriptureText");
			foreach (var pair in values.Where(p => !p.Key.StartsWith("FileName", StringComparison.Ordinal)))
				root.Add(new XElement(pair.Key, pair.Value));
			root.Add(new XElement("Naming", new XAttribute("PrePart", FileNamePrePart),
				new XAttribute("PostPart", FileNamePostPart), new XAttribute("BookNameForm", FileNameForm)));
			Directory.CreateDirectory(scrText.Directory);
			new XDocument(root).Save(Path.Combine(scrText.Directory, FileName));
		}

		/// <summary>The value of a setting, or the default when the file does not name it.</summary>
		public string GetSetting(string name, string defaultValue = "")
		{
			return values.TryGetValue(name, out var value) ? value : defaultValue;
		}

		public string GetSetting(Setting setting, string defaultValue = "") => GetSetting(setting.ToString(), defaultValue);

		public void SetSetting(string name, string value)
		{
			values[name] = value ?? "";
			if (name == "Versification")
				versification = null;
		}

		public void SetSetting(Setting setting, string value) => SetSetting(setting.ToString(), value);

		private bool GetBool(string name, bool defaultValue)
		{
			string value = GetSetting(name, null);
			return value == null ? defaultValue : value == "T" || value.Equals("true", StringComparison.OrdinalIgnoreCase);
		}

		private void SetBool(string name, bool value) => SetSetting(name, value ? "T" : "F");

		public string Name
		{
			get => GetSetting("Name", Path.GetFileName(scrText.Directory ?? ""));
			set => SetSetting("Name", value);
		}

		public string FullName
		{
			get => GetSetting("FullName", Name);
			set => SetSetting("FullName", value);
		}

		/// <summary>The name shown in project lists: the short name, marked when the project is a resource.</summary>
		public string AnnotatedName => scrText.IsResourceProject ? Name + " (Resource)" : Name;

		public HexId Guid
		{
			get => HexId.FromStr(GetSetting("Guid"));
			set => SetSetting("Guid", value?.Id);
		}

		public string Copyright
		{
			get => GetSetting("Copyright");
			set => SetSetting("Copyright", value);
		}

		public string LanguageName
		{
			get => GetSetting("Language", "English");
			set => SetSetting("Language", value);
		}

		/// <summary>The language's code, from LanguageIsoCode ("en:::" style: the code before the first colon).</summary>
		public LanguageId LanguageID
		{
			get => LanguageId.FromEthnologueCode(GetSetting("LanguageIsoCode").Split(':')[0]);
			set => SetSetting("LanguageIsoCode", (value?.Id ?? "") + ":::");
		}

		/// <summary>The versification, numbered in the settings file as ScrVersType (4 = English).</summary>
		public ScrVers Versification
		{
			get
			{
				if (versification == null)
				{
					int.TryParse(GetSetting("Versification", "4"), NumberStyles.Integer, CultureInfo.InvariantCulture, out int type);
					versification = new ScrVers(Enum.IsDefined(typeof(ScrVersType), type) && type != 0 ? (ScrVersType)type : ScrVersType.English);
				}
				return versification;
			}
			set
			{
				SetSetting("Versification", ((int)value.Type).ToString(CultureInfo.InvariantCulture));
				versification = value;
			}
		}

		/// <summary>The stylesheet file (in the project folder or, failing that, the projects folder).</summary>
		public string DefaultStylesheetFileName
		{
			get => GetSetting("StyleSheet", "usfm.sty");
			set => SetSetting("StyleSheet", value);
		}

		/// <summary>The encoder of the book files' code page (setting "Encoding"; 65001 = UTF-8).</summary>
		public Encodings.StringEncoder Encoder =>
			Encodings.StringEncoders.GetEncoder(int.TryParse(GetSetting("Encoding", "65001"), out int codePage) ? codePage : 0);

		public Encoding Encoding => Encoder.Encoding;

		public string FileNamePrePart
		{
			get => GetSetting("FileNamePrePart");
			set => SetSetting("FileNamePrePart", value);
		}

		public string FileNamePostPart
		{
			get => GetSetting("FileNamePostPart", Name + ".SFM");
			set => SetSetting("FileNamePostPart", value);
		}

		/// <summary>How the book shows in a file name: "41MAT" (number and id), "MAT" (id) or "41" (number).</summary>
		public string FileNameForm
		{
			get => GetSetting("FileNameBookNameForm", "41MAT");
			set => SetSetting("FileNameBookNameForm", value);
		}

		/// <summary>The file name of a book: PrePart + book part + PostPart.</summary>
		public string BookFileName(int bookNum)
		{
			string id = Canon.BookNumberToId(bookNum);
			string number = BookFileNumber(bookNum);
			string part;
			switch (FileNameForm)
			{
				case "MAT": part = id; break;
				case "41": part = number; break;
				default: part = number + id; break;
			}
			return FileNamePrePart + part + FileNamePostPart;
		}

		/// <summary>
		/// The number part of a book file name: 01-39 for the Old Testament, 41-66 for MAT-REV (40 is skipped),
		/// then A0-A9, B0-B9, C0... for the later books.
		/// </summary>
		internal static string BookFileNumber(int bookNum)
		{
			if (bookNum < 40)
				return bookNum.ToString("00", CultureInfo.InvariantCulture);
			if (bookNum < 100)
			{
				int n = bookNum + 1;
				if (n < 100)
					return n.ToString("00", CultureInfo.InvariantCulture);
				n -= 100;
				return ((char)('A' + n / 10)).ToString() + (n % 10);
			}
			return bookNum.ToString(CultureInfo.InvariantCulture);
		}

		/// <summary>The books whose files are in the project folder.</summary>
		public BookSet BooksPresentSet
		{
			get
			{
				var set = new BookSet();
				for (int book = 1; book <= Canon.LastBook; book++)
					if (File.Exists(Path.Combine(scrText.Directory, BookFileName(book))))
						set.Add(book);
				return set;
			}
		}

		public bool Editable
		{
			get => GetBool("Editable", true);
			set => SetBool("Editable", value);
		}

		public bool IsEditableText => Editable && !scrText.IsResourceProject;

		/// <summary>The project's kind and the project it is based on ("Type:BaseName:BaseGuid").</summary>
		public TranslationInformation TranslationInfo
		{
			get => TranslationInformation.Parse(GetSetting("TranslationInfo"));
			set => SetSetting("TranslationInfo", value?.ToString());
		}

		public bool IsStudyBible => TranslationInfo.Type == ProjectType.StudyBible;
		public bool IsStudyBibleAdditions => TranslationInfo.Type == ProjectType.StudyBibleAdditions;
		public bool IsStudyBiblePublication => IsStudyBible || IsStudyBibleAdditions;
		public bool IsMarbleResource => GetBool("IsMarbleResource", false);

		public string MinParatextDataVersion
		{
			get => GetSetting("MinParatextDataVersion");
			set => SetSetting("MinParatextDataVersion", value);
		}

		public string DBLId => GetSetting("DBLId");
		/// <summary>The writing-system file of the project's language (in the project folder).</summary>
		public string LdmlFileName => GetSetting("LdmlFileName", LanguageID.Id + ".ldml");
		/// <summary>Who may see the project in the registry (setting "Visibility").</summary>
		public ProjectVisibility Visibility
		{
			get => Enum.TryParse(GetSetting("Visibility", "Public"), out ProjectVisibility v) ? v : ProjectVisibility.Public;
			set => SetSetting("Visibility", value.ToString());
		}
		public bool SafeSave => GetBool("SafeSave", true);
		public bool Vertical => GetBool("Vertical", false);

		/// <summary>What the origin reference of a note over several verses gives (setting "OriginRangeSetting").</summary>
		public OriginRangeOption OriginRangeSetting =>
			Enum.TryParse(GetSetting("OriginRangeSetting", ""), out OriginRangeOption option) ? option : OriginRangeOption.NumberedVerse;
		public bool PreserveWhitespace => GetBool("PreserveWhitespace", false);
		public bool AllowsUsfmInsert => Editable;
		public bool AllowsInsertVerseNumbers => Editable;
		public bool AllowsInsertNotes => Editable;
		public bool DoMapping => false;
		public string EncodingConverter => GetSetting("EncodingConverter");
		public string DefaultFont
		{
			get => GetSetting("DefaultFont", "Charis SIL");
			set => SetSetting("DefaultFont", value);
		}

		public int DefaultFontSize
		{
			get => int.TryParse(GetSetting("DefaultFontSize", "12"), out int size) ? size : 12;
			set => SetSetting("DefaultFontSize", value.ToString(CultureInfo.InvariantCulture));
		}

		public string DefaultFontFeatures
		{
			get => GetSetting("DefaultFontFeatures");
			set => SetSetting("DefaultFontFeatures", value);
		}

		/// <summary>The language tag of the project's text in HTML (setting "HtmlLanguage"; by default the language code).</summary>
		public string DefaultHtmlLanguage
		{
			get => GetSetting("HtmlLanguage", LanguageID.Code);
			set => SetSetting("HtmlLanguage", value);
		}
		/// <summary>Whether the text is read from the base project (and cannot be changed here).</summary>
		public bool DelegatedText => GetBool("DelegatedText", false);

		public string ChapterVerseSeparator => GetSetting("ChapterVerseSeparator", ":");
		public string VerseRangeSeparator => FirstOf(VerseRangeSeparatorList);
		public string VerseSequenceSeparator => FirstOf(VerseSequenceSeparatorList);
		public string ChapterSequenceSeparator => GetSetting("ChapterRangeSeparator", ";");
		public string BookSequenceSeparator => GetSetting("BookSequenceSeparator", "; ");
		/// <summary>Separators are kept as lists with "|" between the choices; the first is the one written.</summary>
		public string[] VerseRangeSeparatorList => ListSetting("RangeIndicator", "-");
		public string[] VerseSequenceSeparatorList => ListSetting("SequenceIndicator", ",");
		public string[] BookSeparatorList => ListSetting("BookSequenceSeparator", "; ");
		/// <summary>Punctuation that may stand inside a word (setting "WordMedialPunctuation").</summary>
		public string WordMedialPunctuation => GetSetting("WordMedialPunctuation", "");
		public List<string> WordPrefixesList => ListSetting("WordPrefixes", "").ToList();
		public List<string> WordSuffixesList => ListSetting("WordSuffixes", "").ToList();

		/// <summary>The lexical project of another program that this project's words are analysed in ("Application:ProjectId").</summary>
		public AssociatedLexicalProject AssociatedLexicalProject
		{
			get => AssociatedLexicalProject.Parse(GetSetting("AssociatedLexicalProject"));
			set => SetSetting("AssociatedLexicalProject", value?.ToString());
		}

		private string[] ListSetting(string name, string defaultValue) =>
			GetSetting(name, defaultValue).Split('|').Where(s => s.Length > 0).ToArray();

		private static string FirstOf(string[] list) => list.FirstOrDefault() ?? "";
	}

	/// <summary>Who may see a project in the registry.</summary>
	public enum ProjectVisibility
	{
		Public,
		TestProject,
		Confidential,
	}

	/// <summary>Named settings read through GetSetting.</summary>
	public enum Setting
	{
		VerseRangeSeparator,
		ConsecutiveVerseSeparator,
		Intro_RangeOfRefs_VerseSeparator
	}

	/// <summary>A project's kind and, for derived projects, the project it is based on.</summary>
	public sealed class TranslationInformation
	{
		public TranslationInformation(ProjectType type, string baseProjectName = "", HexId baseProjectGuid = null)
		{
			Type = type;
			BaseProjectName = baseProjectName ?? "";
			BaseProjectGuid = baseProjectGuid;
		}

		public ProjectType Type { get; }
		public string BaseProjectName { get; }
		public HexId BaseProjectGuid { get; }

		/// <summary>The project this one is based on, when it is in the collection.</summary>
		public ScrText BaseScrText => BaseProjectGuid != null
			? ScrTextCollection.FindById(BaseProjectGuid, BaseProjectName)
			: ScrTextCollection.Find(BaseProjectName);

		public bool BaseTranslationExists => BaseProjectName.Length > 0 && BaseScrText != null;

		/// <summary>Reads "Type:BaseName:BaseGuid"; an empty or unknown value is a standard project.</summary>
		public static TranslationInformation Parse(string value)
		{
			var parts = (value ?? "").Split(':');
			if (!Enum.TryParse(parts[0], out ProjectType type))
				type = ProjectType.Standard;
			return new TranslationInformation(type, parts.Length > 1 ? parts[1] : "",
				parts.Length > 2 ? HexId.FromStr(parts[2]) : null);
		}

		public override string ToString() => Type + ":" + BaseProjectName + ":" + BaseProjectGuid;
	}
}

namespace Paratext.Data
{
	/// <summary>A lexical project of another program (e.g. a dictionary tool) named by application and id.</summary>
	public sealed class AssociatedLexicalProject
	{
		public AssociatedLexicalProject(string applicationType, string projectId)
		{
			ApplicationType = applicationType ?? "";
			ProjectId = projectId ?? "";
		}

		public string ApplicationType { get; }
		public string ProjectId { get; }
		public bool IsValid => ApplicationType.Length > 0 && ProjectId.Length > 0;

		public static AssociatedLexicalProject Parse(string value)
		{
			int colon = (value ?? "").IndexOf(':');
			return colon < 0 ? new AssociatedLexicalProject("", "") : new AssociatedLexicalProject(value.Substring(0, colon), value.Substring(colon + 1));
		}

		public override string ToString() => ApplicationType + ":" + ProjectId;
	}
}
