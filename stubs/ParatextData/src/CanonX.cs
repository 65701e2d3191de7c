// Replacement of outside code: English book names by book id, written from the caller in this repo
// (011 ClsSBDocument.vb: CanonX.BookIdToName of a document's book).
using System;
using System.Collections.Generic;
using System.Linq;
using SIL.Scripture;

namespace Paratext.Data
{
	public static class CanonX
	{
		/// <summary>The English names of the books, in canon order from Genesis.</summary>
		private static readonly string[] names =
		{
			"Genesis", "Exodus", "Leviticus", "Numbers", "Deuteronomy", "Joshua", "Judges", "Ruth", "1 Samuel", "2 Samuel",
			"1 Kings", "2 Kings", "1 Chronicles", "2 Chronicles", "Ezra", "Nehemiah", "Esther", "Job", "Psalms", "Proverbs",
			"Ecclesiastes", "Song of Songs", "Isaiah", "Jeremiah", "Lamentations", "Ezekiel", "Daniel", "Hosea", "Joel", "Amos",
			"Obadiah", "Jonah", "Micah", "Nahum", "Habakkuk", "Zephaniah", "Haggai", "Zechariah", "Malachi",
			"Matthew", "Mark", "Luke", "John", "Acts", "Romans", "1 Corinthians", "2 Corinthians", "Galatians", "Ephesians",
			"Philippians", "Colossians", "1 Thessalonians", "2 Thessalonians", "1 Timothy", "2 Timothy", "Titus", "Philemon",
			"Hebrews", "James", "1 Peter", "2 Peter", "1 John", "2 John", "3 John", "Jude", "Revelation",
			"Tobit", "Judith", "Esther (Greek)", "Wisdom of Solomon", "Sirach", "Baruch", "Letter of Jeremiah",
			"Song of the Three Young Men", "Susanna", "Bel and the Dragon", "1 Maccabees", "2 Maccabees", "3 Maccabees",
			"4 Maccabees", "1 Esdras", "2 Esdras", "Prayer of Manasseh", "Psalm 151",
		};

		private static readonly Dictionary<string, string> byId = names
			.Select((name, i) => new { id = Canon.BookNumberToId(i + 1), name })
			.ToDictionary(b => b.id, b => b.name, StringComparer.OrdinalIgnoreCase);

		/// <summary>The English name of a book (the id itself for a book without one).</summary>
		public static string BookIdToName(string bookId) =>
			bookId != null && byId.TryGetValue(bookId, out string name) ? name : bookId;
	}
}

namespace Paratext.Data
{
	public static class VerseRefX
	{
		/// <summary>The reference as the user reads it: the book's name, chapter and verse ("Ruth 1:2").</summary>
		public static string ToLocalizedString(this VerseRef verseRef) =>
			NetLoc.Localizer.Str(CanonX.BookIdToName(verseRef.Book)) + " " + verseRef.Chapter +
			(verseRef.VerseNum > 0 ? ":" + verseRef.Verse : "");
	}
}
