// Replacement of outside code (the general library's Scripture reference selector), written from its callers in this repo.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using SIL.Scripture;

namespace SIL.Windows.Forms.Scripture
{
	/// <summary>
	/// Chooses a Scripture reference with a book, a chapter and a verse box. VerseRefChanged tells of a change
	/// made by the user or by the navigation methods; setting VerseRef in code does not raise it.
	/// </summary>
	public class VerseControl : UserControl
	{
		private readonly ComboBox bookBox = NewBox(110);
		private readonly ComboBox chapterBox = NewBox(50);
		private readonly ComboBox verseBox = NewBox(50);
		private readonly ToolTip toolTip = new ToolTip();
		private readonly ToolStripMenuItem copyItem = new ToolStripMenuItem("Copy");
		private readonly ToolStripMenuItem pasteItem = new ToolStripMenuItem("Paste");
		private VerseRef verseRef = new VerseRef(1, 1, 1, ScrVers.English);
		private BookSet booksPresentSet = new BookSet(true);
		private bool showEmptyBooks = true;
		private bool updating;

		public VerseControl()
		{
			var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, Margin = Padding.Empty };
			panel.Controls.AddRange(new Control[] { bookBox, chapterBox, verseBox });
			Controls.Add(panel);
			Size = new System.Drawing.Size(230, 26);
			foreach (ComboBox box in new[] { bookBox, chapterBox, verseBox })
			{
				box.SelectedIndexChanged += Box_SelectedIndexChanged;
				box.GotFocus += (s, e) => TextBoxGotFocus?.Invoke(this, e);
			}
			copyItem.Click += (s, e) => Clipboard.SetText(verseRef.ToString());
			pasteItem.Click += (s, e) => Paste(Clipboard.GetText());
			ContextMenuStrip = new ContextMenuStrip();
			ContextMenuStrip.Items.AddRange(new ToolStripItem[] { copyItem, pasteItem });
			FillBoxes();
		}

		private static ComboBox NewBox(int width) =>
			new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = width, Margin = new Padding(0, 0, 2, 0) };

		public event PropertyChangedEventHandler VerseRefChanged;

		/// <summary>Raised when one of the boxes gets the focus.</summary>
		public event EventHandler TextBoxGotFocus;

		/// <summary>The name shown for a book id; the id itself unless set.</summary>
		public Func<string, string> GetLocalizedBookName { get; set; } = id => id;

		/// <summary>With true every book of the canon is offered, else only the books of BooksPresentSet.</summary>
		public bool ShowEmptyBooks
		{
			get => showEmptyBooks;
			set
			{
				showEmptyBooks = value;
				FillBoxes();
			}
		}

		public BookSet BooksPresentSet
		{
			get => booksPresentSet;
			set
			{
				booksPresentSet = value ?? new BookSet();
				FillBoxes();
			}
		}

		public VerseRef VerseRef
		{
			get => verseRef;
			set
			{
				verseRef = value;
				if (verseRef.Versification == null)
					verseRef.Versification = ScrVers.English;
				FillBoxes();
			}
		}

		public string ToolTipBookSelector
		{
			get => toolTip.GetToolTip(bookBox);
			set => toolTip.SetToolTip(bookBox, value);
		}

		public string ToolTipChapterSelector
		{
			get => toolTip.GetToolTip(chapterBox);
			set => toolTip.SetToolTip(chapterBox, value);
		}

		public string ToolTipVerseSelector
		{
			get => toolTip.GetToolTip(verseBox);
			set => toolTip.SetToolTip(verseBox, value);
		}

		/// <summary>The texts of the context menu's items that copy and paste the reference.</summary>
		public void SetContextMenuLabels(string copyLabel, string pasteLabel)
		{
			copyItem.Text = copyLabel;
			pasteItem.Text = pasteLabel;
		}

		public void GotoBookField() => bookBox.Focus();

		public void NextVerse()
		{
			VerseRef next = verseRef;
			next.NextVerse();
			if (OfferedBooks().Contains(next.BookNum))
				GoTo(next);
		}

		public void PrevVerse()
		{
			if (verseRef.VerseNum > 1)
				GoTo(verseRef.BookNum, verseRef.ChapterNum, verseRef.VerseNum - 1);
			else if (verseRef.ChapterNum > 1)
				GoTo(verseRef.BookNum, verseRef.ChapterNum - 1, Versification.GetLastVerse(verseRef.BookNum, verseRef.ChapterNum - 1));
		}

		public void NextChapter()
		{
			if (verseRef.ChapterNum < Versification.GetLastChapter(verseRef.BookNum))
				GoTo(verseRef.BookNum, verseRef.ChapterNum + 1, 1);
		}

		public void PrevChapter()
		{
			if (verseRef.ChapterNum > 1)
				GoTo(verseRef.BookNum, verseRef.ChapterNum - 1, 1);
		}

		public void NextBook()
		{
			int book = OfferedBooks().FirstOrDefault(b => b > verseRef.BookNum);
			if (book != 0)
				GoTo(book, 1, 1);
		}

		public void PrevBook()
		{
			int book = OfferedBooks().LastOrDefault(b => b < verseRef.BookNum);
			if (book != 0)
				GoTo(book, 1, 1);
		}

		private ScrVers Versification => verseRef.Versification ?? ScrVers.English;

		private IEnumerable<int> OfferedBooks() =>
			showEmptyBooks ? Enumerable.Range(Canon.FirstBook, Canon.LastBook) : booksPresentSet.SelectedBookNumbers;

		private void Paste(string text)
		{
			try
			{
				GoTo(new VerseRef(text, Versification));
			}
			catch (ArgumentException)
			{
				// Text that is no reference leaves the control as it is.
			}
		}

		private void GoTo(int book, int chapter, int verse) => GoTo(new VerseRef(book, chapter, verse, Versification));

		private void GoTo(VerseRef newRef)
		{
			VerseRef = newRef;
			VerseRefChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(VerseRef)));
		}

		private void Box_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (updating)
				return;
			int book = (bookBox.SelectedItem as BookItem)?.Number ?? verseRef.BookNum;
			bool bookChanged = book != verseRef.BookNum;
			int chapter = bookChanged ? 1 : chapterBox.SelectedIndex + 1;
			int verse = bookChanged || sender == chapterBox ? 1 : verseBox.SelectedIndex + 1;
			GoTo(book, Math.Max(chapter, 1), Math.Max(verse, 1));
		}

		/// <summary>Fills the boxes with the offered books, the chapters of the book and the verses of the chapter.</summary>
		private void FillBoxes()
		{
			updating = true;
			try
			{
				bookBox.Items.Clear();
				foreach (int num in OfferedBooks())
					bookBox.Items.Add(new BookItem(num, GetLocalizedBookName(Canon.BookNumberToId(num))));
				bookBox.SelectedItem = bookBox.Items.Cast<BookItem>().FirstOrDefault(b => b.Number == verseRef.BookNum);
				Fill(chapterBox, Versification.GetLastChapter(verseRef.BookNum), verseRef.ChapterNum);
				Fill(verseBox, Versification.GetLastVerse(verseRef.BookNum, verseRef.ChapterNum), verseRef.VerseNum);
			}
			finally
			{
				updating = false;
			}
		}

		private static void Fill(ComboBox box, int count, int selected)
		{
			box.Items.Clear();
			for (int i = 1; i <= count; i++)
				box.Items.Add(i.ToString());
			box.SelectedIndex = selected >= 1 && selected <= count ? selected - 1 : -1;
		}

		private sealed class BookItem
		{
			public BookItem(int number, string name)
			{
				Number = number;
				Name = name;
			}

			public int Number { get; }

			public string Name { get; }

			public override string ToString() => Name;
		}
	}

	/// <summary>A VerseControl on a tool strip.</summary>
	public class ToolStripVerseControl : ToolStripControlHost
	{
		public ToolStripVerseControl() : base(new VerseControl())
		{
		}

		public VerseControl VerseControl => (VerseControl)Control;
	}
}
