/*
 * Records a verse range found in the text, its start position in the text, and the same range
 * counted in the other column's versification. ToString gives a compact label and adds the other
 * numbering only when it differs.
 */
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;
using PublishingAssistant.Geometry;

namespace PublishingAssistant
{
	/// <summary>
	/// A chapter and verse range found in the text, together with the same range in the other column's versification.
	/// </summary>
	public class VersePoint
	{
		public TextMetadata Metadata;
		public int Chapter;
		public int FirstVerse;
		public int LastVerse;
		public int ChapterInOtherColVersification;
		public int FirstVerseInOtherColVersification;
		public int LastVerseInOtherColVersification;

		/// <summary>
		/// The position comes from the start offset of the metadata. Metadata must be set before
		/// this is read.
		/// </summary>
		public InDesign.InsertionPoint InsertionPoint => Metadata.StartOffset;

		public override string ToString()
		{
			string answer = Chapter + ":" + FirstVerse;
			if (FirstVerse != LastVerse)
				answer += "-" + LastVerse;
			// For example, 3:1-2 mapped to 4:1-2 prints "3:1-2 (4:1-2)", while 3:16 mapped to 3:16
			// prints just "3:16".
			if (Chapter != ChapterInOtherColVersification || FirstVerse != FirstVerseInOtherColVersification || LastVerse != LastVerseInOtherColVersification)
			{
				answer += " (" + ChapterInOtherColVersification + ":" + FirstVerseInOtherColVersification;
				if (FirstVerseInOtherColVersification != LastVerseInOtherColVersification)
					answer += "-" + LastVerseInOtherColVersification;
				answer += ")";
			}
			return answer;
		}
	}
}
