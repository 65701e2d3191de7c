namespace PublishingAssistant
{
	public enum HeaderContentsEnum
	{
		/// <summary>
		/// Unused is -1 so that default(HeaderContentsEnum), which is 0, gives None rather than
		/// Unused. The members after None count up from 1.
		/// </summary>
		Unused = -1,
		None = 0,
		PageNumber,
		ChapterRefRange,        // e.g. 1-3
		ChapterRefFirst,        // first chapter, e.g. 1
		ChapterRefLast,         // last chapter, e.g. 3
		ChapterVerseRefRange,   // e.g. 1:1-2:1
		/// <summary>
		/// The example here is the range 1:1-2:1 given above.
		/// </summary>
		ChapterVerseRefFirst,   // in our example, 1
		ChapterVerseRefLast,    // in our example 2
		UserDefinedFirst,
		UserDefinedLast,
		PartialVerseYes,
		PartialVerseNo
	}
}

namespace PublishingAssistant.Interfaces
{
	public interface IDocumentHeaderPreferences : IDocPreferences
	{
		string HeaderConsecutiveSeparator { get; set; }

		string HeaderNonConsecutiveSeparator { get; set; }

		string HeaderNonConsecutiveSeparatorVerseOnly { get; set; }

		/// <summary>
		/// The separator between the book is and the first chapter number in a header
		/// or a story intro or chapter intro header
		/// </summary>
		string HeaderBookChapterSeparator { get; set; }

		string HeaderChapVerseSeparator { get; set; }

		bool ShowSingleChapterNumber(string id);
	}

}
