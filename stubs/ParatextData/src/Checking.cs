// Replacement of outside code: the results of the checks run on a project's books, written from the caller
// in this repo (011 FrmJobSpecifications: CheckingStatuses.FormatErrors before typesetting).
// The results are read from CheckingStatus.xml in the project folder:
//   <CheckingStatuses><Status Book="RUT" Check="ChapterVerse" Errors="0" TextHash=".."/>...</CheckingStatuses>
// TextHash is the MD5 of the book's text (line ends as "\n") that the check ran on.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Data.Checking
{
	public enum CheckType
	{
		ChapterVerse,
		Marker,
		Reference,
	}

	public static class CheckingStatuses
	{
		public const string FileName = "CheckingStatus.xml";

		/// <summary>
		/// For each check named, the books of the set on which it has not run cleanly on the present text (never
		/// run, run with errors, or run before the text changed), as "label RUT, JON"; nothing for a check that is clean.
		/// </summary>
		public static IEnumerable<string> FormatErrors(ScrText scrText, BookSet books, Dictionary<Enum<CheckType>, string> checkTypes)
		{
			var statuses = ReadStatuses(scrText);
			foreach (var check in checkTypes)
			{
				var failing = books.SelectedBookNumbers.Where(book =>
				{
					statuses.TryGetValue(Tuple.Create(book, check.Key.Value), out var status);
					return status == null || (int?)status.Attribute("Errors") != 0 ||
						(string)status.Attribute("TextHash") != TextHash(scrText, book);
				}).Select(Canon.BookNumberToId).ToList();
				if (failing.Count > 0)
					yield return check.Value + " " + string.Join(", ", failing);
			}
		}

		private static Dictionary<Tuple<int, CheckType>, XElement> ReadStatuses(ScrText scrText)
		{
			var statuses = new Dictionary<Tuple<int, CheckType>, XElement>();
			string path = Path.Combine(scrText.Directory, FileName);
			if (!File.Exists(path))
				return statuses;
			foreach (var status in XDocument.Load(path).Root.Elements("Status"))
			{
				if (Enum.TryParse((string)status.Attribute("Check"), out CheckType type))
					statuses[Tuple.Create(Canon.BookIdToNumber((string)status.Attribute("Book") ?? ""), type)] = status;
			}
			return statuses;
		}

		/// <summary>The MD5 (lower-case hex) of a book's text with its line ends as "\n".</summary>
		internal static string TextHash(ScrText scrText, int book)
		{
			using (var md5 = MD5.Create())
				return FileUtils.ConvertHashToString(md5.ComputeHash(Encoding.UTF8.GetBytes(scrText.GetText(book).Replace("\r\n", "\n"))));
		}
	}
}
