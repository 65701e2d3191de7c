/*
 * Unused is -1 and None is 0, so the default value is None, and PartialVerseYes/No follow after
 * the content kinds.
 */
namespace PublishingAssistant
{
	public enum HeaderContentsEnum
	{
		Unused = -1,
		None,
		PageNumber,
		ChapterRefRange,
		ChapterRefFirst,
		ChapterRefLast,
		ChapterVerseRefRange,
		ChapterVerseRefFirst,
		ChapterVerseRefLast,
		UserDefinedFirst,
		UserDefinedLast,

		PartialVerseYes,
		PartialVerseNo
	}
}
