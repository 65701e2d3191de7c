// Replacement of outside code (the general Scripture library), written from its callers in this repo.
namespace SIL.Scripture
{
	public static class CanonExtensions
	{
		/// <summary>The book number of a book id ("MAT" gives 40), or 0 when it names no book.</summary>
		public static int BookIdToNumber(this string bookId) => Canon.BookIdToNumber(bookId);
	}
}
