/*
 * Builds rewritten USFM selections that insert footnotes, cross references, study Bible notes and
 * sidebars, verse numbers, figures and categories at the user's selection. Each instance method
 * takes a UsfmSelection split into Before, Selection and After, and returns a new one, usually
 * with the opening markup appended to Before, an empty Selection so the cursor lands inside the
 * new markup, and any end marker placed at the start of After. Note references come from
 * DetermineReference, which replays the USFM before the cursor through a ScrParserState seeded
 * with the base verse reference. The static wrappers fetch or take the current selection, return
 * early when it is null, and assign the rewritten selection back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Paratext.Base.StudyBible;
using Paratext.Data;
using Paratext.Data.ProjectSettingsAccess;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	public class UsfmSnippetInserter
	{
		private readonly ScrStylesheet scrStylesheet;
		/// <summary>
		/// Starting reference for every parser replay; its verse also becomes the start of origin
		/// ranges built in DetermineReference.
		/// </summary>
		private readonly VerseRef baseVerseRef;

		public UsfmSnippetInserter(ScrStylesheet scrStylesheet, VerseRef baseVerseRef)
		{
			this.scrStylesheet = scrStylesheet;
			this.baseVerseRef = baseVerseRef;
		}

		/// <summary>
		/// Chooses the note caller when none is supplied: 'f' gives "+", and every other first
		/// character gives "-".
		/// </summary>
		private string GetFallbackCaller(char marker)
		{
			switch (marker)
			{
				case 'f':
					return "+";
				case 'e':
				case 'x':
					return "-";
				default:
					return "-";
			}
		}

		/// <summary>
		/// Keeps the selection in front of the new note unless the origin range option is
		/// BetweenChapterAndVerse and the selection holds a verse marker, in which case the
		/// selection moves to just after the note's end marker. For example, Before "a ", Selection
		/// "word" and marker "f" give Before "a word\f + \fr 3:4 \fq word \ft " and After starting
		/// with "\f*".
		/// </summary>
		public UsfmSelection InsertNote(UsfmSelection sel, string marker, string chapterVerseSeparator,
			string verseRangeSeparator, OriginRangeOption? oroSetting = null, string defaultCaller = null,
			bool includeReference = true)
		{
			var btwnChapVerse = oroSetting == OriginRangeOption.BetweenChapterAndVerse && sel.Selection.Contains("\\v ");
			var verseRef = DetermineReference(sel, oroSetting);
			// An empty caller counts as none, so the fallback caller from the marker's first
			// character is used.
			if (defaultCaller == string.Empty)
				defaultCaller = null;
			var replacement = CreateNoteUsfm(scrStylesheet, verseRef, sel, marker, chapterVerseSeparator, verseRangeSeparator, defaultCaller ?? GetFallbackCaller(marker[0]), false, includeReference);
			// CreateNoteUsfm returns null for any marker not starting with "f", "x", "ef" or "ex".
			if (replacement == null)
				throw new ArgumentException("Unknown note type: " + marker);
			string newBefore = sel.Before + (btwnChapVerse ? null : sel.Selection) + replacement;
			UsfmSelection usfmSelection = new UsfmSelection(newBefore, "",
				(btwnChapVerse ? ("\\" + marker + "*" + sel.Selection) : "\\" + marker + "*") + sel.After);
			// A study Bible selection keeps its addition, element id and character offset in the
			// result.
			StudyBibleUsfmSelection studyBibleUsfmSelection = sel as StudyBibleUsfmSelection;
			if (studyBibleUsfmSelection != null)
				return new StudyBibleUsfmSelection(usfmSelection, studyBibleUsfmSelection.SelectedAddition,
					studyBibleUsfmSelection.ElementId, studyBibleUsfmSelection.CharOffset);
			return usfmSelection;
		}

		/// <summary>
		/// Chooses the note shape by marker prefix. Footnotes and cross references always get a
		/// reference and never an end marker; "ef" and "ex" notes honour includeReference and
		/// includeEndMaker. A quote part is added only for a non-empty selection, with markers and
		/// nested notes stripped. With chapter 3, verse "4-6", separator ":" and range separator
		/// "–", the reference reads "3:4–6".
		/// </summary>
		public static string CreateNoteUsfm(ScrStylesheet scrStylesheet, VerseRef verseRef, UsfmSelection sel, string marker,
			string chapterVerseSeparator, string verseRangeSeparator, string defaultCaller, bool includeEndMaker, bool includeReference = true)
		{
			if (marker.StartsWith("f")) // Footnote
			{
				return $"\\{marker} {defaultCaller} \\fr {verseRef.Chapter}{chapterVerseSeparator}{GetFormattedVerse(verseRef, verseRangeSeparator)}"
				       + (sel.Selection != "" ? $" \\fq {RemoveMarkersAndFootnotes(sel.Selection, scrStylesheet, isFootnote: true)}" : "") + " \\ft ";
			}
			if (marker.StartsWith("x")) // Cross Reference
			{
				return $"\\{marker} {defaultCaller} \\xo {verseRef.Chapter}{chapterVerseSeparator}{GetFormattedVerse(verseRef, verseRangeSeparator)}"
				       + (sel.Selection != "" ? $" \\xq {RemoveMarkersAndFootnotes(sel.Selection, scrStylesheet, isFootnote: true)}" : "") + " \\xt ";
			}
			if (marker.StartsWith("ef") || marker.StartsWith("ex")) // Study Bible Note or Study Bible Cross Reference
			{
				string markerWithoutSuffix = marker;
				bool isStudyNote = marker.StartsWith("ef");
				string referenceMarker = isStudyNote ? "fr" : "xo";
				string quoteMarker = isStudyNote ? "fq" : "xq";
				string noteTextMarker = isStudyNote ? "ft" : "xt";
				// When includeReference is false the reference part is empty, so only the caller
				// and spacing precede the quote or text marker.
				string reference = !includeReference ? "" :
					$"\\{referenceMarker} {verseRef.Chapter}{chapterVerseSeparator}{GetFormattedVerse(verseRef, verseRangeSeparator)}";
				return
					$"\\{markerWithoutSuffix} {defaultCaller} {reference}"
					+ (sel.Selection != "" ?
						$" \\{quoteMarker} " + RemoveMarkersAndFootnotes(sel.Selection, scrStylesheet) : "")
					+ $" \\{noteTextMarker} "
					+ (includeEndMaker ? $"\\{markerWithoutSuffix}*" : string.Empty);
			}
			return null;
		}

		/// <summary>
		/// Collapses a multi-part verse string and swaps each hyphen for the project's range
		/// separator.
		/// </summary>
		private static string GetFormattedVerse(VerseRef verseRef, string verseRangeSeparator)
		{
			string formattedVerse = SimplifyVerseRef(verseRef.Verse);
			return formattedVerse.Replace("-", verseRangeSeparator);
		}

		/// <summary>
		/// Keeps only the first and last parts when there are three or more, so "4-5-7" becomes
		/// "4-7"; one or two parts return unchanged.
		/// </summary>
		private static string SimplifyVerseRef(string verse)
		{
			var verses = verse.Split('-');
			if (verses.Length <= 2)
				return verse;

			return $"{verses[0]}-{verses[verses.Length - 1]}";
		}

		/// <summary>
		/// Same layout as a footnote, but the note, reference, quote and text styles come from the
		/// caller, the caller mark defaults to "-", the reference ignores origin range settings,
		/// and the result is always a plain UsfmSelection.
		/// </summary>
		public UsfmSelection InsertStudyBibleNote(UsfmSelection sel, string style, string refStyle, string quoteStyle,
			string textStyle, string chapterVerseSeparator, string verseRangeSeparator, string defaultCaller = null)
		{
			var verseRef = DetermineReference(sel);

			string newBefore = sel.Before + sel.Selection
				+ $"\\{style} {(defaultCaller ?? "-")} \\{refStyle} {verseRef.Chapter}{chapterVerseSeparator}{GetFormattedVerse(verseRef, verseRangeSeparator)}"
				+ (sel.Selection != "" ? $" \\{quoteStyle} " + RemoveMarkersAndFootnotes(sel.Selection) : "")
				+ $" \\{textStyle} ";

			return new UsfmSelection(newBefore, "", $"\\{style}*" + sel.After);
		}

		public UsfmSelection InsertStudyBibleSidebar(UsfmSelection sel)
		{
			// When nothing follows the cursor, or the text from the selection on already begins
			// with a sidebar, the new sidebar wraps only the cursor point and the selection lands
			// after its end marker.
			var afterTokens = UsfmToken.Tokenize(scrStylesheet, sel.Selection + sel.After).ToList();
			if (!afterTokens.Any() || afterTokens[0].Type == UsfmTokenType.BeginSidebarMarker)
				return new UsfmSelection(sel.Before + @"\esb \ms ", "", @"\esbe " + sel.Selection + sel.After);

			List<UsfmToken> beforeTokens = UsfmToken.Tokenize(scrStylesheet, sel.Before).ToList();
			// The last sidebar start before the cursor marks where the new sidebar begins.
			int lastIndexEsb = beforeTokens.FindLastIndex(t => t.Type == UsfmTokenType.BeginSidebarMarker);

			// sidebar marker not found before selection
			if (lastIndexEsb == -1)
				return new UsfmSelection(sel.Before + @"\esb \ms ", "", @"\esbe " + sel.Selection + sel.After);

			// Before is rebuilt from the tokens ahead of that sidebar start; the old sidebar from
			// its start marker onward moves after the new "\esbe ", followed by the selection and
			// After.
			return new UsfmSelection(
				string.Join("", beforeTokens.Take(lastIndexEsb).Select(t => t.ToUsfm())) + @"\esb \ms ",
				"",
				@"\esbe " + string.Join("", beforeTokens.Skip(lastIndexEsb).Select(t => t.ToUsfm())) +
				sel.Selection + sel.After
			);
		}

		public UsfmSelection InsertVerseNumber(UsfmSelection sel)
		{
			// Inserts the verse that follows the current reference, returning the selection
			// unchanged when the reference is invalid or no such verse is wanted.
			var verseRef = DetermineReference(sel);
			if (!verseRef.Valid)
				return sel;
			// Starts from the last verse the reference covers, so a range 4-5 leads to verse 6.
			VerseRef nextVerse = verseRef.AllVerses(true).Last();
			nextVerse.NextVerse();
			// No verse is added across a chapter or book boundary.
			if (nextVerse.Chapter != verseRef.Chapter || nextVerse.Book != verseRef.Book)
				return sel;
			// Replays the whole text, including After, so a verse already present anywhere blocks
			// a duplicate.
			ScrParserState parserState = new ScrParserState(scrStylesheet, baseVerseRef);
			var tokens = UsfmToken.Tokenize(scrStylesheet, sel.Before + sel.Selection + sel.After).ToList();
			for (int i = 0; i < tokens.Count; i++)
			{
				parserState.UpdateState(tokens, i);
				if (((UsfmParserState)parserState).VerseRef.AllVerses().Any((VerseRef verse) => verse.Equals(nextVerse)))
					return sel;
			}

			// The new verse marker goes at the cursor and the former selection moves into After.
			return new UsfmSelection(sel.Before + $@"\v {nextVerse.Verse} ", "",
				sel.Selection + sel.After);
		}

		public UsfmSelection InsertFigure(UsfmSelection sel, string figureData)
		{
			// The selection stays selected and the figure follows it directly.
			return new UsfmSelection(sel.Before, sel.Selection, $@"\fig {figureData}\fig*" + sel.After);
		}

		public UsfmSelection InsertCategory(UsfmSelection sel, string category)
		{
			string catMarker = $@"\cat {category}\cat* ";
			if (!(sel is StudyBibleUsfmSelection))
			{
				// Searches right to left for the nearest "\esb " or "\ef " with its caller, so the
				// category attaches to the innermost enclosing study Bible element; without one
				// the selection returns unchanged.
				var matchEndOfStudyBibleMarker = Regex.Match(sel.Before, @"(\\esb )|(\\ef \S+ )",
					RegexOptions.RightToLeft);
				if (!matchEndOfStudyBibleMarker.Success)
					return sel;

				string newBefore = sel.Before.Substring(0, matchEndOfStudyBibleMarker.Index + matchEndOfStudyBibleMarker.Length);
				newBefore += catMarker;
				string newAfter = sel.Before.Substring(matchEndOfStudyBibleMarker.Index + matchEndOfStudyBibleMarker.Length) + sel.Selection + sel.After;
				// Drops one leading category already present after the marker, so the new category
				// replaces it rather than stacking.
				newAfter = Regex.Replace(newAfter, @"^\s*\\cat .*?\\cat\*\s*", "");
				return new UsfmSelection(newBefore, "", newAfter);
			}

			// A study Bible selection's Before is handled from its start: the category goes right
			// after a leading "\ef ", otherwise at the very start, and the character offset resets
			// to 0.
			string newBeforeVp10 = string.Empty;
        string newAfterVp10 = string.Empty;
        string studyBibleMarker = @"\ef ";
        if (sel.Before.StartsWith(studyBibleMarker))
        {
            newBeforeVp10 = sel.Before.Substring(0, studyBibleMarker.Length) + catMarker;
            newAfterVp10 = sel.Before.Substring(studyBibleMarker.Length) + sel.Selection + sel.After;
        }
        else
        {
            newBeforeVp10 = catMarker;
            newAfterVp10 = sel.Before + sel.Selection + sel.After;
        }

        newAfterVp10 = Regex.Replace(newAfterVp10, @"^\s*\\cat .*?\\cat\*\s*", "");
			var vp10Sel = ((StudyBibleUsfmSelection)sel);
        return new StudyBibleUsfmSelection(new UsfmSelection(newBeforeVp10, "", newAfterVp10),
				vp10Sel.SelectedAddition, vp10Sel.ElementId, 0u);
		}

		public static void InsertUsfm(ScriptureEditorControl scriptureEditor, string usfm)
		{
			UsfmSelection preSelection = scriptureEditor.UsfmSelection;
			if (preSelection == null)
				return;
			scriptureEditor.UsfmSelection = new UsfmSelection(preSelection.Before, usfm, preSelection.After);
		}

		/// <summary>
		/// Splits usfm at cursorOffset, putting the first part before the cursor and the rest after
		/// it; an offset outside 0 to the string length makes Substring throw.
		/// </summary>
		public static void InsertUsfmOffsetCursor(ScriptureEditorControl scriptureEditor, string usfm, int cursorOffset = 0)
		{
			UsfmSelection preSelection = scriptureEditor.UsfmSelection;
			if (preSelection == null)
				return;

			scriptureEditor.UsfmSelection = new UsfmSelection(preSelection.Before + usfm.Substring(0, cursorOffset),
				"", usfm.Substring(cursorOffset) + preSelection.After);
		}

		public static void InsertVerseNumber(ScrStylesheet scrStylesheet, VerseRef baseVerseRef, UsfmSelectable usfmSelectable)
		{
			UsfmSelection sel = usfmSelectable.UsfmSelection;

			if (sel == null)
				return;

			// Without a stylesheet no verse number is inserted.
			if (scrStylesheet == null)
				return;
			UsfmSnippetInserter inserter = new UsfmSnippetInserter(scrStylesheet, baseVerseRef);
			usfmSelectable.UsfmSelection = inserter.InsertVerseNumber(sel);
		}

		public static void InsertNote(ScrStylesheet scrStylesheet, VerseRef baseVerseRef,
			UsfmSelectable usfmSelectable, string marker, ScrText scrText, string defaultCaller = null,
			bool includeReference = true)
		{
			UsfmSelection sel = usfmSelectable.UsfmSelection;
			if (sel == null)
				return;
			
			// Separators and the origin range option come from the project settings of scrText.
			string chapVerseSep = scrText.Settings.ChapterVerseSeparator;

			// Always use the first verse range separator (if more than one exists)
			string verseRangeSep = scrText.Settings.VerseRangeSeparatorList.First();
			OriginRangeOption oroSetting = scrText.Settings.OriginRangeSetting;

			UsfmSnippetInserter inserter = new UsfmSnippetInserter(scrStylesheet, baseVerseRef);
			// Remove blank space and end sidebar markers from selection
			sel = sel.MoveOffMarker(scrText.CharacterCategorizer);
			usfmSelectable.UsfmSelection = inserter.InsertNote(sel, marker, chapVerseSep, verseRangeSep, oroSetting, defaultCaller, includeReference);
		}

		public static void InsertStudyBibleSidebar(ScrStylesheet scrStylesheet, VerseRef baseVerseRef,
			UsfmSelectable usfmSelectable)
		{
			UsfmSelection sel = usfmSelectable.UsfmSelection;
			if (sel == null)
				return;

			UsfmSnippetInserter inserter = new UsfmSnippetInserter(scrStylesheet, baseVerseRef);
			usfmSelectable.UsfmSelection = inserter.InsertStudyBibleSidebar(sel);
		}

		public static void InsertFigure(ScrStylesheet scrStylesheet, VerseRef baseVerseRef,
			UsfmSelectable usfmSelectable, UsfmSelection usfmSelection, string figureData)
		{
			if (usfmSelection == null)
				return;

			UsfmSnippetInserter inserter = new UsfmSnippetInserter(scrStylesheet, baseVerseRef);
			usfmSelectable.UsfmSelection = inserter.InsertFigure(usfmSelection, figureData);
		}

		public static void InsertCategory(ScrStylesheet scrStylesheet, VerseRef baseVerseRef, 
			UsfmSelectable usfmSelectable, string category)
		{
			UsfmSelection sel = usfmSelectable.UsfmSelection;
			if (sel == null)
				return;

			UsfmSnippetInserter inserter = new UsfmSnippetInserter(scrStylesheet, baseVerseRef);
			usfmSelectable.UsfmSelection = inserter.InsertCategory(sel, category);
		}

		/// <summary>
		/// Replays Before through the parser to find the verse at the cursor.
		/// </summary>
		private VerseRef DetermineReference(UsfmSelection sel,
			OriginRangeOption? oroSetting = null)
		{
			ScrParserState parserState = new ScrParserState(scrStylesheet, baseVerseRef);
			var textBefore = sel.Before;
			if (oroSetting != null)
			{
// Collect all verses in the specified text
// Make sure verse before the note are included within the range
				IEnumerable<Match> versesInSelection = Regex.Matches(sel.Selection, @"\\v\s(\d+)").Cast<Match>();
				string lastVerseInSelection = versesInSelection.LastOrDefault()?.Value;
				if (!string.IsNullOrEmpty(lastVerseInSelection))
				{
					textBefore += sel.Selection;
				}
			}
			var tokens = UsfmToken.Tokenize(scrStylesheet, textBefore).ToList();
			for (int i = 0; i < tokens.Count; i++)
				parserState.UpdateState(tokens, i);
			ScrTag paraTag = ((UsfmParserState)parserState).ParaTag;
			if (paraTag == null || paraTag.TextType != ScrTextType.scIntroParagraph)
			{
				string baseVerse = baseVerseRef.Verse;
				string lastVerse = ((UsfmParserState)parserState).VerseRef.Verse;
				// Outside intro paragraphs, when the replay ends on a verse other than the base
				// verse and the option is not NumberedVerse, the verse becomes a range: base "3"
				// and last "5" give "3-5".
				if (baseVerse != lastVerse && oroSetting != null && oroSetting != OriginRangeOption.NumberedVerse)
				{
					((UsfmParserState)parserState).VerseRef.Verse = baseVerse + "-" + lastVerse;
				}
				return ((UsfmParserState)parserState).VerseRef;
			}

			// In an intro paragraph the reference is taken from the tokens of After through
			// GetVerseAfterSection, starting at index 0.
			tokens = UsfmToken.Tokenize(scrStylesheet, sel.After).ToList();
			return ScrParserState.GetVerseAfterSection(parserState, tokens, 0);
		}

		private string RemoveMarkersAndFootnotes(string text)
		{
			return RemoveMarkersAndFootnotes(text, scrStylesheet);
		}

		/// <summary>
		/// Keeps only text tokens, skipping everything from the first footnote-type marker through
		/// its end marker; in footnote mode verse markers are rewritten as "\+fv" spans so the
		/// verse number keeps its formatting inside the note.
		/// </summary>
		private static string RemoveMarkersAndFootnotes(string text, ScrStylesheet scrStylesheet, bool isFootnote = false)
		{
			string retVal = "";
			string noteEndMarker = "";
			bool remove = false;
			foreach (UsfmToken token in UsfmToken.Tokenize(scrStylesheet, text))
			{
				ScrTag associatedTag = token.Marker != null ? scrStylesheet.GetTag(token.Marker) : null;
				if (associatedTag != null)
				{
					if (!remove && associatedTag.RawTextType == ScrTextType.scFootnote)
					{
						remove = true;
						noteEndMarker = associatedTag.Endmarker;
					}

					// Removal stops at the token whose tag marker equals the opening note's end
					// marker, and that token is dropped as well.
					if (remove && associatedTag.Marker == noteEndMarker)
					{
						remove = false;
						continue;
					}

					if (remove)
						continue;

					// otherwise we want to be including more info, this is used
					// within notes fortunately, so add formatting as necessary
					if (associatedTag.TextProperties == TextProperties.scVerse && isFootnote)
					{
						// need to add this so character is formatted properly using this special USFM
						retVal += "\\+fv " + token.Data + "\\+fv*";
					}
				}

				// only accept text tokens if we are outside note
				if (!remove && token.Type == UsfmTokenType.Text)
					retVal += token.Text;
			}

			// Leading and trailing whitespace is trimmed from the collected text.
			return retVal.Trim();
		}

	}
}
