using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using PtxUtils;
using SIL.Scripture;
using Application = InDesign.Application;
using paDoc = PublishingAssistant.Documents.PADocument;

namespace PublishingAssistant
{

	/* The main thing this class does is enable modification of the book 'automaticPagination' flag.
	 * It is also used to avoid having to constantly get AutomaticPagination from the 'book' object.
	 */
	public class PABook
	{
		private readonly List<paDoc> documents;
		/// <summary>
		/// The first two characters of the file name are parsed as the book's sort number; a name
		/// with no numeric prefix yields whatever SafeParseInteger returns for bad input.
		/// </summary>
		private static int GetBookContentValue(BookContent bookContent)
		{
			return ParseUtilities.SafeParseInteger(StringUtilities.Left(Path.GetFileName(bookContent.FullName), 2));
		}

		/// <summary>
		/// Characters three to five of the file name are taken as the book code, so a name shorter
		/// than five characters throws.
		/// </summary>
		private static bool IsCanonical(InDesign.BookContent bookContent)
		{
			var bookContentName = Path.GetFileName(bookContent.FullName);
			return Canon.IsCanonical(bookContentName.Substring(2, 3));
		}


		public BookContents BookContents => IdBook.BookContents;
		public string JobDirectory => IdBook.FilePath;

		public PABook(Book idBook)
		{
			IdBook = idBook;
			documents = new List<paDoc>();
		}

		public void Add(paDoc doc)
		{
			if (documents.Contains(doc))
				return;
			// Only a document not yet listed in the InDesign book is inserted and ordered; one
			// already present is just tracked locally.
			if (!DocExistsInBook(doc.FilePath))
			{
				var bookContent = IdBook.BookContents.Add(doc.FilePath);
				if (IsCanonical(bookContent))
				{
					var currentBookContentValue = GetBookContentValue(bookContent);
					// Only bother with checking for existing docs if we're dealing with a numbered doc.
					if (currentBookContentValue > 0)
					{
						BookContent priorBookContent = null;
						var priorBookContentValue = -1;
						var tempBookContents = IdBook.BookContents.IDToList();
						// The newly added content is last in the list, so it is excluded from the
						// comparison with Take(Count - 1).
						var canonicalBookContents = from b in tempBookContents.Take(IdBook.BookContents.Count - 1) where IsCanonical(b) select b;
						foreach (var content in canonicalBookContents)
						{
							var bookContentValue = GetBookContentValue(content);
							// Contents are scanned in book order, so the first larger value found
							// marks the insertion point; for example, adding 42 among 40, 41, 44
							// places it before 44.
							if (bookContentValue > currentBookContentValue)
							{
								// Move our doc before a bigger one so it's right where it should be.
								bookContent.Move(idLocationOptions.idBefore, content);
								// Resetting to -1 stops the move-after step below from undoing the
								// move-before.
								priorBookContentValue = -1;
								break;
							}
							if (bookContentValue > priorBookContentValue)
							{
								// Keep track of the biggest value that is < our value so that we can move it after
								// if we don't find a bigger one.
								priorBookContentValue = bookContentValue;
								priorBookContent = content;
							}
						}

						// With no larger neighbour, the doc goes after the largest canonical value
						// seen; if none was positive it stays at the end where Add put it.
						if (priorBookContentValue > 0)
							bookContent.Move(idLocationOptions.idAfter, priorBookContent);
					}
				}

				// Save only when the book's contents changed.
				Save();
			}
			documents.Add(doc);
		}
		
		public void Save(bool saveDocs = false)
		{
			try { 
			IdBook.Save();
			if (saveDocs)
				documents.ForEach(doc => doc.Save());
			}
			catch (COMException ex)// This often happens if the user has closed InDesign, and we just want to close the dialog window.
			{
				// These checks run before logging so that a closed book or closed InDesign
				// produces its own message; other COM errors are only logged.
				InvalidPADataException.CheckAndScoldForClosingBook(ex);
				InvalidPADataException.CheckAndScoldForClosingInDesign(ex);
				ErrorUtils.LogException(ex);
			}

		}

		public bool AutomaticPagination
		{
			get => IdBook.AutomaticPagination;
			set
			{
				if (IdBook.AutomaticPagination != value)
				{
					// The short pause before changing the flag comes before the call that can fail
					// with a crash of InDesign.
					PublishingAssistant.Utilities.IDBugFixUtilities.IDSleep(100);
					try
					{
						PublishingAssistant.Utilities.IDWarningUtilities.RunWithIDWarning(() => { IdBook.AutomaticPagination = value; });
					}
					catch (COMException ex)
					{
						// 0x80010105 is the COM RPC_E_SERVERFAULT code, raised when the server
						// failed while handling the call.
						if (ex.ErrorCode == unchecked((int)0x80010105)) // InDesign failed while handling the request.
						{
							throw new InvalidPADataException("It appears that InDesign crashed. If this happens repeatedly, one of the other InDesign documents in this InDesign book might be corrupted.", Localizer.Str("It appears that InDesign crashed. If this happens repeatedly, one of the other InDesign documents in this InDesign book might be corrupted."));
						}
						else
							throw;
					}
				}
			}
		}

		public string Name() { return IdBook.Name; }

		public string NameNoSuffix()
		{
			// Every occurrence of ".indb" is removed, not only a trailing one.
			return Name().Replace(".indb", "");
		}

		/// <summary>
		/// Get rid of this book content from the book, and make sure the book is saved.
		/// The .Document object does not seem to need to be separately deleted, and this will not presume it;
		/// it might cause problems.
		/// </summary>
		/// <param name="fullName"></param>
		public void RemoveDocument(string fullName)
		{
			try
			{
				foreach (BookContent content in IdBook.BookContents.IDToEnumerable())
				{
					if (content.FullName.Equals(fullName, StringComparison.OrdinalIgnoreCase))
					{
						content.Delete();
						Save();
						break;
					}
				}
			}
			catch (InvalidCastException ex)// Attempting to remove an innocent doc can cause other odd exceptions in InDesign.
			{
				ErrorUtils.LogException(ex);
                throw new InvalidPADataException("InDesign crashed. It was probably in a corrupted state. Try again.",Localizer.Str("InDesign crashed. It was probably in a corrupted state. Try again."));
			}
		}

		public int BookIndex(string fullName)
		{
			// InDesign collections are 1-based, so 0 can be returned to mean the file is not in
			// the book.
			for (var i = 1; i <= IdBook.BookContents.Count; i++)
				if (IdBook.BookContents.IDItem(i).FullName.Equals(fullName, StringComparison.OrdinalIgnoreCase))
					return i;
			return 0;
		}

		public void UpdateNumbers()
		{
			IDWarningUtilities.RunWithIDWarning(() => IdBook.UpdateAllNumbers());
		}

		public bool DocExistsInBook(string fullName)
		{
			foreach (BookContent content in IdBook.BookContents.IDToList())
			{
				if (content.FullName.Equals(fullName, StringComparison.OrdinalIgnoreCase))
				{
					return true;
				}
			}
			return false;
		}

		public override string ToString()
		{
			return IdBook.Name;
		}

		public Book IdBook;
	}
}
