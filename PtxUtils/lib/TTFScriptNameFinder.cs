using System.Collections.Generic;
using System.Linq;

namespace PtxUtils
{
	/// <summary>
	/// Finds the writing system of a text from the Unicode blocks of its letters, and a language
	/// that is written in it (for choosing a culture, line breaking or fonts when a project names none).
	/// </summary>
	public static class TTFScriptNameFinder
	{
		// First and last character of each block, and the language id it stands for.
		private static readonly (int First, int Last, string LangId)[] blocks =
		{
			(0x0370, 0x03FF, "el"), (0x1F00, 0x1FFF, "el"), (0x0400, 0x052F, "ru"), (0x0530, 0x058F, "hy"),
			(0x0590, 0x05FF, "he"), (0x0600, 0x06FF, "ar"), (0x0750, 0x077F, "ar"), (0x08A0, 0x08FF, "ar"),
			(0x0700, 0x074F, "syr"), (0x0780, 0x07BF, "dv"), (0x0900, 0x097F, "hi"), (0x0980, 0x09FF, "bn"),
			(0x0A00, 0x0A7F, "pa"), (0x0A80, 0x0AFF, "gu"), (0x0B00, 0x0B7F, "or"), (0x0B80, 0x0BFF, "ta"),
			(0x0C00, 0x0C7F, "te"), (0x0C80, 0x0CFF, "kn"), (0x0D00, 0x0D7F, "ml"), (0x0D80, 0x0DFF, "si"),
			(0x0E00, 0x0E7F, "th"), (0x0E80, 0x0EFF, "lo"), (0x0F00, 0x0FFF, "bo"), (0x1000, 0x109F, "my"),
			(0x10A0, 0x10FF, "ka"), (0x1100, 0x11FF, "ko"), (0xAC00, 0xD7AF, "ko"), (0x1200, 0x139F, "am"),
			(0x13A0, 0x13FF, "chr"), (0x1400, 0x167F, "iu"), (0x1780, 0x17FF, "km"), (0x1800, 0x18AF, "mn"),
			(0x3040, 0x30FF, "ja"), (0x3400, 0x4DBF, "zh"), (0x4E00, 0x9FFF, "zh"), (0xA000, 0xA4CF, "ii"),
			(0xA500, 0xA63F, "vai")
		};

		/// <summary>
		/// The language of the script that most letters of the text are written in; "" for a text
		/// with no letters outside the Latin (and common) blocks.
		/// </summary>
		public static string GetLangID(string text)
		{
			if (string.IsNullOrEmpty(text))
				return "";
			var counts = new Dictionary<string, int>();
			foreach (char c in text.Where(char.IsLetter))
			{
				foreach (var block in blocks)
				{
					if (c >= block.First && c <= block.Last)
					{
						counts.TryGetValue(block.LangId, out int count);
						counts[block.LangId] = count + 1;
						break;
					}
				}
			}
			// Japanese text mixes kana with Han characters: any kana makes it Japanese.
			if (counts.ContainsKey("ja"))
				return "ja";
			return counts.Count == 0 ? "" : counts.OrderByDescending(p => p.Value).First().Key;
		}
	}
}
