// Replacement of outside code: a project's translation priorities and the passages chosen by books or by
// priority, written from the callers in this repo (005 BookChooserForm, PrioritySelectionControl,
// TranslationPrioritiesForm, NameAndDescriptionControl).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Data.ProjectProgress
{
	public static class ProjectProgressUtils
	{
		/// <summary>The language to show a name in: the interface language when there is a name in it, else English, else the first (null when there are none).</summary>
		public static string GetBestLanguage(SerializableStringDictionary namesByLanguage)
		{
			if (namesByLanguage == null || namesByLanguage.Count == 0)
				return null;
			string ui = NetLoc.Localizer.Default?.LanguageId;
			if (ui != null && namesByLanguage.ContainsKey(ui))
				return ui;
			return namesByLanguage.ContainsKey("en") ? "en" : namesByLanguage.Keys.First();
		}
	}

	/// <summary>A named priority that a project's passages can be given.</summary>
	public class TranslationPriority
	{
		public TranslationPriority(string id, string name)
		{
			Id = id;
			Name = name;
		}

		public string Id { get; }
		public string Name { get; }

		public override string ToString() => Name;
	}

	/// <summary>
	/// The priorities defined for a project, kept in TranslationPriorities.xml in its folder
	/// (&lt;TranslationPriorities&gt;&lt;Priority Id=".." Name=".."/&gt;...). Changes are written by Save.
	/// </summary>
	public class TranslationPriorities
	{
		public const string FileName = "TranslationPriorities.xml";
		private readonly string path;
		private readonly List<TranslationPriority> priorities = new List<TranslationPriority>();

		private TranslationPriorities(ScrText scrText)
		{
			path = Path.Combine(scrText.Directory, FileName);
			if (File.Exists(path))
				priorities.AddRange(XDocument.Load(path).Root.Elements("Priority")
					.Select(e => new TranslationPriority((string)e.Attribute("Id"), (string)e.Attribute("Name"))));
		}

		/// <summary>The project's priorities as its file holds them now.</summary>
		public static TranslationPriorities Get(ScrText scrText) => new TranslationPriorities(scrText);

		public IEnumerable<TranslationPriority> DefinedPriorities => priorities.ToList();

		/// <summary>Defines a new priority (with a new id).</summary>
		public TranslationPriority Add(string name)
		{
			var priority = new TranslationPriority(HexId.CreateNew().ToString().Substring(0, 8), name);
			priorities.Add(priority);
			return priority;
		}

		public void Remove(string id) => priorities.RemoveAll(p => p.Id == id);

		public void Save()
		{
			new XDocument(new XElement("TranslationPriorities", priorities.Select(p =>
				new XElement("Priority", new XAttribute("Id", p.Id), new XAttribute("Name", p.Name))))).Save(path);
		}
	}

	/// <summary>Passages chosen either as whole books or as the passages of a project that have given priorities.</summary>
	public class SelectedPassages
	{
		private readonly BookSet books;

		public SelectedPassages(BookSet books)
		{
			this.books = books;
		}

		public SelectedPassages(List<string> priorityIds, ScrText scrText)
		{
			PriorityIds = priorityIds ?? throw new ArgumentNullException(nameof(priorityIds));
			ScrText = scrText;
		}

		/// <summary>The chosen priorities (null when the passages are chosen by books).</summary>
		public IEnumerable<string> PriorityIds { get; }

		/// <summary>The project whose priorities are chosen.</summary>
		public ScrText ScrText { get; }

		/// <summary>The chosen books (null when the passages are chosen by priority).</summary>
		public static explicit operator BookSet(SelectedPassages passages) => passages?.books;
	}
}

namespace Paratext.Data.ProjectProgress
{
	/// <summary>A project's plan: the stages of work in its ProjectProgress.xml (&lt;Stage&gt; elements; none without the file).</summary>
	public class ProjectPlan
	{
		public ProjectPlan(ScrText scrText)
		{
			string file = Path.Combine(scrText.Directory, "ProjectProgress.xml");
			StageCount = File.Exists(file) ? XDocument.Load(file).Descendants("Stage").Count() : 0;
		}

		public int StageCount { get; }
	}
}
