/*
 * Checks the book chooser form by reaching into its child controls. The recursive Find helper
 * locates the inner checked list, the tab control and the chooser control. Each test then changes
 * check states directly and reads the result back from the form: the selected passages, whether
 * every book is chosen, the OK button's state and how many tab pages there are.
 */
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Base.CommonForms;
using Paratext.Base.Filters;
using Paratext.Data.Filters;
using SIL.Scripture;

namespace ParatextBase.Tests
{
	/// <summary>
	/// STA apartment is set because Windows Forms controls and their handles must be created on a
	/// single-threaded apartment thread.
	/// </summary>
	[TestFixture]
	[Apartment(System.Threading.ApartmentState.STA)]
	public class BookChooserTests
	{
		/// <summary>
		/// Depth-first search through Controls in their stored order: a direct child of type T
		/// wins, otherwise each child's subtree is searched before moving to the next sibling;
		/// returns null when nothing in the tree matches, so callers chaining Find get a
		/// NullReferenceException rather than an assertion if a control is missing.
		/// </summary>
		private static T Find<T>(Control parent) where T : Control
		{
			foreach (Control child in parent.Controls)
			{
				if (child is T found)
					return found;
				var inner = Find<T>(child);
				if (inner != null)
					return inner;
			}
			return null;
		}

		[Test]
		public void SelectedPassages_GivesTheBooksTheUserChecked()
		{
			var available = new BookSet(new[] { "GEN", "EXO", "LEV", "MAT" });
			// The third argument pre-checks EXO, so the test must both add and remove checks to
			// prove the result comes from the list's current state.
			using (var form = new BookChooserForm("Books", available, new BookSet(new[] { "EXO" })))
			{
				var list = Find<CheckedListBox>(Find<BookChooserControl>(form));
				// Items are listed in the order of the available set, so list indexes 0 to 3 map
				// to GEN, EXO, LEV, MAT in the calls below.
				CollectionAssert.AreEqual(new[] { "GEN", "EXO", "LEV", "MAT" }, list.Items.Cast<object>().Select(i => i.ToString()));

				list.SetItemChecked(0, true);  // GEN
				list.SetItemChecked(1, false); // EXO
				list.SetItemChecked(3, true);  // MAT

				var chosen = (BookSet)form.SelectedPassages;
				CollectionAssert.AreEqual(new[] { "GEN", "MAT" }, chosen.SelectedBookIds);
				// LEV stays unchecked, so even with three of four books once checked the form does
				// not report all books.
				Assert.IsFalse(form.AllBooksSelected);
			}
		}

		[Test]
		public void RequireSelectedBook_with_every_book_unchecked_disables_OK()
		{
			// Only GEN starts checked, so unchecking index 0 leaves no book selected at all.
			using (var form = new BookChooserForm("Books", new BookSet(new[] { "GEN", "EXO" }), new BookSet(new[] { "GEN" })))
			{
				form.RequireSelectedBook = true;
				var chooser = Find<BookChooserControl>(form);
				Assert.IsNotNull(chooser.Handle); // so the change is reported after the check state changes
				// Find with searchAllChildren true looks through nested containers; Single also
				// asserts there is exactly one control with that name.
				var ok = (Button)form.Controls.Find("cmdOK", true).Single();

				Find<CheckedListBox>(chooser).SetItemChecked(0, false);
				// Pumps pending window messages so any handler reacting to the check change has
				// run before OK is inspected.
				Application.DoEvents();

				Assert.IsFalse(ok.Enabled);
			}
		}

		[Test]
		public void Without_a_project_the_priorities_tab_is_left_out()
		{
			// An empty book set is passed as the selection; with no project given, only one tab
			// page remains.
			using (var form = new BookChooserForm("Books", new BookSet(new[] { "GEN" }), new BookSet()))
			{
				var tabs = Find<TabControl>(form);
				Assert.AreEqual(1, tabs.TabPages.Count);
			}
		}
	}
}
