// Replacement of outside code (the general Scripture library's BookSet), written from its callers in this repo.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace SIL.Scripture
{
	/// <summary>A set of selected books, kept in canon order.</summary>
	public class BookSet
	{
		private static readonly char[] idSeparators = { ' ', ',', ';', '\t', '\r', '\n' };
		private readonly SortedSet<int> books = new SortedSet<int>();

		public BookSet()
		{
		}

		/// <summary>With selectAll, every book of the canon is selected.</summary>
		public BookSet(bool selectAll)
		{
			if (selectAll)
				AddRange(Canon.FirstBook, Canon.LastBook);
		}

		/// <summary>The books from firstBook to lastBook (numbers), both included.</summary>
		public BookSet(int firstBook, int lastBook)
		{
			AddRange(firstBook, lastBook);
		}

		/// <summary>The books named by the ids; an entry may hold several ids separated by spaces or commas.</summary>
		public BookSet(IEnumerable<string> bookIds)
		{
			foreach (string entry in bookIds ?? Enumerable.Empty<string>())
				AddIds(entry);
		}

		/// <summary>A copy of another set.</summary>
		public BookSet(BookSet other)
		{
			if (other != null)
				books.UnionWith(other.books);
		}

		[XmlIgnore]
		public int Count => books.Count;

		[XmlIgnore]
		public IEnumerable<int> SelectedBookNumbers => books.ToList();

		[XmlIgnore]
		public IEnumerable<string> SelectedBookIds => books.Select(Canon.BookNumberToId).ToList();

		/// <summary>The first selected book number, or 0 when none is selected.</summary>
		[XmlIgnore]
		public int FirstSelectedBookNum => books.Count == 0 ? 0 : books.Min;

		/// <summary>The selected book ids separated by spaces, as a job's settings and XML files keep them.</summary>
		public string Books
		{
			get => AllIds();
			set
			{
				books.Clear();
				AddIds(value);
			}
		}

		/// <summary>The selected book ids separated by spaces.</summary>
		public string AllIds() => string.Join(" ", SelectedBookIds);

		public bool IsSelected(int bookNum) => books.Contains(bookNum);

		/// <summary>The first selected book after bookNum, or bookNum itself when none follows it.</summary>
		public int NextSelected(int bookNum) => books.Where(b => b > bookNum).DefaultIfEmpty(bookNum).First();

		public void Add(int bookNum)
		{
			if (bookNum < Canon.FirstBook || bookNum > Canon.LastBook)
				throw new ArgumentOutOfRangeException(nameof(bookNum), bookNum, "No book has this number.");
			books.Add(bookNum);
		}

		public void Remove(int bookNum) => books.Remove(bookNum);

		/// <summary>Adds the books of a text of ids separated by spaces or commas; unknown ids are skipped.</summary>
		private void AddIds(string ids)
		{
			foreach (string id in (ids ?? "").Split(idSeparators, StringSplitOptions.RemoveEmptyEntries))
			{
				int num = Canon.BookIdToNumber(id);
				if (num != 0)
					books.Add(num);
			}
		}

		private void AddRange(int firstBook, int lastBook)
		{
			for (int num = firstBook; num <= lastBook; num++)
				Add(num);
		}
	}
}
