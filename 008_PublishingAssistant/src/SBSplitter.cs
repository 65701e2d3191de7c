using System.Text;
using System.Text.RegularExpressions;

using NetLoc;

namespace PublishingAssistant
{
	/// <summary>
	/// Separates note-like markup from running text so each note can be laid out apart from the
	/// body, leaving a numbered placeholder where it stood.
	/// </summary>
	public class SBSplitter
	{
		private const string FOOTNOTE_RE = @"\\f .*?\\f\*";
		private const string XREF_RE = @"\\x .*?\\x\*";
		private const string EXTENDED_XREF_RE = @"\\ex .*?\\ex\*";
		/// <summary>
		/// Unlike the \f and \x patterns, these three embed (?s) so they span line breaks even
		/// inside the combined regex, which is built without RegexOptions.Singleline.
		/// </summary>
		private const string EXTENDED_FOOTNOTE_RE = @"(?s)\\ef.*?\\ef\*";
		private const string SIDEBAR_RE = @"(?s)\\esb.*?\\esbe";
		private const string EXTENDED_REFLECTIVE_QUESTION_RE = @"(?s)\\erq.*?\\erqe";

		// Split the original text at special markup tags, e.g., \esb, \f
		public string SplitterText;
		public string SplitterNotes;

		/*--------------------------------------------------------------------------------------
		 * Split
		 *
		 * @param originalText	input text
		 *
		 * This function splits the input text into the text and its notes.
		 * Notes can be in footnotes or sidebars.
		 *------------------------------------------------------------------------------------*/
		public void Split(string originalText, bool includeFootnotes, bool includeCrossReferences)
		{
			// Trimming then adding one CRLF makes every input end with exactly one line break, so
			// the remainder copied after the last match always ends the same way.
			originalText = originalText.Trim() + "\r\n";

			// Removal happens before splitting, so excluded footnotes never get a counter value
			// and the numbering stays gapless.
			if (!includeFootnotes)
			{
				// Remove Footnotes
				originalText = Regex.Replace(originalText, FOOTNOTE_RE, "", RegexOptions.Singleline);
			}

			if (!includeCrossReferences)
			{
				// Remove Cross References
				originalText = Regex.Replace(originalText, XREF_RE, "", RegexOptions.Singleline);
			}

			// Both output fields are overwritten on every call; nothing from a previous split
			// survives.
			SplitTextAndNotes(originalText);
		}

		/*--------------------------------------------------------------------------------------
		 * SplitTextAndNotes
		 *
		 * @param text input text
		 *
		 *------------------------------------------------------------------------------------*/
		private void SplitTextAndNotes(string text)
		{
			// Text is the string between regular-expression matches
			// SplitterText is what gets passed on to the rest of Publishing Assistant.
			// After this function, SplitterText contains references to the markers in
			// SplitterNotes, and not the actual markers from Paratext.
			StringBuilder textBuilder = new StringBuilder();

			// SplitterNotes contains the notes that were taken out of the text,
			// each one preceded by its reference.
			StringBuilder notesBuilder = new StringBuilder();

			// Count footnotes, and use this as an index
			int noteCounter = 0;

			// Regex to find the markers that PA should manipulate: \f, \x, \esb, \ef, \ex, \erq
			Regex splitterRegex = new Regex(SIDEBAR_RE + "|" + FOOTNOTE_RE + "|" + EXTENDED_FOOTNOTE_RE
				+ "|" + XREF_RE + "|" + EXTENDED_XREF_RE + "|" + EXTENDED_REFLECTIVE_QUESTION_RE);

			// This is the index of the previous match. We copy everything between matches
			// as plain text. At the end, we explicitly want to add the remainder of the text.
			int lastIndexSearched = 0;

			// Alternatives are tried left to right at each position, so a sidebar is claimed whole
			// before any footnote inside it can match separately.
			foreach (Match match in splitterRegex.Matches(text))
			{
				// If there is text between this match and the last match, that text
				// needs to be copied to SplitterText
				if (match.Index > lastIndexSearched)
				{
					// Copies the gap, e.g. a match at index 40 after a previous end of 25 copies
					// the 15 characters 25..39.
					string stringBeforeMatchingPattern = text.Substring(lastIndexSearched, match.Index - lastIndexSearched);
					textBuilder.Append(stringBeforeMatchingPattern);
				}

				// Look for footnotes (\f .*?\f*), sidebars (\esb .*?\esbe), etc.
				string stringMatchingPattern = text.Substring(match.Index, match.Length);

				// visible representation of carriage return + newline character
				stringMatchingPattern = stringMatchingPattern.Replace("\r\n", "\\r\\n");

				// Check for mismatched markers.
				if (Regex.IsMatch(stringMatchingPattern, @"^\\(((f|ef|x|ex)\*)|erqe|esbe)"))
				{
					// A match that begins with a closing marker means the opening and closing
					// markers were out of order.
					throw new InvalidPADataException("You need to run the marker checks before using Publishing Assistant.",
						Localizer.Str("You need to run the marker checks before using Publishing Assistant."));
				}

				// A sidebar whose opener is followed by a line break is rewritten as "\esb " so
				// the marker name is split off by whitespace below, like the other markers.
				if (stringMatchingPattern.StartsWith(@"\esb\r\n", System.StringComparison.Ordinal))
					stringMatchingPattern = $@"\esb {stringMatchingPattern.Substring(@"\esb\r\n".Length)}";

				if (stringMatchingPattern.EndsWith(@"\esbe", System.StringComparison.Ordinal))
					stringMatchingPattern = stringMatchingPattern.Substring(0, stringMatchingPattern.Length - @"\esbe".Length);

				// \ex ... \ex* = Extended \x ... \x*
				if (stringMatchingPattern.StartsWith(@"\ex", System.StringComparison.Ordinal))
					stringMatchingPattern = $@"\x {stringMatchingPattern.Substring(@"\ex ".Length)}";

				// Paired with the rewrite above, so "\ex a\ex*" becomes "\x a\x*" and is numbered
				// as an ordinary cross reference.
				if (stringMatchingPattern.EndsWith(@"\ex*", System.StringComparison.Ordinal))
					stringMatchingPattern = $@"{stringMatchingPattern.Substring(0, stringMatchingPattern.Length - @"\ex*".Length)}\x*";

				// Remove any formatting
				stringMatchingPattern = Regex.Replace(stringMatchingPattern, @"\\fq [^\\]*\\fs", "\\fs");

				// Get the note character, which will be either f or x
				string marker = stringMatchingPattern.Substring(1).Split()[0];

				// Generate a unique count for this marker
				noteCounter++;

				// Put a placeholder for the note in SplitterText.
				textBuilder.Append($@"\f {marker}{noteCounter}\f*");

				// Add information about the note to SplitterNote.
				notesBuilder.Append($@"{marker}{noteCounter} {stringMatchingPattern}\r\n");

				// Remember where this match ended so that we will copy the next text between matches.
				lastIndexSearched = match.Index + match.Length;
			}

			// If there is any text left at the end, insert it after the last match.
			if (lastIndexSearched < text.Length)
			{
				// This always runs when the text ends outside a match, because the trailing CRLF
				// is never part of a match.
				textBuilder.Append(text.Substring(lastIndexSearched));
			}

			// In SplitterNotes every note sits on one line, since its own CRLFs were turned into
			// the literal four characters \r\n.
			SplitterText = textBuilder.ToString();
			SplitterNotes = notesBuilder.ToString();
		}

	}
}
