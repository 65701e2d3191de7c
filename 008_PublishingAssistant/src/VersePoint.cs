/*
 * Holds a chapter and verse range with its HiddenText range, alongside the same passage's numbers
 * in the OtherColVersification fields, and formats them for display.
 */
using InDesign;

namespace PublishingAssistant
{
	public class VersePoint
	{
		public TextStyleRange HiddenText;
		public int Chapter;
		public int FirstVerse;
		public int LastVerse;
		public int ChapterInOtherColVersification;
		public int FirstVerseInOtherColVersification;
		public int LastVerseInOtherColVersification;

		/// <summary>
		/// Builds chapter:first, adding -last only for a range, then adds the OtherColVersification
		/// range in parentheses if any number differs; e.g. 3:16-17 against 3:15-16 gives "3:16-17
		/// (3:15-16)".
		/// </summary>
		public override string ToString()
		{
			string result = Chapter + ":" + FirstVerse;
			if (FirstVerse != LastVerse)
			{
				result += "-" + LastVerse;
			}

			if (Chapter != ChapterInOtherColVersification ||
				FirstVerse != FirstVerseInOtherColVersification ||
				LastVerse != LastVerseInOtherColVersification)
			{
				result += " (" + ChapterInOtherColVersification + ":" + FirstVerseInOtherColVersification;
				if (FirstVerseInOtherColVersification != LastVerseInOtherColVersification)
				{
					result += "-" + LastVerseInOtherColVersification;
				}
				result += ")";
			}

			return result;
		}
	}
}
