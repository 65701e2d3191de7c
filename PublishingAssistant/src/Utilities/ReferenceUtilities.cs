/*
 * Turns scripture reference text into structured values and back. Hidden chapter markers become
 * VerseRef objects, a note's offset is matched to the chapter marker before it, and chapter:verse
 * labels go through number-script conversion in both directions. The methods share no state, but
 * GetPreviousReference needs its caller to pass markers sorted by start offset.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Paratext.Data;
using PublishingAssistant.NumberScripts;
using SIL.Scripture;

namespace PublishingAssistant.Utilities
{
    public static class ReferenceUtilities
    {
        public static VerseRef HiddenChapterToVerseRef(string hiddenChapter, ScrVers versification)
        {
            var chapterRef = hiddenChapter;
            string[] linenoChapRef = null;
            // A marker may carry a line number after a backslash, as in "3|16|JHN\42". Only the
            // part before the backslash is parsed; the part after it is kept for the error report.
            if (chapterRef.Contains("\\"))
            {
                linenoChapRef = chapterRef.Split(new[] { '\\' });
                chapterRef = linenoChapRef[0];
            }
                
            string[] fields = chapterRef.Split("|".ToCharArray());
            // A valid marker has 3 or 5 bar-separated fields, and the book code is always field 2,
            // matched ignoring case. For "3|16|JHN", field 0 gives chapter 3 and field 1 the verse
            // text "16". Convert.ToInt32 throws a FormatException when the chapter field is not
            // numeric.
            if ((fields.Length != 3 && fields.Length != 5) || Canon.BookIdToNumber(fields[2], true) == 0) // ignore case
            {
                var lineno = "";
                if (linenoChapRef != null)
                    lineno = linenoChapRef[1];
                InvalidPADataException.InvalidHiddenChapter(chapterRef, lineno);
            }
            return new VerseRef(Canon.BookIdToNumber(fields[2], true), Convert.ToInt32(fields[0]), ParseUtilities.ParseFirstVerse(fields[1]),
                versification);
        }

        public static bool BookSetContainsScripture(BookSet bs)
        {
            // Any returns false for an empty selection, so a book set with no selected books
            // counts as having no scripture.
            return bs.SelectedBookNumbers.Any(Canon.IsCanonical);
        }

        // Chooses the preceding chapter label.  If there are none, uses an empty string
        // HiddenChapters must be in start reference order regardless of length since this uses a binary search.
        public static string GetPreviousReference(TextMetadata note, List<TextMetadata> hiddenChaptersInStory)
        {
            if (hiddenChaptersInStory.Count > 0)
            {
                var minIndex = 0;
                var maxIndex = hiddenChaptersInStory.Count - 1;
                // Take markers starting at 10, 50 and 90. A note at 100 gets the last marker. A
                // note at 60 narrows min 0 and max 2 to min 1 and gets the marker at 50. A note at
                // 50 gets the marker at 10, because an equal offset moves maxIndex. A note at or
                // before the first start still gets the first marker.
                if (note.StartOffset.Index <= hiddenChaptersInStory[maxIndex].StartOffset.Index)
                {
                    while (minIndex + 1 < maxIndex)
                    {
                        var mid = (minIndex + maxIndex) / 2;
                        if (note.StartOffset.Index > hiddenChaptersInStory[mid].StartOffset.Index)
                            minIndex = mid;
                        else
                            maxIndex = mid;
                    }
                    return hiddenChaptersInStory[minIndex].Data;
                }
                else
                    return hiddenChaptersInStory.Last().Data;
            }
            else
                return "";
        }

        static public string LocalizeReference(string reference, PADocPreferences docPrefs)
        {
            string separator = docPrefs.HeaderChapVerseSeparator;
            int indexOfSep = reference.IndexOf(separator, StringComparison.Ordinal);
            // With separator ":" and reference "3:16", "3" goes through the chapter script and
            // "16" through the verse script, and the separator is put back between them. A
            // reference without the separator is treated wholly as verse text.
            if (indexOfSep < 0)
                return NumberScripts.NumberScripts.ConvertByParts(reference, docPrefs.VerseNumberScriptName);
            string chap = reference.Substring(0, indexOfSep);
            string verse = reference.Substring(indexOfSep + 1);
            return NumberScripts.NumberScripts.ConvertByParts(chap, docPrefs.ChapterNumberScriptName) + separator + NumberScripts.NumberScripts.ConvertByParts(verse, docPrefs.VerseNumberScriptName);
        }

        static public string UnlocalizeReference(string reference, PADocPreferences docPrefs)
        {
            string separator = docPrefs.HeaderChapVerseSeparator;
            int indexOfSep = reference.IndexOf(separator, StringComparison.Ordinal);
            // Reverses LocalizeReference with the same split, so a label localized with these
            // preferences converts back to its plain chapter and verse digits.
            if (indexOfSep < 0)
                return NumberScripts.NumberScripts.UnconvertByParts(reference, docPrefs.VerseNumberScriptName);
            string chap = reference.Substring(0, indexOfSep);
            string verse = reference.Substring(indexOfSep + 1);
            return NumberScripts.NumberScripts.UnconvertByParts(chap, docPrefs.ChapterNumberScriptName) + separator + NumberScripts.NumberScripts.UnconvertByParts(verse, docPrefs.VerseNumberScriptName);
        }
    }
}
