// Replacement of outside code: the host's project history, verse lists and interlinear setup, as far as the
// callers in this repo use them (005 ParatextWindowWithMenus).
using System.Collections.Generic;
using System.IO;
using SIL.Scripture;

namespace Paratext.Data.Repository
{
	/// <summary>The Mercurial repositories projects are shared through.</summary>
	public class Hg
	{
		public static Hg Default { get; } = new Hg();

		/// <summary>Whether the folder holds a repository (an .hg folder).</summary>
		public bool IsRepository(string directory) => Directory.Exists(Path.Combine(directory ?? "", ".hg"));
	}

	/// <summary>The history of a project.</summary>
	public static class VersioningManager
	{
		public static VersionedText Get(ScrText scrText) => new VersionedText(scrText);

		/// <summary>Whether the project keeps a history (is a repository).</summary>
		public static bool IsTextVersioned(ScrText scrText) => scrText != null && Hg.Default.IsRepository(scrText.Directory);
	}

	/// <summary>A project with history.</summary>
	public class VersionedText
	{
		public VersionedText(ScrText scrText)
		{
			ScrText = scrText;
		}

		public ScrText ScrText { get; }

		/// <summary>Marks a point in the history; no history is written here, so no point is marked (false).</summary>
		public bool Commit(string comment = null, bool ignoreIfUnchanged = true, bool showErrors = false) => false;
	}
}

namespace Paratext.Data.Find
{
	/// <summary>The kind of a verse list.</summary>
	public enum VerseListType
	{
		Find,
		AmbClash,
	}

	/// <summary>A verse in a list, with what is said of it.</summary>
	public class VerseListItem
	{
		public VerseListItem(VerseRef reference, string text)
		{
			Reference = reference;
			Text = text;
		}

		public VerseRef Reference { get; }
		public string Text { get; }
	}

	/// <summary>How a list window shows a verse list: its title and kind.</summary>
	public class DefaultVerseListHandler
	{
		public DefaultVerseListHandler(string title, VerseListType listType)
		{
			Title = title;
			ListType = listType;
		}

		public string Title { get; }
		public VerseListType ListType { get; }
	}
}

namespace Paratext.Data.Interlinear
{
	/// <summary>What an interlinear window works with, as the host's setup chose it.</summary>
	public class InterlinearSetup
	{
	}
}

namespace Paratext.Data.Checking
{
	/// <summary>The checklists of the host's checklist window.</summary>
	public enum ChecklistType
	{
		Markers,
		SectionHeadings,
		Footnotes,
		CrossReferences,
		Punctuation,
		RelativeLength,
	}
}
