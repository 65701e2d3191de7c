/*
 * Formats the book, chapter and verse parts of a reference range for headers, footers and chapter
 * titles, using a first and a last reference fixed at construction. Each public method parses its
 * options into a range choice (f for first, l for last, r for range) and a name style. It then
 * shows one end of the range, or joins both ends with separators taken from the header
 * preferences. The combined methods build on B, C and V, and they call themselves again with "f"
 * or "l" prefixed to split a range into its two ends. Empty or non-positive numbers display as
 * empty, and DisplaySeparator then drops the separator in front of them.
 */
using System;
using System.Collections.Generic;
using SIL.Scripture;
using PublishingAssistant.Interfaces;
using PublishingAssistant.NumberScripts;

namespace PublishingAssistant.Headers
{
	public class CustomReferenceInterpreter
	{
		readonly IDocumentHeaderPreferences docPreferences;

		readonly string firstBookHeader;
		readonly string lastBookHeader;
		readonly DocBookNameInfo firstBookNameInfo;
		readonly DocBookNameInfo lastBookNameInfo;
		readonly string firstChapter;
		readonly string lastChapter;
		readonly string firstVerse;
		readonly string lastVerse;
		readonly bool isLeft;
		readonly CustomScriptData scripts;

		public CustomReferenceInterpreter(string firstBookHeader, string lastBookHeader, string firstChapter, string lastChapter, string firstVerse, string lastVerse, PADocPreferences docPreferences, bool isLeft)
		{
			this.firstBookHeader = firstBookHeader;
			this.lastBookHeader = lastBookHeader;
			this.firstChapter = firstChapter;
			this.lastChapter = lastChapter;
			this.firstVerse = firstVerse;
			this.lastVerse = lastVerse;
			this.docPreferences = docPreferences;
			this.isLeft = isLeft;
			// Number conversion uses the same preferences that supply the separators.
			scripts = new CustomScriptData(docPreferences);
			// Each end's book name info is looked up by its header text.
			firstBookNameInfo = docPreferences.BookNameInfos.BookNameInfo(firstBookHeader);
			lastBookNameInfo = docPreferences.BookNameInfos.BookNameInfo(lastBookHeader);
		}

		/// <summary>
		/// This constructor is for chapter titles. It covers a single book (found by its code; its
		/// header text names it) and chapter, and no verse, which makes every verse display empty.
		/// </summary>
		public CustomReferenceInterpreter(string bookCode, string bookHeader, string chapter, Dictionary<string, string> vrs, DocBookNameData testingBookNames, Job job)
		{
			firstBookHeader = bookHeader;
			lastBookHeader = bookHeader;
			firstChapter = chapter;
			lastChapter = chapter;
			firstVerse = "";
			lastVerse = "";
			isLeft = true;
			scripts = new CustomScriptData(vrs);
			// Only in test mode may job be null; otherwise job's ScrText feeds the preferences.
			if (UI.TestMode && job == null)
			{
				docPreferences = new VRSPreferences(vrs, null);
			}
			else
			{
				docPreferences = new VRSPreferences(vrs, job.ScrText);
			}
			DocBookNameData bookNames;
			// When no book names are passed in, they are unpacked from the "ppBookNameInfos" entry
			// of vrs.
			if (testingBookNames == null)
			{
				bookNames = new DocBookNameData();
				bookNames.UnpackDocBookNamesMetaData(vrs["ppBookNameInfos"]);
			}
			else
			{
				bookNames = testingBookNames;
			}
			firstBookNameInfo = bookNames.BookNameInfo(bookCode);
			// Both ends share one book name info, so there is only one book to name.
			lastBookNameInfo = firstBookNameInfo;
		}

		// <b
		public string B(string options)
		{
			string rangeOption;
			string nameOption;
			ParseBookOptions(options, out rangeOption, out nameOption);
			if (rangeOption == "f")
			{
				return DisplayBook(firstBookNameInfo, nameOption);
			}
			if (rangeOption == "l")
			{
				return DisplayBook(lastBookNameInfo, nameOption);
			}
			// A range within one book shows its name only once, even with the r option.
			if (firstBookHeader == lastBookHeader)
			{
				return DisplayBook(firstBookNameInfo, nameOption);
			}
			// Figure spaces (U+2007) surround the separator between two different books, while
			// chapter and verse ranges use zero-width spaces (U+200B).
			return DisplayBook(firstBookNameInfo, nameOption) + "\u2007" + docPreferences.HeaderNonConsecutiveSeparator + "\u2007" + DisplayBook(lastBookNameInfo, nameOption);
		}

		// <v
		public string V(string options)
		{
			string rangeOption;
			string nameOption;
			ParseBookOptions(options, out rangeOption, out nameOption);
			if (rangeOption == "f")
			{
				return DisplayVerse(firstVerse);
			}
			if (rangeOption == "l")
			{
				return DisplayVerse(lastVerse);
			}
			if (firstVerse == lastVerse)
			{
				return DisplayVerse(firstVerse);
			}
			// Example: verses 4 and 5 are joined with HeaderConsecutiveSeparator, while 4 and 9,
			// or any pair that is not numeric, use HeaderNonConsecutiveSeparatorVerseOnly.
			if (Follows(firstVerse, lastVerse))
			{
				return DisplayVerse(firstVerse) + "\u200B" + docPreferences.HeaderConsecutiveSeparator + "\u200B" + DisplayVerse(lastVerse);
			}
			return DisplayVerse(firstVerse) + "\u200B" + docPreferences.HeaderNonConsecutiveSeparatorVerseOnly + "\u200B" + DisplayVerse(lastVerse);
		}

		// <bcv
		public string BCV(string options)
		{
			string rangeOption;
			string nameOption;
			ParseBookOptions(options, out rangeOption, out nameOption);
			// B and CV parse the same options, so in f or l mode they both pick the same end of
			// the range.
			if (rangeOption == "f")
			{
				return B(options) + DisplaySeparator("\u2007", CV(options));
			}
			if (rangeOption == "l")
			{
				return B(options) + DisplaySeparator("\u2007", CV(options));
			}
			if (firstBookHeader == lastBookHeader)
			{
				return B(options) + DisplaySeparator("\u2007", CV(options));
			}
			// With different books, each end becomes a full reference. For example, nameOption "a"
			// produces the calls BCV("fa") and BCV("la").
			return BCV("f" + nameOption) + "\u2007" + docPreferences.HeaderNonConsecutiveSeparator + "\u2007" + BCV("l" + nameOption);
		}

		// <bc
		public string BC(string options)
		{
			string rangeOption;
			string nameOption;
			ParseBookOptions(options, out rangeOption, out nameOption);
			if (rangeOption == "f")
			{
				if (ShowChapter(options))
				{
					return B(options) + DisplaySeparator("\u2007", C(options));
				}
				else
				{
					return B(options);
				}
			}
			if (rangeOption == "l")
			{
				if (ShowChapter(options))
				{
					return B(options) + DisplaySeparator("\u2007", C(options));
				}
				else
				{
					return B(options);
				}
			}
			if (firstBookHeader == lastBookHeader)
			{
				// ShowChapter needs an f or l option, so the shared book is checked through its
				// first end; passing a bare r would make ShowChapter throw.
				if (ShowChapter("f" + nameOption))
				{
					return B(options) + DisplaySeparator("\u2007", C(options));
				}
				else
				{
					return B(options);
				}
			}
			// With different books, each end shows its own book and chapter, joined by the
			// non-consecutive separator between figure spaces.
			return BC("f" + nameOption) + "\u2007" + docPreferences.HeaderNonConsecutiveSeparator + "\u2007" + BC("l" + nameOption);
		}

		// <cv
		public string CV(string options)
		{
			string rangeOption;
			string nameOption;
			ParseBookOptions(options, out rangeOption, out nameOption);
			if (rangeOption == "f")
			{
				if (ShowChapter(options))
				{
					return C(options) + DisplaySeparator(docPreferences.HeaderChapVerseSeparator, V(options));
				}
				else
				{
					return V(options);
				}
			}
			if (rangeOption == "l")
			{
				if (ShowChapter(options))
				{
					return C(options) + DisplaySeparator(docPreferences.HeaderChapVerseSeparator, V(options));
				}
				else
				{
					return V(options);
				}
			}
			// Within one chapter, the chapter shows once and is followed by the verse range that V
			// builds. For example, chapter 3 with verses 4 and 9 gives 3, the chapter-verse
			// separator, then 4, the separator, 9.
			if (firstChapter == lastChapter)
			{
				if (ShowChapter("f" + nameOption))
				{
					return C(options) + DisplaySeparator(docPreferences.HeaderChapVerseSeparator, V(options));
				}
				return V(options);
			}
			// Across chapters, each end is a full chapter-verse pair. If the last end displays as
			// empty, DisplaySeparator drops the joiner.
			return CV("f" + nameOption) + DisplaySeparator("\u200B" + docPreferences.HeaderNonConsecutiveSeparator + "\u200B", CV("l" + nameOption));
		}

		// <c
		public string C(string options)
		{
			string rangeOption;
			string nameOption;
			ParseBookOptions(options, out rangeOption, out nameOption);
			if (rangeOption == "f")
			{
				if (ShowChapter(options))
				{
					return DisplayChapter(firstChapter);
				}
				else
				{
					return "";
				}
			}
			if (rangeOption == "l")
			{
				if (ShowChapter(options))
				{
					return DisplayChapter(lastChapter);
				}
				else
				{
					return "";
				}
			}
			// If the preferences hide the chapter number for this book and the range stays within
			// that one book, no chapter is shown at all.
			if (firstBookHeader == lastBookHeader && !ShowChapter("f" + nameOption))
			{
				return "";
			}
			if (firstChapter == lastChapter)
			{
				return DisplayChapter(firstChapter);
			}
			if (Follows(firstChapter, lastChapter))
			{
				return DisplayChapter(firstChapter) + "\u200B" + docPreferences.HeaderConsecutiveSeparator + "\u200B" + DisplayChapter(lastChapter);
			}
			return DisplayChapter(firstChapter) + "\u200B" + docPreferences.HeaderNonConsecutiveSeparator + "\u200B" + DisplayChapter(lastChapter);
		}

		/// <summary>
		/// Only f and l name a book to ask about. Callers pass options that already resolve to f or
		/// l, or they prefix "f".
		/// </summary>
		private bool ShowChapter(string options)	// used by <c, <cv, and <bc
		{
			string rangeOption;
			string nameOption;
			ParseBookOptions(options, out rangeOption, out nameOption);
			if (rangeOption == "f")
			{
				return docPreferences.ShowSingleChapterNumber(firstBookNameInfo.Code);
			}
			if (rangeOption == "l")
			{
				return docPreferences.ShowSingleChapterNumber(lastBookNameInfo.Code);
			}
			throw new NotSupportedException("Unknown chapter range.");
		}

		/// <summary>
		/// <f
		/// <l
		/// <r
		/// places no letter in format string: hasFRL[True] (isLeft is stored in hasFRL[False]) otherwise 'f', 'l', or 'r'
		/// <a (abbreviation)
		/// <c (long)
		/// <h (default)
		/// <s (short)
		/// places no letter in format string: hasAHSC[False] otherwise 'a', 'h', 's', or 'c'
		/// </summary>
		/// <param name="options"></param>
		/// <param name="rangeOption">'f', 'l', or 'r'</param>
		/// <param name="nameOption">'a', 'h', 's', or 'c'</param>
		void ParseBookOptions(string options, out string rangeOption, out string nameOption)
		{
			// With no range letter, a left page defaults to its first reference and a right page
			// to its last.
			rangeOption = isLeft ? "f" : "l";
			// Any matching character anywhere in options counts. Range letters are checked in the
			// order f, l, r, so "fl" means f; name letters are checked in the order a, c, h, s.
			if (options.Contains("f"))
			{
				rangeOption = "f";
			}
			else if (options.Contains("l"))
			{
				rangeOption = "l";
			}
			else if (options.Contains("r"))
			{
				rangeOption = "r";
			}
			if (options.Contains("a"))
			{
				nameOption = "a";
			}
			else if (options.Contains("c"))
			{
				nameOption = "c";
			}
			else if (options.Contains("h"))
			{
				nameOption = "h";
			}
			else if (options.Contains("s"))
			{
				nameOption = "s";
			}
			else
			{
				nameOption = "h";	// default is Header
			}
		}

		static string DisplayBook(DocBookNameInfo bookNameInfo, string nameOption)
		{
			if (nameOption.Contains("a"))
			{
				return bookNameInfo.Abbreviation;
			}
			if (nameOption.Contains("c"))
			{
				return bookNameInfo.LongName;
			}
			if (nameOption.Contains("s"))
			{
				return bookNameInfo.ShortName;
			}
			return bookNameInfo.DefaultHeader;
		}


		string DisplayVerse(string verse)
		{
			// No number, or one of zero or below, means "none" and displays as empty, which in turn
			// removes the separator in DisplaySeparator.
			if (IsNone(verse))
			{
				return "";
			}
			return scripts.ConvertVerseNumber(verse);
		}

		string DisplayChapter(string chapter)
		{
			if (IsNone(chapter))
			{
				return "";
			}
			return scripts.ConvertChapterNumber(chapter);
		}

		/// <summary>
		/// Example: "", "0" and "-1" are none, but a string that is not numeric, such as "12a", is
		/// not none and goes on to number conversion.
		/// </summary>
		static bool IsNone(string number) => string.IsNullOrEmpty(number) || int.TryParse(number, out var n) && n <= 0;

		// True when both are numbers and the last is the next one, such as 4 and 5.
		static bool Follows(string first, string last) => int.TryParse(first, out var f) && int.TryParse(last, out var l) && l == f + 1;

		static string DisplaySeparator(string separator, string following)
		{
			// An empty following part also drops its separator, so a missing verse leaves just the
			// chapter with no separator hanging after it.
			return following == "" ? "" : separator + following;
		}
	}
}
