/*
 * Lets the user pick either a set of books or a set of translation priorities, and the tab that is
 * active when the result is read decides which one SelectedPassages returns. The constructor fills
 * the book control from the passed selection and the priority control from the project, then
 * removes the priorities tab when there is no project. Book changes, priority changes, tab
 * switches and the first showing of the form all call UpdateState. UpdateState decides whether OK
 * is enabled and rewrites the help box text for the current tab.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Base.Filters;
using Paratext.Base.Help;
using Paratext.Base.ParatextWindows;
using Paratext.Base.ProjectProgress;
using Paratext.Base.Themes;
using Paratext.Data;
using Paratext.Data.Filters;
using Paratext.Data.ProjectProgress;
using PtxUtils.UI;
using SIL.Scripture;

namespace Paratext.Base.CommonForms
{
	/// ----------------------------------------------------------------------------------
	/// <summary>
	/// A dialog that allows the user to pick books.
	/// </summary>
	/// ----------------------------------------------------------------------------------
	[ParatextWMClass]
	public partial class BookChooserForm : Form
	{
		/// ------------------------------------------------------------------------------
		private BookChooserForm() :
			base()
		{
			InitializeComponent();
			// Runs after InitializeComponent, because the controls it localizes are created there.
			ParatextLocalizer.Ctrl(this);
		}

		/// ------------------------------------------------------------------------------
		public BookChooserForm(string caption, BookSet availableBooks, BookSet selectedBooks,
			ScrText scrText = null, bool useStickySelect = false, bool enableControls = true)
			: this(caption, availableBooks, new SelectedPassages(selectedBooks), scrText,
				useStickySelect, enableControls)
		{
		}

		/// ------------------------------------------------------------------------------
		public BookChooserForm(string caption, BookSet availableBooks,
			SelectedPassages selectedPassages, ScrText scrText = null, bool useStickySelect = false,
			bool enableControls = true)
			: this()
		{
			DialogRestorer.Register(this);

			this.scrText = scrText;
			this.availableBooks = new BookSet(availableBooks);
			Text = caption;
			// Saves the designer help text before UpdateState first overwrites
			// helpBoxControl.Text. formatHelpText appends this saved text on the books tab;
			// without this line that text would be lost after the first update.
			baseText = helpBoxControl.Text;
			bookChooserCtrl.EnableControls = enableControls;
			this.enableControls = enableControls;
			// A null result paired with non-null passages is treated below as a priority-based
			// selection. The book control then starts with an empty set.
			BookSet selBooks = (BookSet)selectedPassages;
			bookChooserCtrl.Setup(availableBooks, selBooks ?? new BookSet());
			bookChooserCtrl.UseStickySelect = useStickySelect;

			if (selBooks == null && selectedPassages != null)
				tabControl1.SelectedTab = tabPriorities;

			// Without a project there is nothing to read priorities from, so the tab is removed
			// and only the books tab is left.
			if (scrText == null)
			{
				tabControl1.TabPages.Remove(tabPriorities);
			}
			else
			{
				pscPriorities.SetUp(scrText);
				// Null passages leave no priority selected.
				pscPriorities.SelectedPriorityIds = selectedPassages?.PriorityIds ?? Enumerable.Empty<string>();
			}
			UpdateState();
		}

		/// <summary>
		/// Gets and sets the tooltip for the priorities tab.
		/// </summary>
		public string PriorityHelpText { private get; set; } = Localizer.Str("Choose the desired priorities. Click anywhere in a row to select that priority. Click the checkbox in the header row to select or deselect all priorities.");

		/// ------------------------------------------------------------------------------
		public SelectedPassages SelectedPassages
		{
			get
			{
				// Builds a new SelectedPassages on every read, from whichever tab is selected at
				// that moment.
				return tabControl1.SelectedTab == tabBooks ?
					new SelectedPassages(bookChooserCtrl.SelectedBooks) :
					new SelectedPassages(pscPriorities.SelectedPriorityIds.ToList(), scrText);
			}
		}

		/// <returns><c>true</c> if all writable books are selected</returns>
		public bool AllBooksSelected => bookChooserCtrl.AllBooksSelected;

		/// ------------------------------------------------------------------------------
		/// <returns><c>true</c> if a selection of books is required</returns>
		public bool RequireSelectedBook { private get; set; } = false;

		/// ------------------------------------------------------------------------------
		/// <summary>
		/// Gets and sets the tooltip for the books tab.
		/// </summary>
		public string BookHelpText { private get; set; } = null;

		/// ------------------------------------------------------------------------------
		private void cmdOK_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.OK;
		}

		/// ------------------------------------------------------------------------------
		private void bookChooserCtrl_BooksChanged(object sender, EventArgs e)
		{
			UpdateState();
		}

		/// ------------------------------------------------------------------------------
		protected override void OnShown(System.EventArgs e)
		{
			base.OnShown(e);
			// Null arguments are fine because the handler ignores them. Running UpdateState again
			// here matters because its first test uses bookChooserCtrl.Visible, which WinForms
			// reports as false until the form is actually shown.
			bookChooserCtrl_BooksChanged(null, null);
		}

		/// ------------------------------------------------------------------------------
		private void btnPriorities_Click(object sender, EventArgs e)
		{
			using (var frm = new TranslationPrioritiesForm(scrText))
			{
				// Reloads the priority list only when the editor is closed with OK.
				if (frm.ShowDialog(this) == DialogResult.OK)
					pscPriorities.SetUp(scrText);
			}
		}

		/// ------------------------------------------------------------------------------
		private void pscPriorities_PrioritiesChanged(object sender, EventArgs e)
		{
			UpdateState();
		}

		/// ------------------------------------------------------------------------------
		private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
		{
			UpdateState();
		}

		/// ------------------------------------------------------------------------------
		private void UpdateState()
		{
			bool priorityTab = tabControl1.SelectedTab == tabPriorities;
			btnPriorities.Visible = priorityTab;

			// On the books tab, OK is enabled when books are selected or none are required; e.g.
			// with RequireSelectedBook true and zero books, every clause is false and OK is
			// disabled. On the priorities tab, OK depends only on whether the project defines at
			// least one priority.
			if ((bookChooserCtrl.Visible && enableControls && (bookChooserCtrl.SelectedBooks.Count > 0 || !RequireSelectedBook)) ||
				(!btnPriorities.Visible && (bookChooserCtrl.SelectedBooks.Count > 0 || !RequireSelectedBook)) ||
				(btnPriorities.Visible && TranslationPriorities.Get(scrText).DefinedPriorities.Any()))
			{
				cmdOK.Enabled = true;
			}
			else
			{
				cmdOK.Enabled = false;
			}

			// Only the books tab text gets the saved designer text appended.
			helpBoxControl.Text = priorityTab ?
				formatHelpText(PriorityHelpText, false) : formatHelpText(BookHelpText, true);
		}

		/// ------------------------------------------------------------------------------
		private string formatHelpText(string help, bool includeBase)
		{
			// Worked example: "Pick books " is trimmed, gets a period and then a space, giving
			// "Pick books. " followed by the base text. A null or blank input adds nothing, so
			// only the base text, or an empty string, is left.
			if (help == null)
				help = "";

			help = help.Trim();

			if (help != "")
			{
				if (help[help.Length - 1] != '.')
					help += ".";

				help += " ";
			}

			if (includeBase && baseText != null)
				help += baseText;

			return help;
		}

		/// ------------------------------------------------------------------------------
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// All four fields are set once by the public constructor and never changed after that.
		/// </summary>
		private readonly BookSet availableBooks;
		private readonly bool enableControls;
		private readonly string baseText;
		private readonly ScrText scrText;
	}
}
