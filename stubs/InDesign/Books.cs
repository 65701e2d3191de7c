// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;

namespace InDesign
{
	public partial class Books
	{
		/// <summary>A new book at that file (it is written when saved), or the book already open there.</summary>
		public Book Add(string FullName)
		{
			var path = Path.GetFullPath(FullName);
			return Items.FirstOrDefault(b => b.FullName == path) ?? AddNew(new Book { FullName = path });
		}
	}

	/// <summary>
	/// A book: the list of its documents' files. Saving writes the list; opening reads it back. It is
	/// modified while its list (or a setting) has changed since it was saved or opened.
	/// </summary>
	public partial class Book
	{
		public string FullName { get => Get<string>(); internal set => Set(value); }
		public string FilePath => Path.GetDirectoryName(FullName);
		public string Name => Path.GetFileName(FullName);
		public bool Modified { get; internal set; } = true;
		public bool Saved => File.Exists(FullName);

		public void Save(object To = null, object VersionComments = null, bool ForceSave = false)
		{
			if (To is string path)
				FullName = Path.GetFullPath(path);
			using (var stream = File.Create(FullName))
			{
				FileHeader.Write(stream, "BOOKBOOK", (Owner as Application)?.Version);
				new BinaryFormatter().Serialize(stream, this);
			}
			Modified = false;
		}

		public void Close(idSaveOptions Saving = idSaveOptions.idAsk, object SavingIn = null, object VersionComments = null, bool ForceSave = false)
		{
			if (Saving == idSaveOptions.idYes || SavingIn is string)
				Save(SavingIn);
			(Owner as Application)?.Books.Remove(this);
		}

		/// <summary>Page numbers run on from document to document: the book's open documents are numbered again.</summary>
		public object UpdateAllNumbers()
		{
			foreach (var document in (Owner as Application)?.Documents.Items.Where(d => BookContents.Items.Any(c => c.FullName == d.FullName)) ?? new Document[0])
				document.Pages.Renumber();
			return null;
		}

		/// <summary>Turned on, the book numbers its documents' pages again (its automatic pagination).</summary>
		public bool AutomaticPagination
		{
			get => Get<bool>();
			set
			{
				Set(value);
				if (value)
					UpdateAllNumbers();
			}
		}

		internal static Book Load(string path)
		{
			Book book;
			using (var stream = File.OpenRead(path))
			{
				FileHeader.Skip(stream);
				book = (Book)new BinaryFormatter().Deserialize(stream);
			}
			book.FullName = path;
			book.Modified = false;
			return book;
		}
	}

	public partial class Document
	{
		private Book OwnerBook => (Owner as Application)?.Books.Items.FirstOrDefault(b => b.BookContents.Items.Any(c => c.FullName == FullName));

		/// <summary>
		/// The number of the document's first page: in an open book, it follows the pages of the
		/// book's documents before it (open, or as saved), else 1.
		/// </summary>
		internal int FirstPageNumber()
		{
			var documents = (Owner as Application)?.Documents.Items;
			return 1 + (OwnerBook?.BookContents.Items.Select(c => c.FullName).TakeWhile(name => name != FullName).Sum(name =>
				documents.FirstOrDefault(d => d.FullName == name)?.Pages.Count ?? SavedPageCount(name)) ?? 0);
		}

		/// <summary>The page counts of the saved documents read so far, by file, with the time it was written.</summary>
		private static readonly Dictionary<string, Tuple<DateTime, int>> savedPageCounts = new Dictionary<string, Tuple<DateTime, int>>();

		/// <summary>A closed document's page count, read from its file once until the file is written again; 0 where there is no file.</summary>
		private static int SavedPageCount(string path)
		{
			if (!File.Exists(path))
				return 0;
			var written = File.GetLastWriteTimeUtc(path);
			if (!savedPageCounts.TryGetValue(path, out var saved) || saved.Item1 != written)
				savedPageCounts[path] = saved = Tuple.Create(written, Load(path).Pages.Count);
			return saved.Item2;
		}

		/// <summary>Its pages added or taken away, the document is numbered again; in a book whose automatic pagination is on, so are the book's documents.</summary>
		internal void Repaginate()
		{
			if (OwnerBook?.AutomaticPagination == true)
				OwnerBook.UpdateAllNumbers();
			else
				Pages.Renumber();
		}
	}

	public partial class BookContents
	{
		/// <summary>A document file joins the book, at the end or at a place (from 0); the book's open documents are numbered again.</summary>
		public BookContent Add(string FullName, int At = -1)
		{
			var content = new BookContent { FullName = Path.GetFullPath(FullName) };
			Insert(At < 0 || At > Count ? Count : At, content);
			(Owner as Book)?.Changed();
			(Owner as Book)?.UpdateAllNumbers();
			return content;
		}
	}

	public partial class BookContent
	{
		public string Name => Path.GetFileName(FullName);
		public string Size => File.Exists(FullName) ? new FileInfo(FullName).Length + " bytes" : "";
		public dynamic Date => File.Exists(FullName) ? File.GetLastWriteTime(FullName).ToString() : "";

		/// <summary>Moves the document in the book: to its start or end, or before or after another (the book's open documents are numbered again).</summary>
		public void Move(idLocationOptions To = idLocationOptions.idAtEnd, BookContent Reference = null)
		{
			var list = Container;
			list.Remove(this);
			int at = To == idLocationOptions.idAtBeginning ? 0
				: Reference != null && list.Contains(Reference) ? list.IndexOf(Reference) + (To == idLocationOptions.idAfter ? 1 : 0)
				: list.Count;
			list.Insert(at, this);
			Changed();
			(Owner as Book)?.UpdateAllNumbers();
		}
	}
}
