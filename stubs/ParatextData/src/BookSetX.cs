// Replacement of outside code: a short text naming the books of a book set, written from its callers in this
// repo (011 ConfirmationForm.cs, FrmJobSpecifications.6/.7.vb: BookSetX.Summary(books, Nothing)).
using System.Collections.Generic;
using System.Linq;
using SIL.Scripture;

namespace Paratext.Data
{
	public static class BookSetX
	{
		/// <summary>
		/// The books, in canon order, separated by ", "; three or more books that follow each other become a range
		/// ("GEN-DEU"). Books are named by their ids, or, with a project, by the project's abbreviations where it
		/// has them.
		/// </summary>
		public static string Summary(BookSet books, ScrText scrText)
		{
			var names = scrText == null ? null : BookNames.Get(scrText);
			string Name(int book)
			{
				string abbreviation = names?.GetAbbreviation(book);
				return string.IsNullOrEmpty(abbreviation) ? Canon.BookNumberToId(book) : abbreviation;
			}

			var parts = new List<string>();
			var numbers = books.SelectedBookNumbers.OrderBy(b => b).ToList();
			for (int i = 0; i < numbers.Count;)
			{
				int end = i;
				while (end + 1 < numbers.Count && numbers[end + 1] == numbers[end] + 1)
					end++;
				if (end - i >= 2)
					parts.Add(Name(numbers[i]) + "-" + Name(numbers[end]));
				else
					parts.AddRange(numbers.Skip(i).Take(end - i + 1).Select(Name));
				i = end + 1;
			}
			return string.Join(", ", parts);
		}
	}
}
