// Replacement of outside code (the general Scripture library's VerseRef), written from its callers in this repo.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace SIL.Scripture
{
	/// <summary>
	/// A Scripture reference: book, chapter and verse in a versification, written like "MAT 5:3". The verse part
	/// may be a range ("3-5"), a list ("3,5") or carry a segment letter ("3a").
	/// </summary>
	public struct VerseRef : IComparable<VerseRef>, IEquatable<VerseRef>
	{
		private static readonly Regex referencePattern = new Regex(@"^\s*([0-9A-Za-z]{3})\s+(-?\d+)(?::\s*(\d+[^\s]*))?\s*$");
		private static readonly Regex versePartPattern = new Regex(@"^(\d+)([^\d-]*)(?:-(\d+)([^\d]*))?$");

		private int bookNum;
		private int chapterNum;
		private int verseNum;
		private string verse; // the verse text when it is more than the number (a range, list or segment)
		private ScrVers versification;

		public VerseRef(int bookNum, int chapterNum, int verseNum, ScrVers versification = null)
		{
			this.bookNum = bookNum;
			this.chapterNum = chapterNum;
			this.verseNum = verseNum;
			verse = null;
			this.versification = versification;
		}

		public VerseRef(string book, string chapter, string verse, ScrVers versification = null)
			: this(Canon.BookIdToNumber(book), 0, 0, versification)
		{
			Chapter = chapter;
			Verse = verse;
		}

		/// <summary>A reference from its number BBBCCCVVV (book * 1000000 + chapter * 1000 + verse).</summary>
		public VerseRef(int bbbcccvvv, ScrVers versification = null)
			: this(bbbcccvvv / 1000000, bbbcccvvv / 1000 % 1000, bbbcccvvv % 1000, versification)
		{
		}

		/// <summary>A reference from its text, like "MAT 5:3" or "GEN 1:1-3"; a text without a verse is verse 0.</summary>
		public VerseRef(string text, ScrVers versification = null) : this(0, 0, 0, versification)
		{
			Parse(text);
		}

		public VerseRef(VerseRef from) => this = from;

		public VerseRef Clone() => this;

		/// <summary>The plain reference (a copy), as VerseControl.VerseRef is handed on.</summary>
		public VerseRef ToVerseRef() => this;

		/// <summary>Sets book, chapter and verse from a text like "MAT 5:3" or "GEN 1:1-3"; a text without a verse is verse 0.</summary>
		public void Parse(string text)
		{
			Match m = referencePattern.Match(text ?? "");
			if (!m.Success || Canon.BookIdToNumber(m.Groups[1].Value) == 0)
				throw new ArgumentException($"Not a Scripture reference: \"{text}\"", nameof(text));
			bookNum = Canon.BookIdToNumber(m.Groups[1].Value);
			Chapter = m.Groups[2].Value;
			Verse = m.Groups[3].Success ? m.Groups[3].Value : "0";
		}

		internal static int GetBBBCCCVVV(int bookNum, int chapterNum, int verseNum) =>
			bookNum * 1000000 + chapterNum * 1000 + verseNum;

		public string Book
		{
			get => Canon.BookNumberToId(bookNum);
			set => bookNum = Canon.BookIdToNumber(value);
		}

		public int BookNum
		{
			get => bookNum;
			set => bookNum = value;
		}

		public string Chapter
		{
			get => chapterNum.ToString(CultureInfo.InvariantCulture);
			set => chapterNum = int.TryParse(value, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out int num) ? num : -1;
		}

		public int ChapterNum
		{
			get => chapterNum;
			set => chapterNum = value;
		}

		/// <summary>The verse part as text: the number, or the range, list or segment it was given as.</summary>
		public string Verse
		{
			get => verse ?? verseNum.ToString(CultureInfo.InvariantCulture);
			set
			{
				value = value?.Trim() ?? "";
				Match m = Regex.Match(value, @"^\d+");
				verseNum = m.Success ? int.Parse(m.Value, CultureInfo.InvariantCulture) : -1;
				verse = m.Success && m.Length == value.Length ? null : value;
			}
		}

		/// <summary>The (first) verse number; setting it drops a range, list or segment.</summary>
		public int VerseNum
		{
			get => verseNum;
			set
			{
				verseNum = value;
				verse = null;
			}
		}

		public ScrVers Versification
		{
			get => versification;
			set => versification = value;
		}

		public int BBBCCC => bookNum * 1000 + chapterNum;

		public int BBBCCCVVV => GetBBBCCCVVV(bookNum, chapterNum, verseNum);

		/// <summary>BBBCCCVVV as nine digits followed by the segment of the (first) verse, e.g. "040005003a"; orders as text.</summary>
		public string BBBCCCVVVS =>
			BBBCCCVVV.ToString("000000000", CultureInfo.InvariantCulture) + (VerseParts(Verse).FirstOrDefault()?.Item2 ?? "");

		/// <summary>The number of chapters of the book in the versification (English when none is set).</summary>
		public int LastChapter => (versification ?? ScrVers.English).GetLastChapter(bookNum);

		/// <summary>The last verse number that the verse part names: 7 for "5-7", the verse number for a single verse.</summary>
		public int LastVerse => VerseParts(Verse).Where(p => p != null).Select(p => p.Item3).DefaultIfEmpty(verseNum).Max();

		/// <summary>True for a reference whose book, chapter and verse were never set (a versification alone may be).</summary>
		public bool IsDefault => bookNum == 0 && chapterNum == 0 && verseNum == 0 && verse == null;

		/// <summary>True when the verse part is a range or a list.</summary>
		private bool HasMultiple => verse != null && (verse.Contains('-') || verse.Contains(','));

		/// <summary>
		/// True when the book exists and the chapter and every verse named lie within the versification (English
		/// when none is set); verse 0 (the text before verse 1) is valid.
		/// </summary>
		public bool Valid
		{
			get
			{
				if (!Canon.IsBookIdValid(Book) || chapterNum < 1)
					return false;
				ScrVers vers = versification ?? ScrVers.English;
				if (chapterNum > vers.GetLastChapter(bookNum))
					return false;
				int lastVerse = vers.GetLastVerse(bookNum, chapterNum);
				return VerseParts(Verse).All(p => p != null && p.Item1 >= 0 && p.Item1 <= p.Item3 && p.Item3 <= lastVerse);
			}
		}

		/// <summary>Each single verse that the verse part names, in order (the reference itself when it names one).</summary>
		public IEnumerable<VerseRef> AllVerses() => AllVerses(false);

		/// <summary>
		/// Each single verse that the verse part names (the reference itself when it names one): in the order the
		/// text lists them with specifiedOrder, else sorted.
		/// </summary>
		public IEnumerable<VerseRef> AllVerses(bool specifiedOrder)
		{
			if (!HasMultiple)
				return new[] { Clone() };
			var verses = new List<VerseRef>();
			foreach (Tuple<int, string, int, string> part in VerseParts(verse).Where(p => p != null))
			{
				if (part.Item1 == part.Item3)
				{
					VerseRef single = Clone();
					single.Verse = part.Item1.ToString(CultureInfo.InvariantCulture) + part.Item2;
					verses.Add(single);
					continue;
				}
				for (int v = part.Item1; v <= part.Item3; v++)
				{
					VerseRef single = Clone();
					single.VerseNum = v;
					verses.Add(single);
				}
			}
			return specifiedOrder ? verses : verses.OrderBy(v => v).ToList();
		}

		/// <summary>Moves to the next verse, going on to the next chapter or book at the end of one.</summary>
		public void NextVerse()
		{
			ScrVers vers = versification ?? ScrVers.English;
			int next = LastVerse + 1;
			if (next <= vers.GetLastVerse(bookNum, chapterNum))
			{
				VerseNum = next;
				return;
			}
			int nextBook = bookNum, nextChapter = chapterNum + 1;
			while (nextChapter > vers.GetLastChapter(nextBook) && nextBook < Canon.LastBook)
			{
				nextBook++;
				nextChapter = 1;
			}
			bookNum = nextBook;
			chapterNum = nextChapter;
			VerseNum = 1;
		}

		/// <summary>Keeps only the (first) verse number, dropping a range, list or segment.</summary>
		public void Simplify()
		{
			VerseNum = verseNum;
		}

		/// <summary>True when both references name the same book and chapter and share a verse.</summary>
		public bool OverlapsAny(VerseRef other) =>
			bookNum == other.bookNum && chapterNum == other.chapterNum && AreOverlappingVersesRanges(Verse, other.Verse);

		/// <summary>
		/// True when two verse parts ("3", "3-5", "3,7", "4a") share a verse. Different segments of one verse
		/// ("4a" and "4b") do not overlap.
		/// </summary>
		public static bool AreOverlappingVersesRanges(string verse1, string verse2)
		{
			foreach (var a in VerseParts(verse1).Where(p => p != null))
			{
				foreach (var b in VerseParts(verse2).Where(p => p != null))
				{
					if (a.Item1 > b.Item3 || b.Item1 > a.Item3)
						continue;
					bool bothSingleSegments = a.Item1 == a.Item3 && b.Item1 == b.Item3 && a.Item2 != "" && b.Item2 != "";
					if (bothSingleSegments && a.Item2 != b.Item2)
						continue;
					return true;
				}
			}
			return false;
		}

		/// <summary>The parts of a verse text, each (first verse, its segment, last verse, its segment); null for a part that is not understood.</summary>
		private static IEnumerable<Tuple<int, string, int, string>> VerseParts(string verseText)
		{
			foreach (string part in (verseText ?? "").Split(','))
			{
				Match m = versePartPattern.Match(part.Trim());
				if (!m.Success)
				{
					yield return null;
					continue;
				}
				int first = int.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture);
				int last = m.Groups[3].Success ? int.Parse(m.Groups[3].Value, CultureInfo.InvariantCulture) : first;
				string lastSegment = m.Groups[3].Success ? m.Groups[4].Value : m.Groups[2].Value;
				yield return Tuple.Create(first, m.Groups[2].Value, last, lastSegment);
			}
		}

		/// <summary>
		/// Moves the reference into another versification, through the standard (English) numbering that both
		/// versifications map their verses to. A single verse keeps its segment; a range becomes its first verse.
		/// A reference outside the numbering (a negative chapter or verse) keeps its numbers.
		/// </summary>
		public void ChangeVersification(ScrVers newVersification)
		{
			if (chapterNum < 0 || verseNum < 0)
			{
				versification = newVersification ?? versification;
				return;
			}
			string segment = HasMultiple ? "" : Regex.Replace(Verse, @"^\d+", "");
			SetMapped(MapTo(newVersification, BBBCCCVVV), newVersification);
			if (segment.Length > 0)
				Verse = VerseNum.ToString(CultureInfo.InvariantCulture) + segment;
		}

		/// <summary>
		/// Like ChangeVersification, but a range keeps its span: both ends are mapped, and when they land in one
		/// chapter the result is the range between them (else the first verse).
		/// </summary>
		public void ChangeVersificationWithRanges(ScrVers newVersification)
		{
			if (!HasMultiple || chapterNum < 0)
			{
				ChangeVersification(newVersification);
				return;
			}
			int first = MapTo(newVersification, BBBCCCVVV);
			int last = MapTo(newVersification, GetBBBCCCVVV(bookNum, chapterNum, LastVerse));
			SetMapped(first, newVersification);
			if (last / 1000 == first / 1000 && last % 1000 > first % 1000)
				Verse = $"{first % 1000}-{last % 1000}";
		}

		private int MapTo(ScrVers newVersification, int bbbcccvvv)
		{
			ScrVers from = versification ?? ScrVers.English;
			return newVersification == null || from == newVersification ? bbbcccvvv : newVersification.FromStandard(from.ToStandard(bbbcccvvv));
		}

		private void SetMapped(int bbbcccvvv, ScrVers newVersification)
		{
			bookNum = bbbcccvvv / 1000000;
			chapterNum = bbbcccvvv / 1000 % 1000;
			VerseNum = bbbcccvvv % 1000;
			versification = newVersification ?? versification;
		}

		/// <summary>The reference as text, like "MAT 5:3".</summary>
		public string Text => $"{Book} {Chapter}:{Verse}";

		public override string ToString() => Text;

		public bool Equals(VerseRef other) =>
			bookNum == other.bookNum && chapterNum == other.chapterNum && verseNum == other.verseNum &&
			verse == other.verse && (versification ?? ScrVers.English) == (other.versification ?? ScrVers.English);

		public override bool Equals(object obj) => obj is VerseRef other && Equals(other);

		public override int GetHashCode() => BBBCCCVVV ^ (verse?.GetHashCode() ?? 0);

		public static bool operator ==(VerseRef a, VerseRef b) => a.Equals(b);

		public static bool operator !=(VerseRef a, VerseRef b) => !a.Equals(b);

		/// <summary>Orders by book, chapter and verse number, then by the verse text.</summary>
		public int CompareTo(VerseRef other)
		{
			int result = BBBCCCVVV.CompareTo(other.BBBCCCVVV);
			return result != 0 ? result : string.CompareOrdinal(Verse, other.Verse);
		}

		public static bool operator <(VerseRef a, VerseRef b) => a.CompareTo(b) < 0;

		public static bool operator >(VerseRef a, VerseRef b) => a.CompareTo(b) > 0;
	}
}
