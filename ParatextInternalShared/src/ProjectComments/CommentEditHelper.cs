using System.Xml;
using Paratext.Data;
using Paratext.Data.ProjectComments;

namespace Paratext.InternalShared.ProjectComments
{
	/// <summary>The verse texts a conflict note compares: the change it records and the verse as it is now.</summary>
	public static class CommentEditHelper
	{
		/// <summary>The verse as it is now in the thread's project.</summary>
		public static string GetMergedUsfm(CommentThread thread)
		{
			return thread.ScrText.Parser.GetVerseUsfm(thread.VerseRef) ?? "";
		}

		/// <summary>
		/// The USFM of the verse a note's contents record (the text of its paragraphs); without its verse marker
		/// unless <paramref name="includeVerseMarker"/> (to put the verse back into the text).
		/// </summary>
		public static string GetDiffVerseUsfm(XmlNode contents, bool includeVerseMarker = false)
		{
			string usfm = VerseText(contents);
			return includeVerseMarker ? usfm : System.Text.RegularExpressions.Regex.Replace(usfm, @"^\\v\s+\S+\s?", "");
		}

		private static string VerseText(XmlNode contents)
		{
			if (contents == null)
				return "";
			var paragraphs = contents.SelectNodes("p");
			if (paragraphs == null || paragraphs.Count == 0)
				return contents.InnerText;
			var text = new System.Text.StringBuilder();
			foreach (XmlNode paragraph in paragraphs)
				text.Append(text.Length > 0 ? "\r\n" : "").Append(paragraph.InnerText);
			return text.ToString();
		}
	}
}
