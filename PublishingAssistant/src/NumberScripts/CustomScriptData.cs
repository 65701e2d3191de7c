using System.Collections.Generic;

namespace PublishingAssistant.NumberScripts
{
	/// <summary>
	/// The number scripts (digit systems) that a document or a job's specs name for its page,
	/// chapter and verse numbers, and the conversions of numbers into them.
	/// </summary>
	public class CustomScriptData
	{
		private readonly string pageNumberScriptName;
		private readonly string chapterNumberScriptName;
		private readonly string verseNumberScriptName;

		public CustomScriptData(PADocPreferences docPreferences)
		{
			pageNumberScriptName = docPreferences?.PageNumberScriptName;
			chapterNumberScriptName = docPreferences?.ChapterNumberScriptName;
			verseNumberScriptName = docPreferences?.VerseNumberScriptName;
		}

		public CustomScriptData(Dictionary<string, string> vrs)
		{
			vrs.TryGetValue("ppPageNumberScriptName", out pageNumberScriptName);
			vrs.TryGetValue("ppChapterNumberScriptName", out chapterNumberScriptName);
			vrs.TryGetValue("ppVerseNumberScriptName", out verseNumberScriptName);
		}

		public string ConvertPageNumber(string number) => Convert(number, pageNumberScriptName);
		public string ConvertChapterNumber(string number) => Convert(number, chapterNumberScriptName);
		public string ConvertVerseNumber(string number) => Convert(number, verseNumberScriptName);

		/// <summary>No script named keeps the (European) digits.</summary>
		private static string Convert(string number, string scriptName) =>
			string.IsNullOrEmpty(scriptName) ? number : NumberScripts.ConvertByParts(number, scriptName);
	}
}
