// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace InDesign
{
	/// <summary>
	/// The host application: its documents, its defaults, and a record of the scripts it was asked
	/// to run and of the calls whose work is the host's screen or engine. The classes in
	/// ProgIds.cs are what the program creates, one for each release it asks for.
	/// </summary>
	public partial class Application
	{
		private readonly List<string> calls = new List<string>();

		public Application() : this("19.0.0.151")
		{
		}

		protected Application(string version)
		{
			Set(version, nameof(Version));
			ScriptPreferences.Version = version.Split('.')[0] + ".0";
			var language = new LanguageWithVendors { Owner = this };
			language.Set("English: USA", nameof(LanguageWithVendors.Name));
			language.Set("en_US", nameof(LanguageWithVendors.IcuLocaleName));
			TextDefaults.Set(language, nameof(TextDefault.AppliedLanguage));
			DocumentPreferences.FacingPages = true;
			DocumentPreferences.PageWidth = 612.0;
			DocumentPreferences.PageHeight = 792.0;
			DocumentPresets.AddNew(new DocumentPreset
			{
				Name = "[Default]", FacingPages = true, PageWidth = 612.0, PageHeight = 792.0, PagesPerDocument = 1,
				Top = 36.0, Bottom = 36.0, Left = 36.0, Right = 36.0, ColumnCount = 1, ColumnGutter = 12.0,
			});
		}

		public string Version => Get<string>();
		public string Name => "Page layout host (stand-in)";
		public string FullName => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "host");
		public string FilePath => AppDomain.CurrentDomain.BaseDirectory;
		public idFeatureSetOptions FeatureSet { get; set; } = idFeatureSetOptions.idRoman;

		/// <summary>The scripts run and the engine-only calls made, in order.</summary>
		public IReadOnlyList<string> RecordedCalls => calls;

		internal void RecordCall(string call) => calls.Add(call);

		/// <summary>Scripts are not run: the call is recorded and answers nothing.</summary>
		public object DoScript(object Script, idScriptLanguage Language = default, object WithArguments = null,
			idUndoModes UndoMode = default, string UndoName = "")
		{
			RecordCall("DoScript: " + Script);
			return null;
		}

		/// <summary>The host's keys for a text of its user interface (an English host's are the text itself).</summary>
		public object FindKeyStrings(string For) => new object[] { "$ID/" + For };

		public Document ActiveDocument
		{
			get => Documents.Items.LastOrDefault(d => d.Visible) ?? Documents.Items.LastOrDefault();
			set => Documents.MoveToEnd(value);
		}

		/// <summary>The book opened or added last is the active one, as in the host.</summary>
		public Book ActiveBook
		{
			get => Books.Items.LastOrDefault();
			set => Books.MoveToEnd(value);
		}

		/// <summary>Opens a saved document or book (or brings it to the front if it is open already).</summary>
		public object Open(object From, bool ShowingWindow = true, idOpenOptions OpenOption = default)
		{
			var path = Path.GetFullPath((string)From);
			if (Path.GetExtension(path).Equals(".indb", StringComparison.OrdinalIgnoreCase))
				return ActiveBook = Books.Items.FirstOrDefault(b => b.FullName == path) ?? Books.AddNew(Book.Load(path));
			var open = Documents.Items.FirstOrDefault(d => d.FullName == path);
			if (open != null && OpenOption != idOpenOptions.idOpenCopy)
				return ActiveDocument = open;
			var document = Document.Load(path);
			document.Visible = ShowingWindow;
			Documents.AddNew(document).Pages.Renumber(); // numbered on from the book's documents before it, as they are now
			return document;
		}

		public void Quit(idSaveOptions SaveOptions = idSaveOptions.idAsk)
		{
			foreach (var document in Documents.Items.ToList())
				document.Close(SaveOptions);
		}
	}
}

namespace InDesign
{
	/// <summary>The application's own interface, which the program reaches through a cast.</summary>
	public interface _Application
	{
		string Name { get; }
		string Version { get; }
		Document ActiveDocument { get; set; }
		ScriptPreference ScriptPreferences { get; }
		void Activate();
	}

	public partial class Application : _Application
	{
		/// <summary>Brings the host's window forward: the host has none here, so it is recorded.</summary>
		public void Activate() => Record(nameof(Activate));
	}
}
