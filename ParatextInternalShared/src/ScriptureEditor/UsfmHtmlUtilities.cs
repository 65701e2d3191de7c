using System;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>Turns what the editor's HTML holds back into USFM.</summary>
	public static class UsfmHtmlUtilities
	{
		private const string commentPrefix = "usfm:";

		/// <summary>USFM text from the text of the HTML: no-break spaces the browser puts for spaces become spaces.</summary>
		public static string PostprocessUsfm(string text)
		{
			return text?.Replace('\u00A0', ' ');
		}

		/// <summary>
		/// A comment that keeps USFM the HTML does not show ("usfm:" and the escaped USFM). USFM that starts a
		/// line is kept with a leading line break.
		/// </summary>
		public static string EncodeUsfmComment(string usfm, bool startsLine)
		{
			return "<!--" + commentPrefix + (startsLine ? "%0A" : "") + Uri.EscapeDataString(usfm) + "-->";
		}

		/// <summary>
		/// The USFM kept in a comment's text (see <see cref="EncodeUsfmComment"/>); a leading line break becomes a
		/// space when <paramref name="needsSpaceBefore"/> (the USFM before it does not end in white space), else nothing.
		/// </summary>
		public static string ExtractEncodedUsfmComment(string commentText, bool needsSpaceBefore)
		{
			string usfm = Uri.UnescapeDataString(commentText.Substring(commentPrefix.Length));
			if (usfm.StartsWith("\n", StringComparison.Ordinal))
				usfm = (needsSpaceBefore ? " " : "") + usfm.Substring(1);
			return usfm;
		}
	}
}
