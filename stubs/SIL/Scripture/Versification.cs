// Replacement of outside code (the general Scripture library's versification data), written from its callers in this repo.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace SIL.Scripture
{
	/// <summary>The kinds of versification; the numbers are those a project's settings file stores.</summary>
	public enum ScrVersType
	{
		Unknown = 0,
		Original = 1,
		Septuagint = 2,
		Vulgate = 3,
		English = 4,
		RussianProtestant = 5,
		RussianOrthodox = 6
	}

	/// <summary>
	/// The data of one versification: the last verse of each chapter of each book, and the verses that map to
	/// other verses of the standard (English) versification. Read from a plain text file: a line
	/// "BOOK n1 n2 ..." gives the verse count of each chapter of the book; a line "BOOK C:V = BOOK C:V" maps a
	/// verse of this versification to the standard one; '#' starts a comment.
	/// </summary>
	public class Versification
	{
		private static readonly Regex mappingLine = new Regex(@"^([0-9A-Z]{3})\s+(\d+):(\d+)\s*=\s*([0-9A-Z]{3})\s+(\d+):(\d+)$");
		private readonly Dictionary<int, int[]> lastVerses = new Dictionary<int, int[]>();
		private readonly Dictionary<int, int> toStandard = new Dictionary<int, int>();
		private readonly Dictionary<int, int> fromStandard = new Dictionary<int, int>();

		public Versification(string name, ScrVersType type, string fullPath)
		{
			Name = name;
			Type = type;
			FullPath = fullPath ?? "";
		}

		public string Name { get; }

		public ScrVersType Type { get; }

		/// <summary>The file the data came from, or "" for data built into this library.</summary>
		public string FullPath { get; }

		/// <summary>Reads the lines of a versification file (see the class comment).</summary>
		public void Read(TextReader reader)
		{
			string line;
			int lineNum = 0;
			while ((line = reader.ReadLine()) != null)
			{
				lineNum++;
				int comment = line.IndexOf('#');
				if (comment >= 0)
					line = line.Substring(0, comment);
				line = line.Trim();
				if (line.Length == 0)
					continue;

				Match m = mappingLine.Match(line);
				if (m.Success)
				{
					int from = VerseRef.GetBBBCCCVVV(Canon.BookIdToNumber(m.Groups[1].Value), Int(m.Groups[2]), Int(m.Groups[3]));
					int to = VerseRef.GetBBBCCCVVV(Canon.BookIdToNumber(m.Groups[4].Value), Int(m.Groups[5]), Int(m.Groups[6]));
					toStandard[from] = to;
					fromStandard[to] = from;
					continue;
				}

				string[] parts = line.Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
				int book = Canon.BookIdToNumber(parts[0], false);
				if (book == 0 || !parts.Skip(1).All(p => p.All(char.IsDigit)))
					throw new FormatException($"Line {lineNum} of versification {Name} is not understood: {line}");
				lastVerses[book] = parts.Skip(1).Select(p => int.Parse(p, CultureInfo.InvariantCulture)).ToArray();
			}
		}

		private static int Int(Group g) => int.Parse(g.Value, CultureInfo.InvariantCulture);

		/// <summary>The number of chapters of a book (0 for a book this versification does not hold).</summary>
		public int GetLastChapter(int bookNum) => lastVerses.TryGetValue(bookNum, out int[] verses) ? verses.Length : 0;

		/// <summary>The last verse of a chapter (0 for a chapter this versification does not hold).</summary>
		public int GetLastVerse(int bookNum, int chapterNum) =>
			lastVerses.TryGetValue(bookNum, out int[] verses) && chapterNum >= 1 && chapterNum <= verses.Length ? verses[chapterNum - 1] : 0;

		/// <summary>The standard verse (BBBCCCVVV) for a verse of this versification.</summary>
		public int ToStandard(int bbbcccvvv) => toStandard.TryGetValue(bbbcccvvv, out int s) ? s : bbbcccvvv;

		/// <summary>The verse of this versification (BBBCCCVVV) for a standard verse.</summary>
		public int FromStandard(int bbbcccvvv) => fromStandard.TryGetValue(bbbcccvvv, out int v) ? v : bbbcccvvv;

		/// <summary>
		/// Where versifications come from. The library holds the English data; a program may install an
		/// implementation of its own (Implementation) that finds further versification files.
		/// </summary>
		public class Table
		{
			private static Table implementation = new Table();
			private readonly Dictionary<string, Versification> loaded = new Dictionary<string, Versification>(StringComparer.OrdinalIgnoreCase);

			public static Table Implementation
			{
				get => implementation;
				set => implementation = value ?? new Table();
			}

			/// <summary>The versification of a given type.</summary>
			public Versification Get(ScrVersType type) => Get(type.ToString());

			/// <summary>The versification of the given name: a loaded one, or the data of a type.</summary>
			public Versification Get(string name)
			{
				lock (loaded)
				{
					if (loaded.TryGetValue(name, out Versification versification))
						return versification;
					versification = Create(name);
					loaded[name] = versification;
					return versification;
				}
			}

			/// <summary>Reads a versification file and keeps it under the given name (the name of a type gives that type).</summary>
			public Versification Load(string fileName, string name)
			{
				var versification = new Versification(name, Enum.TryParse(name, out ScrVersType type) ? type : ScrVersType.Unknown, fileName);
				using (var reader = new StreamReader(fileName))
					versification.Read(reader);
				lock (loaded)
					loaded[name] = versification;
				return versification;
			}

			/// <summary>
			/// Makes the versification of a name that has not been loaded. The library ships only the English
			/// data (English.vrs), so every type gets the English chapter and verse counts under its own name.
			/// </summary>
			protected virtual Versification Create(string name)
			{
				if (!Enum.TryParse(name, out ScrVersType type))
					throw new ArgumentException($"Unknown versification: {name}", nameof(name));
				var versification = new Versification(type.ToString(), type, "");
				using (Stream data = typeof(Versification).Assembly.GetManifestResourceStream("SIL.Scripture.English.vrs"))
				using (var reader = new StreamReader(data))
					versification.Read(reader);
				return versification;
			}
		}
	}
}
