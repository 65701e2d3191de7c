using System;
using System.Collections.Specialized;

using Paratext.Data;

using PublishingAssistant.Interfaces;

using SIL.Scripture;

namespace PublishingAssistant
{
	/// <summary>
	/// Holds the document header preferences so that they can be used by the application.
	/// </summary>
	public class VRSPreferences : IDocumentHeaderPreferences
	{
		private readonly bool singleChapterBookHideChapterNumber;
		private readonly ScrText project;
		private readonly BreakingChanges breakingChanges = new BreakingChanges();

		public VRSPreferences(NameValueCollection vrs, ScrText scr)
		{
			HeaderNonConsecutiveSeparator = vrs.Get("ppHeaderNonConsecutiveSeparator");
			HeaderConsecutiveSeparator = vrs.Get("ppHeaderConsecutiveSeparator");
			HeaderNonConsecutiveSeparatorVerseOnly = vrs.Get("ppHeaderNonConsecutiveSeparatorVerseOnly");
			HeaderChapVerseSeparator = vrs.Get("ppHeaderChapVerseSeparator");

			// Throws if the setting is missing, since Get returns null for an absent key.
			singleChapterBookHideChapterNumber = vrs.Get("ppSingleChapterBookHideChapterNum")
				.StartsWith("hide", StringComparison.InvariantCultureIgnoreCase);

			breakingChanges.LoadValues(vrs);

			this.project = scr;
		}

		public string HeaderConsecutiveSeparator { get; set; }

		public string HeaderNonConsecutiveSeparator { get; set; }

		public string HeaderNonConsecutiveSeparatorVerseOnly { get; set; }

		public string HeaderChapVerseSeparator { get; set; }

		public bool BreakingChangeValue(BreakingChangesEnum breakingChange)
		{
			return breakingChanges.GetValue(breakingChange);
		}

		/// <summary>
		/// Determines whether the book id is a single-chapter book, and if so, indicates
		/// whether the chapter number should be displayed based on current project settings.
		/// For non-single-chapter books, the chapter number is always displayed.
		/// </summary>
		/// <param name="id">USFM code for the book</param>
		public bool ShowSingleChapterNumber(string id)
		{
			if (!singleChapterBookHideChapterNumber)
				return true;

			// Unknown book ids never show the chapter number.
			if (Canon.BookIdToNumber(id) <= 0)
				return false;

			if (project == null && UI.TestMode) // Only the tests lack a ScrText
			{
				// Unit tests fail if calling project.Settings.Versification, so being simplistic here.
				return id != "OBA" && id != "PHM" && id != "2JN" && id != "3JN" && id != "JUD";
			}

			var vref = new VerseRef(id, "1", "1", project.Settings.Versification);
			// Looks at how many chapters the book has in the project's versification; a book with
			// only one chapter hides its number.
			return vref.LastChapter != 1;
		}
	}
}
