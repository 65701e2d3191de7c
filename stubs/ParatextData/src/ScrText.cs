// Replacement of outside code: a translation project (ScrText), written from the callers in this repo.
// It opens a project folder (Settings.xml and the USFM book files) and gives its books, text, settings,
// stylesheet and versification.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Paratext.Data.Languages;
using Paratext.Data.ProjectSettingsAccess;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>One translation project: a folder holding Settings.xml and one USFM file a book.</summary>
	public class ScrText : IGetText, IPutText
	{
		private readonly Dictionary<string, ScrStylesheet> stylesheets = new Dictionary<string, ScrStylesheet>();
		private CharacterCategorizer characterCategorizer;

		/// <summary>Opens the project in the given folder.</summary>
		public ScrText(string directory) : this(directory, Path.Combine(directory, ProjectSettings.FileName))
		{
		}

		/// <summary>Opens a project whose settings file lies elsewhere (an older projects folder keeps NAME.ssf beside the project folders).</summary>
		internal ScrText(string directory, string settingsFile)
		{
			Directory = Path.GetFullPath(directory);
			this.settingsFile = settingsFile;
			Settings = new ProjectSettings(this);
			Reload();
		}

		private readonly string settingsFile;

		/// <summary>
		/// Opens the project of that name in the projects folder. The flags are the host's ways of loading a
		/// project; there is one way here.
		/// </summary>
		public ScrText(string name, bool unused1, bool unused2, bool unused3, bool unused4)
			: this(Path.Combine(ScrTextCollection.SettingsDirectory ?? "", name))
		{
		}

		/// <summary>A view of other projects' data (a derived class gives its settings and text).</summary>
		protected ScrText()
		{
		}

		/// <summary>Makes a project of this name in the projects folder, not yet saved.</summary>
		protected ScrText(string name, bool unused)
		{
			Directory = Path.Combine(ScrTextCollection.SettingsDirectory ?? "", name);
			Settings = new ProjectSettings(this);
			Settings.Name = name;
		}

		/// <summary>The project folder.</summary>
		public string Directory { get; private set; }

		public virtual ProjectSettings Settings { get; }

		public virtual string Name
		{
			get => Settings.Name;
			set => Settings.Name = value;
		}

		public string FullName => Settings.FullName;

		public HexId Guid => Settings.Guid;

		public string JoinedName => Name;

		public string JoinedFullName => FullName;

		public string JoinedNameAndFullName => Name + " - " + FullName;

		public string DisplayLanguageName => Settings.LanguageName;

		public virtual ScrLanguage Language => new ScrLanguage(this);

		/// <summary>Reads the project's text verse by verse.</summary>
		public virtual ScrParser Parser => new ScrParser(this);

		/// <summary>The project's typing corrections (AutoCorrect.txt in its folder).</summary>
		public AutoCorrectRules AutoCorrect => new AutoCorrectRules(Path.Combine(Directory, AutoCorrectRules.FileName));

		/// <summary>The project's files.</summary>
		public ProjectFileAccess.ProjectFileManager FileManager => new ProjectFileAccess.ProjectFileManager(this);

		private Users.ProjectPermissionManager permissions;

		/// <summary>The project's users, their roles and its licence.</summary>
		public Users.ProjectPermissionManager Permissions => permissions ?? (permissions = new Users.ProjectPermissionManager(this));

		/// <summary>The user working on the project: the registered user.</summary>
		public Users.ParatextUser User => Users.RegistrationInfo.DefaultUser;

		public bool RightToLeft => Language.RightToLeft;

		public BookSet BooksPresentSet => Settings.BooksPresentSet;

		public BookSet BooksPresentForVerseControl => BooksPresentSet;

		public bool IsResourceProject => Settings.TranslationInfo.Type == ProjectType.Resource ||
			Settings.TranslationInfo.Type == ProjectType.AuxiliaryResource;

		/// <summary>Whether the project may be registered: a kind that needs its own licence, and not a resource.</summary>
		public bool ProjectRegistrationAllowed => !IsResourceProject && Settings.TranslationInfo.Type.NeedOwnProjectLicense();

		/// <summary>Resources and projects whose settings say so are not to be copied out.</summary>
		public bool IsProtectedText => IsResourceProject || Settings.GetSetting("Protected", "F") == "T";

		public bool IsSecondaryText => false;

		/// <summary>Whether the user may write the book now: permission to edit it, and the text not read from elsewhere.</summary>
		public bool Writable(int bookNum) => Permissions.CanEdit(bookNum) && !Settings.DelegatedText;

		/// <summary>Whether the project is registered with a licence of its own.</summary>
		public bool HasOwnLicense => Permissions.License != null && Settings.TranslationInfo.Type.NeedOwnProjectLicense();

		/// <summary>The project plan (its stages of work).</summary>
		public ProjectProgress.ProjectPlan Progress => new ProjectProgress.ProjectPlan(this);

		public bool IsSourceLanguageText => Settings.GetSetting("SourceLanguage", "F") == "T";

		public bool IsProjectShared => System.IO.Directory.Exists(Path.Combine(Directory, ".hg"));

		/// <summary>The writing-system file of the project's language, in the project folder.</summary>
		public string LdmlPath => Path.Combine(Directory, Settings.LdmlFileName);

		/// <summary>The projects folder the project belongs to.</summary>
		public string SettingsDirectory => Path.GetDirectoryName(Directory);

		/// <summary>
		/// The books present are those whose files are in the folder, so there is nothing to record: this only
		/// tells the listeners that the books may have changed (e.g. after files were restored).
		/// </summary>
		public void SetBooksPresent(BookSet books) => ScrTextCollection.OnBooksPresentChanged(this);

		/// <summary>Reads the settings file again.</summary>
		public void Reload(bool unused = false, bool skipEditedNotification = false)
		{
			string path = settingsFile ?? Path.Combine(Directory, ProjectSettings.FileName);
			if (!File.Exists(path))
				throw new FileNotFoundException("The project's settings file is missing: " + path, path);
			Settings.Load(path);
			stylesheets.Clear();
			characterCategorizer = null;
			permissions = null;
		}

		/// <summary>Writes the settings file.</summary>
		public void Save() => Settings.Save();

		/// <summary>Makes a copy of this project under a new name in the projects folder (the book files too when asked).</summary>
		public ScrText Clone(string newName, bool copyBooks)
		{
			string newDir = Path.Combine(Path.GetDirectoryName(Directory), newName);
			System.IO.Directory.CreateDirectory(newDir);
			if (copyBooks)
				foreach (int book in BooksPresentSet.SelectedBookNumbers)
					File.Copy(BookFilePath(book), Path.Combine(newDir, Settings.BookFileName(book)), true);
			foreach (string sty in System.IO.Directory.GetFiles(Directory, "*.sty"))
				File.Copy(sty, Path.Combine(newDir, Path.GetFileName(sty)), true);
			File.Copy(Path.Combine(Directory, ProjectSettings.FileName), Path.Combine(newDir, ProjectSettings.FileName), true);
			var clone = new ScrText(newDir);
			clone.Settings.Name = newName;
			clone.Settings.Guid = HexId.CreateNew();
			clone.Save();
			return clone;
		}

		/// <summary>The full path of a book's file.</summary>
		public string BookFilePath(int bookNum) => Path.Combine(Directory, Settings.BookFileName(bookNum));

		public bool BookPresent(int bookNum) => File.Exists(BookFilePath(bookNum));

		/// <summary>
		/// The USFM of the reference's book, or of its chapter alone when singleChapter is set (chapter 0 is the
		/// part before the first chapter). "" when the book has no file. A reference in another versification
		/// is taken as it is: only one versification table is known here, so mapping in changes nothing.
		/// </summary>
		public virtual string GetText(VerseRef vref, bool singleChapter = false, bool doMapIn = false)
		{
			return ReadText(vref.BookNum, singleChapter ? vref.ChapterNum : -1);
		}

		/// <summary>The whole book (chapter -1) or one chapter of it (through GetText(VerseRef, ...), which a view may override).</summary>
		public string GetText(int bookNum, int chapterNum = -1)
		{
			return GetText(new VerseRef(bookNum, Math.Max(chapterNum, 0), 0, Settings.Versification), chapterNum >= 0);
		}

		private string ReadText(int bookNum, int chapterNum)
		{
			string path = BookFilePath(bookNum);
			if (!File.Exists(path))
				return "";
			string text = File.ReadAllText(path, Settings.Encoding);
			return chapterNum < 0 ? text : ChapterText(text, chapterNum);
		}

		/// <summary>The text of one chapter (from its \c up to the next \c); chapter 0 is what precedes the first \c.</summary>
		internal static string ChapterText(string bookText, int chapterNum)
		{
			var spans = ChapterSpans(bookText);
			return spans.TryGetValue(chapterNum, out var span) ? bookText.Substring(span.Item1, span.Item2) : "";
		}

		private static readonly Regex chapterMarker = new Regex(@"\\c\s+(\d+)", RegexOptions.CultureInvariant);

		private static Dictionary<int, Tuple<int, int>> ChapterSpans(string bookText)
		{
			var spans = new Dictionary<int, Tuple<int, int>>();
			var matches = chapterMarker.Matches(bookText).Cast<Match>().ToList();
			int firstStart = matches.Count > 0 ? matches[0].Index : bookText.Length;
			spans[0] = Tuple.Create(0, firstStart);
			for (int i = 0; i < matches.Count; i++)
			{
				int start = matches[i].Index;
				int end = i + 1 < matches.Count ? matches[i + 1].Index : bookText.Length;
				int chapter = int.Parse(matches[i].Groups[1].Value);
				if (!spans.ContainsKey(chapter))
					spans[chapter] = Tuple.Create(start, end - start);
			}
			return spans;
		}

		/// <summary>
		/// Writes a book (chapterNum 0) or replaces one chapter of it, creating the book file when it is missing,
		/// and tells the listeners of writes (and of changed books, for a new book).
		/// </summary>
		public void PutText(int bookNum, int chapterNum, bool mergeNeeded, string text, WriteLock writeLock)
		{
			if (!Settings.Editable)
				throw new InvalidOperationException("Project " + Name + " is not editable.");
			string path = BookFilePath(bookNum);
			string book = text;
			if (chapterNum > 0)
			{
				string old = File.Exists(path) ? File.ReadAllText(path, Settings.Encoding) : "";
				var spans = ChapterSpans(old);
				if (spans.TryGetValue(chapterNum, out var span))
					book = old.Substring(0, span.Item1) + text + old.Substring(span.Item1 + span.Item2);
				else
				{
					int insertAt = spans.Where(s => s.Key < chapterNum).Select(s => s.Value.Item1 + s.Value.Item2).DefaultIfEmpty(old.Length).Max();
					book = old.Substring(0, insertAt) + text + old.Substring(insertAt);
				}
			}
			bool newBook = !File.Exists(path);
			File.WriteAllText(path, book, Settings.Encoding);
			WriteLockManager.Default.OnChanged(writeLock, WriteScope.ProjectText(this, bookNum, chapterNum));
			TextChanged?.Invoke(this, new TextChangedEventArgs());
			if (newBook)
				ScrTextCollection.OnBooksPresentChanged(this);
		}

		/// <summary>Raised after text of the project was written.</summary>
		public event EventHandler<TextChangedEventArgs> TextChanged;

		private StudyBible.StudyBibleOperations studyBibleOperations;

		/// <summary>The additions of a study-Bible additions project.</summary>
		public StudyBible.StudyBibleOperations StudyBibleOperations =>
			studyBibleOperations ?? (studyBibleOperations = new StudyBible.StudyBibleOperations());

		/// <summary>Whether the book's text of a study-Bible additions project is its own (not the base text it adds to), so it is edited directly.</summary>
		public bool IsEditableStudyBiblePart(int bookNum) => !Settings.IsStudyBibleAdditions || BookPresent(bookNum);

		/// <summary>Whether the project glosses its text with ruby (\rb) and keeps the glosses.</summary>
		public bool SupportsRubyGlossing => Settings.GetSetting("RubyGlossing", "F") == "T";

		/// <summary>The counts of the project's ruby glosses.</summary>
		public Ruby.RubyGlossing RubyGlossing => new Ruby.RubyGlossing(this);

		/// <summary>A lock for writing a book or chapter (0 = whole book).</summary>
		public WriteLock ObtainLock(int bookNum, int chapterNum = 0, object owner = null, bool exclusive = false)
		{
			return WriteLockManager.Default.ObtainLock(WriteScope.ProjectText(this, bookNum, chapterNum), Name, owner, exclusive);
		}

		/// <summary>Nothing is held in memory: every change is written when it is made.</summary>
		public bool PersistChanges(bool showErrors = true) => true;

		/// <summary>Puts the selection's reference in the project's versification.</summary>
		public void Normalize(ScriptureSelection selection) => selection?.SetVersification(Settings.Versification);

		/// <summary>The project whose settings and notes a study-Bible additions project uses (the one it adds to); else itself.</summary>
		public ScrText SettingsScrText => Settings.IsStudyBibleAdditions ? Settings.TranslationInfo.BaseScrText ?? this : this;

		/// <summary>Whether a note may refer to several verses (notes of consultant and global notes projects).</summary>
		public bool MultiReferenceCommentSupported => Settings.TranslationInfo.Type.IsNoteType();

		/// <summary>Unicode normalization (NFC, or NFD when the settings say "NFD").</summary>
		public string Normalize(string text)
		{
			if (string.IsNullOrEmpty(text))
				return text;
			return text.Normalize(Settings.GetSetting("NormalizationForm", "NFC") == "NFD" ? NormalizationForm.FormD : NormalizationForm.FormC);
		}

		/// <summary>The path of the stylesheet file: in the project folder, else in the projects folder.</summary>
		public string StylesheetPath(string fileName)
		{
			string local = Path.Combine(Directory, fileName);
			if (File.Exists(local) || ScrTextCollection.SettingsDirectory == null)
				return local;
			return Path.Combine(ScrTextCollection.SettingsDirectory, fileName);
		}

		public string DefaultSTYPath => StylesheetPath(Settings.DefaultStylesheetFileName);

		/// <summary>The project's stylesheet, parsed from its .sty file.</summary>
		public ScrStylesheet DefaultStylesheet => GetStylesheet(DefaultSTYPath);

		/// <summary>The stylesheet a book uses (the same for every book here).</summary>
		public ScrStylesheet ScrStylesheet(int bookNum) => DefaultStylesheet;

		private ScrStylesheet GetStylesheet(string path)
		{
			if (!stylesheets.TryGetValue(path, out var sheet))
				stylesheets[path] = sheet = new ScrStylesheet(path);
			return sheet;
		}

		public CharacterCategorizer CharacterCategorizer =>
			characterCategorizer ?? (characterCategorizer = new CharacterCategorizer(Language.Characters.WordFormingCharacters, Settings.WordMedialPunctuation));

		public override string ToString() => Name;
	}
}
