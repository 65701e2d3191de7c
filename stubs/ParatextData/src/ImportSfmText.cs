// Replacement of outside code: importing books from standard-format (USFM) files into a project, written from
// the callers in this repo (011 ExportToPtw.cs and ClsExportToPtw.vb: ReadAndParseFilesIntoBooks,
// GetMatchingDestFiles, ImportBooks).
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>One book read from a file to import.</summary>
	public class PtwFileInfo
	{
		public PtwFileInfo(string fileName, int bookNum, string text)
		{
			FileName = fileName;
			BookNum = bookNum;
			Text = text;
		}

		public string FileName { get; }
		public int BookNum { get; }
		/// <summary>The book's USFM (callers may rework it before the import).</summary>
		public string Text { get; set; }
	}

	/// <summary>A book to import and the project's file it goes to.</summary>
	public class SourceAndDestFileInfo
	{
		public SourceAndDestFileInfo(PtwFileInfo sourceFile, string destFile)
		{
			SourceFile = sourceFile;
			DestFile = destFile;
		}

		public PtwFileInfo SourceFile { get; }
		public string DestFile { get; }
	}

	/// <summary>Imports books from USFM files into a project.</summary>
	public class ImportSfmText
	{
		private static readonly Regex idMarker = new Regex(@"\\id\s+(\S+)", RegexOptions.CultureInvariant);
		private static readonly Regex chapterMarker = new Regex(@"\\c\s+(\d+)", RegexOptions.CultureInvariant);
		private readonly ScrText scrText;

		public ImportSfmText(ScrText scrText)
		{
			this.scrText = scrText;
		}

		/// <summary>
		/// The books of the files (read in the project's encoding): each \id marker starts a book, which runs to
		/// the next \id; text before the first \id, and books of unknown ids, are left out.
		/// </summary>
		public List<PtwFileInfo> ReadAndParseFilesIntoBooks(IEnumerable<string> paths)
		{
			var books = new List<PtwFileInfo>();
			foreach (string path in paths)
			{
				string text = File.ReadAllText(path, scrText.Settings.Encoding);
				var ids = idMarker.Matches(text).Cast<Match>().ToList();
				for (int i = 0; i < ids.Count; i++)
				{
					int bookNum = Canon.BookIdToNumber(ids[i].Groups[1].Value);
					int end = i + 1 < ids.Count ? ids[i + 1].Index : text.Length;
					if (bookNum > 0)
						books.Add(new PtwFileInfo(path, bookNum, text.Substring(ids[i].Index, end - ids[i].Index)));
				}
			}
			return books;
		}

		/// <summary>Each book with the file of the project it is to be written to.</summary>
		public List<SourceAndDestFileInfo> GetMatchingDestFiles(IEnumerable<PtwFileInfo> books) =>
			books.Select(b => new SourceAndDestFileInfo(b, scrText.BookFilePath(b.BookNum))).ToList();

		/// <summary>
		/// Writes the books into the project (a book the project has is replaced only with overwriteExisting).
		/// A book whose chapter numbers do not rise one after the other within the versification's chapters is
		/// not imported; false when any book was not imported.
		/// </summary>
		public bool ImportBooks(IEnumerable<SourceAndDestFileInfo> files, bool overwriteExisting)
		{
			bool allImported = true;
			foreach (var file in files)
			{
				var book = file.SourceFile;
				string problem = ChapterProblem(book);
				if (problem == null && !overwriteExisting && scrText.BookPresent(book.BookNum))
					problem = "the project has the book already";
				if (problem != null)
				{
					Trace.TraceWarning("{0} was not imported into {1}: {2}", Canon.BookNumberToId(book.BookNum), scrText.Name, problem);
					allImported = false;
					continue;
				}
				using (var writeLock = scrText.ObtainLock(book.BookNum))
					scrText.PutText(book.BookNum, 0, false, book.Text, writeLock);
			}
			return allImported;
		}

		private string ChapterProblem(PtwFileInfo book)
		{
			int last = scrText.Settings.Versification.GetLastChapter(book.BookNum);
			int previous = 0;
			foreach (Match match in chapterMarker.Matches(book.Text))
			{
				int chapter = int.Parse(match.Groups[1].Value);
				if (chapter <= previous || chapter > last)
					return "chapter " + chapter + " comes after chapter " + previous + " or beyond the last chapter (" + last + ")";
				previous = chapter;
			}
			return null;
		}
	}
}
