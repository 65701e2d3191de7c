// Replacement of outside code: reading a project's text verse by verse, and the project's file access,
// written from the callers in this repo (scrText.Parser.VerseText/GetVerseUsfmText/GetUsfm,
// scrText.FileManager.Exists/GetLastWriteTime/OpenFileForRead/IsWritable).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>The text of one verse (verse 0: what precedes the first verse of a chapter).</summary>
	public class VerseText
	{
		public VerseText(VerseRef verseRef, string text)
		{
			VerseRef = verseRef;
			Text = text;
		}

		public VerseRef VerseRef { get; }
		public string Text { get; }

		public override string ToString() => VerseRef + " " + Text;
	}

	/// <summary>The USFM of a verse.</summary>
	public class VerseUsfm
	{
		public VerseUsfm(VerseRef verseRef, string usfm)
		{
			VerseRef = verseRef;
			Usfm = usfm;
		}

		public VerseRef VerseRef { get; }
		public string Usfm { get; }
	}

	/// <summary>Splits a project's books into verses.</summary>
	public class ScrParser
	{
		private readonly ScrText scrText;

		public ScrParser(ScrText scrText)
		{
			this.scrText = scrText;
		}

		/// <summary>
		/// The plain text of each verse of a book (chapter 0: all chapters): the text tokens, without markers;
		/// with skipNotes, without the text of footnotes and cross references either.
		/// </summary>
		public IEnumerable<VerseText> VerseText(int bookNum, int chapterNum, bool skipNotes)
		{
			return VerseText(scrText.GetText(bookNum, chapterNum > 0 ? chapterNum : -1), bookNum, chapterNum, skipNotes);
		}

		/// <summary>The text of each verse of the USFM given (of the book), without notes.</summary>
		public IEnumerable<VerseText> VerseText(string usfm, int bookNum) => VerseText(usfm, bookNum, 1, true);

		private IEnumerable<VerseText> VerseText(string usfm, int bookNum, int chapterNum, bool skipNotes)
		{
			var vref = new VerseRef(bookNum, chapterNum > 0 ? chapterNum : 1, 0, scrText.Settings.Versification);
			var tokens = UsfmToken.Tokenize(scrText, bookNum, usfm);
			var text = new StringBuilder();
			string noteEnd = null;
			var result = new List<VerseText>();
			foreach (var token in tokens)
			{
				switch (token.Type)
				{
					case UsfmTokenType.Chapter:
					case UsfmTokenType.Verse:
						if (text.Length > 0)
							result.Add(new VerseText(vref, text.ToString().Trim()));
						text.Clear();
						if (token.Type == UsfmTokenType.Chapter)
						{
							vref = new VerseRef(bookNum, int.TryParse(token.Data, out int c) ? c : vref.ChapterNum, 0, vref.Versification);
						}
						else
						{
							vref = new VerseRef(vref.BookNum, vref.ChapterNum, 0, vref.Versification);
							vref.Verse = token.Data;
						}
						break;
					case UsfmTokenType.Note:
						noteEnd = token.EndMarker;
						break;
					case UsfmTokenType.End:
						if (token.Marker == noteEnd)
							noteEnd = null;
						break;
					case UsfmTokenType.Paragraph:
						noteEnd = null;
						if (text.Length > 0)
							text.Append(' ');
						break;
					case UsfmTokenType.Text:
						if (noteEnd == null || !skipNotes)
							text.Append(token.Text);
						break;
				}
			}
			if (text.Length > 0)
				result.Add(new VerseText(vref, text.ToString().Trim()));
			return result;
		}

		/// <summary>The USFM of the reference's chapter.</summary>
		public string GetUsfm(VerseRef verseRef) => scrText.GetText(verseRef, true);

		/// <summary>The USFM of one verse (normalized to standard form when asked); null when the verse is not there.</summary>
		public VerseUsfm GetVerseUsfm(VerseRef verseRef, bool normalize, bool includeVerseMarker)
		{
			string usfm = GetVerseUsfm(verseRef);
			if (usfm == null)
				return null;
			if (!includeVerseMarker)
				usfm = System.Text.RegularExpressions.Regex.Replace(usfm, @"^\\v\s+\S+\s?", "");
			return new VerseUsfm(verseRef, normalize ? UsfmToken.NormalizeUsfm(scrText, verseRef.BookNum, usfm) : usfm);
		}

		/// <summary>The USFM of one verse, from its \v marker up to the next verse or chapter (null when the verse is not there).</summary>
		public string GetVerseUsfm(VerseRef verseRef)
		{
			var tokens = UsfmToken.Tokenize(scrText, verseRef.BookNum, GetUsfm(verseRef));
			var sb = new StringBuilder();
			bool inVerse = false;
			foreach (var token in tokens)
			{
				if (token.Type == UsfmTokenType.Verse)
				{
					if (inVerse)
						break;
					var here = new VerseRef(verseRef.BookNum, verseRef.ChapterNum, 0, verseRef.Versification);
					here.Verse = token.Data;
					inVerse = here.AllVerses().Any(v => v.VerseNum == verseRef.VerseNum);
				}
				else if (token.Type == UsfmTokenType.Chapter && inVerse)
					break;
				if (inVerse)
					sb.Append(token.ToUsfm());
			}
			return inVerse ? sb.ToString() : null;
		}

		/// <summary>
		/// The USFM of a verse without its \v marker; normalized to one space between words when asked, and with
		/// backslashes escaped (as "\\") when it is to be kept inside other markup.
		/// </summary>
		public string GetVerseUsfmText(VerseRef verseRef, bool normalize, bool escapeInternal)
		{
			string usfm = GetVerseUsfm(verseRef);
			if (usfm == null)
				return null;
			var tokens = UsfmToken.Tokenize(scrText, verseRef.BookNum, usfm).Skip(1);
			string text = string.Concat(tokens.Select(t => t.ToUsfm()));
			if (normalize)
				text = scrText.Normalize(System.Text.RegularExpressions.Regex.Replace(text, @"\s+", " ").Trim());
			return escapeInternal ? text.Replace("\\", "\\\\") : text;
		}
	}
}

namespace Paratext.Data.ProjectFileAccess
{
	/// <summary>The files of a project folder, named relative to it.</summary>
	public class ProjectFileManager
	{
		private readonly ScrText scrText;

		public ProjectFileManager(ScrText scrText)
		{
			this.scrText = scrText;
		}

		private string FullPath(string fileName) => Path.Combine(scrText.Directory, fileName ?? "");

		public bool Exists(string fileName) => File.Exists(FullPath(fileName));

		/// <summary>When the file was last written (DateTime.MinValue when it does not exist).</summary>
		public DateTime GetLastWriteTime(string fileName) =>
			Exists(fileName) ? File.GetLastWriteTime(FullPath(fileName)) : DateTime.MinValue;

		/// <summary>Opens a file for reading in the given encoding (null: the project's encoding).</summary>
		public TextReader OpenFileForRead(string fileName, Encoding encoding) =>
			new StreamReader(FullPath(fileName), encoding ?? scrText.Settings.Encoding);

		/// <summary>Whether files can be written in the project folder.</summary>
		public bool IsWritable
		{
			get
			{
				if (!scrText.Settings.Editable)
					return false;
				try
				{
					return !new DirectoryInfo(scrText.Directory).Attributes.HasFlag(FileAttributes.ReadOnly);
				}
				catch (IOException)
				{
					return false;
				}
			}
		}
	}
}
