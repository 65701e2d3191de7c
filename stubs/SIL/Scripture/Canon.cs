// Replacement of outside code (the general Scripture library's Canon), written from its callers in this repo.
using System;
using System.Collections.Generic;
using System.Linq;

namespace SIL.Scripture
{
	/// <summary>
	/// The books of the canon: maps the three-letter book ids of USFM to book numbers (GEN = 1 ... REV = 66,
	/// then the deuterocanon and the extra material) and back.
	/// </summary>
	public static class Canon
	{
		private static readonly string[] bookIds =
		{
			"GEN", "EXO", "LEV", "NUM", "DEU", "JOS", "JDG", "RUT", "1SA", "2SA", "1KI", "2KI", "1CH", "2CH", "EZR", "NEH",
			"EST", "JOB", "PSA", "PRO", "ECC", "SNG", "ISA", "JER", "LAM", "EZK", "DAN", "HOS", "JOL", "AMO", "OBA", "JON",
			"MIC", "NAM", "HAB", "ZEP", "HAG", "ZEC", "MAL",
			"MAT", "MRK", "LUK", "JHN", "ACT", "ROM", "1CO", "2CO", "GAL", "EPH", "PHP", "COL", "1TH", "2TH", "1TI", "2TI",
			"TIT", "PHM", "HEB", "JAS", "1PE", "2PE", "1JN", "2JN", "3JN", "JUD", "REV",
			"TOB", "JDT", "ESG", "WIS", "SIR", "BAR", "LJE", "S3Y", "SUS", "BEL", "1MA", "2MA", "3MA", "4MA", "1ES", "2ES",
			"MAN", "PS2", "ODA", "PSS", "JSA", "JDB", "TBS", "SST", "DNT", "BLT",
			"XXA", "XXB", "XXC", "XXD", "XXE", "XXF", "XXG", "FRT", "BAK", "OTH", "3ES", "EZA", "5EZ", "6EZ", "INT", "CNC",
			"GLO", "TDX", "NDX", "DAG", "PS3", "2BA", "LBA", "JUB", "ENO", "1MQ", "2MQ", "3MQ", "REP", "4BA", "LAO"
		};

		/// <summary>Books that are not Scripture text: extra material, front and back matter, glossary and indexes.</summary>
		private static readonly HashSet<string> nonCanonicalIds = new HashSet<string>
		{
			"XXA", "XXB", "XXC", "XXD", "XXE", "XXF", "XXG", "FRT", "BAK", "OTH", "INT", "CNC", "GLO", "TDX", "NDX"
		};

		private static readonly Dictionary<string, int> bookNumbers = bookIds
			.Select((id, i) => new { id, num = i + 1 })
			.ToDictionary(b => b.id, b => b.num, StringComparer.Ordinal);

		/// <summary>Number of the first book (Genesis).</summary>
		public const int FirstBook = 1;

		/// <summary>Number of the last book the canon knows.</summary>
		public static int LastBook => bookIds.Length;

		/// <summary>The ids of the extra books XXA-XXG.</summary>
		public static IEnumerable<string> ExtraBooks => bookIds.Where(id => id.StartsWith("XX", StringComparison.Ordinal));

		/// <summary>A new set holding every book of the canon.</summary>
		public static BookSet AllBooks => new BookSet(FirstBook, LastBook);

		/// <summary>A new set holding the books of Scripture text (see IsCanonical).</summary>
		public static BookSet ScriptureBooks
		{
			get
			{
				var set = new BookSet();
				for (int num = FirstBook; num <= LastBook; num++)
				{
					if (IsCanonical(num))
						set.Add(num);
				}
				return set;
			}
		}

		/// <summary>The id of a book number, or "" when the number names no book.</summary>
		public static string BookNumberToId(int number) => BookNumberToId(number, "");

		/// <summary>The id of a book number, or errorValue when the number names no book.</summary>
		public static string BookNumberToId(int number, string errorValue) =>
			number >= FirstBook && number <= bookIds.Length ? bookIds[number - 1] : errorValue;

		/// <summary>The number of a book id, or 0 when the id names no book.</summary>
		public static int BookIdToNumber(string id) => BookIdToNumber(id, true);

		/// <summary>The number of a book id, or 0 when the id names no book. With ignoreCase, "mat" is MAT.</summary>
		public static int BookIdToNumber(string id, bool ignoreCase)
		{
			if (string.IsNullOrEmpty(id))
				return 0;
			id = id.Trim();
			if (ignoreCase)
				id = id.ToUpperInvariant();
			return bookNumbers.TryGetValue(id, out int num) ? num : 0;
		}

		public static bool IsBookIdValid(string id) => BookIdToNumber(id, false) != 0;

		/// <summary>True for a book of Scripture text; false for extra material, front/back matter and unknown books.</summary>
		public static bool IsCanonical(int number) =>
			number >= FirstBook && number <= bookIds.Length && !nonCanonicalIds.Contains(bookIds[number - 1]);

		public static bool IsCanonical(string id) => IsCanonical(BookIdToNumber(id));
	}
}
