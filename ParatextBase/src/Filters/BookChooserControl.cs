using System;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using SIL.Scripture;

namespace Paratext.Base.Filters
{
	/// <summary>
	/// Lists the available books with a check box each, so the user can pick some of them.
	/// </summary>
	public class BookChooserControl : UserControl
	{
		private readonly CheckedListBox bookList = new CheckedListBox { Dock = DockStyle.Fill, MultiColumn = true, ColumnWidth = 60, IntegralHeight = false };
		private readonly Button selectAll = new Button { AutoSize = true };
		private readonly Button selectNone = new Button { AutoSize = true };
		private bool enableControls = true;
		private bool settingUp;

		/// <summary>
		/// Raised whenever the selected books change.
		/// </summary>
		public event EventHandler<EventArgs> BooksChanged;

		public BookChooserControl()
		{
			selectAll.Text = Localizer.Str("Select all");
			selectNone.Text = Localizer.Str("Clear all");
			selectAll.Click += (s, e) => SetAllChecked(true);
			selectNone.Click += (s, e) => SetAllChecked(false);
			bookList.ItemCheck += (s, e) => BeginInvokeBooksChanged();
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true };
			buttons.Controls.Add(selectAll);
			buttons.Controls.Add(selectNone);
			Controls.Add(bookList);
			Controls.Add(buttons);
		}

		/// <summary>
		/// Shows the available books, checking those that are selected.
		/// </summary>
		public void Setup(BookSet availableBooks, BookSet selectedBooks)
		{
			settingUp = true;
			bookList.Items.Clear();
			foreach (int bookNum in availableBooks.SelectedBookNumbers)
				bookList.Items.Add(new BookItem(bookNum), selectedBooks.IsSelected(bookNum));
			settingUp = false;
			OnBooksChanged();
		}

		/// <summary>
		/// The checked books.
		/// </summary>
		public BookSet SelectedBooks
		{
			get
			{
				var books = new BookSet();
				foreach (BookItem item in bookList.CheckedItems)
					books.Add(item.BookNum);
				return books;
			}
		}

		/// <returns><c>true</c> if every available book is checked</returns>
		public bool AllBooksSelected => bookList.CheckedItems.Count == bookList.Items.Count;

		/// <summary>
		/// Whether the user may change the selection.
		/// </summary>
		public bool EnableControls
		{
			get => enableControls;
			set
			{
				enableControls = value;
				bookList.Enabled = selectAll.Enabled = selectNone.Enabled = value;
			}
		}

		/// <summary>
		/// When set, one click toggles a book, leaving the others as they are.
		/// </summary>
		public bool UseStickySelect
		{
			get => bookList.CheckOnClick;
			set => bookList.CheckOnClick = value;
		}

		private void SetAllChecked(bool check)
		{
			settingUp = true;
			for (int i = 0; i < bookList.Items.Count; i++)
				bookList.SetItemChecked(i, check);
			settingUp = false;
			OnBooksChanged();
		}

		/// <summary>
		/// ItemCheck comes before the check state changes, so the change is reported afterwards.
		/// </summary>
		private void BeginInvokeBooksChanged()
		{
			if (settingUp)
				return;
			if (IsHandleCreated)
				BeginInvoke((Action)OnBooksChanged);
			else
				OnBooksChanged();
		}

		private void OnBooksChanged()
		{
			BooksChanged?.Invoke(this, EventArgs.Empty);
		}

		private class BookItem
		{
			public BookItem(int bookNum)
			{
				BookNum = bookNum;
			}

			public int BookNum { get; }

			public override string ToString() => Canon.BookNumberToId(BookNum);
		}
	}
}
