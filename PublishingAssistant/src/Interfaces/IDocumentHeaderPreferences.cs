/*
 * Holds the separator strings used when writing references in headers, and also requires the
 * IDocPreferences breaking-change query.
 */
namespace PublishingAssistant.Interfaces
{
	public interface IDocumentHeaderPreferences: IDocPreferences
	{
		string HeaderConsecutiveSeparator { get; set; }
		string HeaderNonConsecutiveSeparator { get; set; }
		string HeaderNonConsecutiveSeparatorVerseOnly { get; set; }
		string HeaderBookChapterSeparator { get; set; }
		string HeaderChapVerseSeparator { get; set; }

		/// <summary>
		/// The answer is asked for one id at a time.
		/// </summary>
		bool ShowSingleChapterNumber(string id);
	}
}
