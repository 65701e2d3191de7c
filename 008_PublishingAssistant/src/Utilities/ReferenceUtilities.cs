using System;
using System.Collections.Generic;
using System.Linq;
using PublishingAssistant.Extensions;
using SIL.Scripture;
using PublishingAssistant.Interfaces;
using PublishingAssistant.NumberScripts;
using InD = InDesign;
using Paratext.Data;

namespace PublishingAssistant.Utilities
{
	public static class ReferenceUtilities
	{
		/// <summary>
		/// Convert a hidden chapter tag to an Absolute BT reference. We can also find a second entry after a backslash; indicates PubVerseAddress for note callers
		/// The reference can be a range, but the returned reference is one verseRef (and possibly an overlap with the previous chapter).
		/// </summary>
		/// <param name="hiddenChapter">42|2-5|LUK\BT.9.55-56</param>
		/// <param name="versification">project versification</param>
		/// <param name="docName">book file name</param>
		public static VerseRef HiddenChapterToVerseRef(ref string hiddenChapter, ScrVers versification,
			string docName)
		{
			// The input is "chapter|verse|book", optionally followed by a backslash and a caller
			// entry, e.g. "42|2-5|LUK\BT.9.55-56".
			var split = hiddenChapter;
			string[] callerSeparatedByBackslash = null;
			if (split.Contains("\\"))
			{
				callerSeparatedByBackslash = split.Split('\\');
				split = callerSeparatedByBackslash[0];
			}
			var cleanSplit = split.Split("|".ToCharArray());
			if (cleanSplit.Length != 3)
			{
				string markerBTCallerParameterEntry = "";
				if (callerSeparatedByBackslash != null)
				{
					markerBTCallerParameterEntry = callerSeparatedByBackslash[1];
				}
				// Example hidden marker showing "42|2-end|L  K\BT.5.12-14"
				InvalidPADataException.InvalidHiddenChapter(split, markerBTCallerParameterEntry);
			}

			// When the third field is not a book name, the book is taken from characters 2–4 of
			// docName. hiddenChapter is then rewritten, which is why it is passed by ref.
			if (Paratext.Data.CanonX.BookNameToNumber(cleanSplit[2]) == 0)
			{// This project's style of markers does not include book abbreviations for each chapter tag. Infer the name from the Story's book name.
				cleanSplit[2] = Paratext.Data.CanonX.BookIdToName(docName.Substring(2, 3));
				hiddenChapter = string.Join("|", cleanSplit);
			}

			// This changes only the parsed copy. hiddenChapter keeps "-1".
			if (cleanSplit[0] == "-1")
			{
				// A chapter of -1 marks the start of the book.
				cleanSplit[0] = "1";
			}

			// Since we potentially changed hiddenChapter, put the pubVerseMarker backslash code back onto the string.
			if (callerSeparatedByBackslash != null && !hiddenChapter.Contains("\\"))
			{
				hiddenChapter = hiddenChapter + "\\" + callerSeparatedByBackslash[1];
			}

			var primaryTagVerseRef = new VerseRef(
				Paratext.Data.CanonX.BookNameToNumber(cleanSplit[2]),
				Convert.ToInt32(cleanSplit[0]),
				ParseUtilities.ParseFirstVerse(cleanSplit[1]),
				versification
				);
			return primaryTagVerseRef;
		}

		public static bool BookSetContainsScripture(BookSet bs)
		{
			return bs.SelectedBookNumbers.Any(Canon.IsCanonical);
		}

		/// <summary>
		/// Given a noteTextStyleRange in a main Story (not within a footnote), and the zzHideChapHere ranges from the main story,
		/// Returns the text contents of the preceding hidden chapter, or the final hidden chapter if no preceding hidden chapter found.
		/// "if noteTSR comes after the hidden chapter its OK. Input the story,
		/// Find the last previous textstylerange that has a paragraph style of zzHideChapHere. return the contents."
		/// Returns "" if no hidden chapters are found.
		/// </summary>
		/// <param name="noteTsr">The note in the main story, being currently processed for reference calculations</param>
		/// <param name="hiddenChaptersInStory">All of the hidden chapter text styles ranges in the current main story</param>
		public static string GetPreviousReference(InD.TextStyleRange noteTsr, List<InD.TextStyleRange> hiddenChaptersInStory)
		{
			if (hiddenChaptersInStory.Count > 0)
			{
				bool bFoundReference = false;
				var i = 0;
				// The list is assumed to be in story order by Index. The note is matched to the
				// hidden chapter just before the first one at or after it; if that is the first
				// one, the first one is returned.
				while (i < hiddenChaptersInStory.Count && !bFoundReference)
				{
					if (noteTsr.Index <= hiddenChaptersInStory[i].Index)
					{
						bFoundReference = true;
						if (i > 0)
							return hiddenChaptersInStory[i - 1].IDContents();
						else
							return hiddenChaptersInStory[i].IDContents();
					}
					i++;
				}
				// The note comes after all hidden chapters
				return hiddenChaptersInStory.Last().IDContents();
			}
			// Hopefully this doesn't result in an incorrect reference for footnotes.
			return "";
		}

		// LocalizeReference and UnlocalizeReference are used when a document stylesheet is used to hard-code zzHeaderPageRefHere or zzNoteHere. Convert to localize.
		// Reference should be in the form 42|1|END (PubChapVerse3) and the separator should be '|' PubHeaderChapVerseSeparator. For others (that like the dots like this : 42.1.END, separator will be '.'.

		// This method is only used on hard-coded paragraph styles. If the docNames that use these languages are localized (Greek or Gujarati) then that docName should
		// be in PubBookNaming table. Using this "if language is that of writing system", is a backup approach.

		public static string LocalizeReference(string reference, IDocPreferences docPrefs)
		{
			// Hard coded for documents using the hard coded code chars in Greek or Gujarati. Doesn't work properly if chapter starts with 0.
			// Run if user may want to run it.
			string sep = docPrefs.HeaderChapVerseSeparator;
			// Only the first separator splits chapter from verse. The verse part skips just one
			// character, so sep must be a single character. With no separator, the whole text is
			// converted as a verse.
			int iPos = reference.IndexOf(sep, StringComparison.Ordinal);
			if (iPos < 0)
			{
				return NumberScripts.NumberScripts.ConvertByParts(reference, docPrefs.VerseNumberScriptName);
			}
			string sChap = reference.Substring(0, iPos);
			string sVerse = reference.Substring(iPos + 1);
			return NumberScripts.NumberScripts.ConvertByParts(sChap, docPrefs.ChapterNumberScriptName) + sep +
				NumberScripts.NumberScripts.ConvertByParts(sVerse, docPrefs.VerseNumberScriptName);
		}

		public static string UnlocalizeReference(string reference, IDocPreferences docPrefs)
		{
			// Convert the localized chapter and verse digits back.
			string sep = docPrefs.HeaderChapVerseSeparator;
			// This is the inverse of LocalizeReference and has the same single-character separator
			// rule.
			int iPos = reference.IndexOf(sep, StringComparison.Ordinal);
			if (iPos < 0)
			{
				return NumberScripts.NumberScripts.UnconvertByParts(reference, docPrefs.VerseNumberScriptName);
			}
			string sChap = reference.Substring(0, iPos);
			string sVerse = reference.Substring(iPos + 1);
			return NumberScripts.NumberScripts.UnconvertByParts(sChap, docPrefs.ChapterNumberScriptName) + sep +
				NumberScripts.NumberScripts.UnconvertByParts(sVerse, docPrefs.VerseNumberScriptName);
		}
	}
}
