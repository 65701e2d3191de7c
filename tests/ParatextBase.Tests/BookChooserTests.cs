using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Base.CommonForms;
using Paratext.Base.Filters;
using Paratext.Data.Filters;
using SIL.Scripture;

namespace ParatextBase.Tests
{
	[TestFixture]
	[Apartment(System.Threading.ApartmentState.STA)]
	public class BookChooserTests
	{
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
			using (var form = new BookChooserForm("Books", available, new BookSet(new[] { "EXO" })))
			{
				var list = Find<CheckedListBox>(Find<BookChooserControl>(form));
				CollectionAssert.AreEqual(new[] { "GEN", "EXO", "LEV", "MAT" }, list.Items.Cast<object>().Select(i => i.ToString()));

				list.SetItemChecked(0, true);  // GEN
				list.SetItemChecked(1, false); // EXO
				list.SetItemChecked(3, true);  // MAT

				var chosen = (BookSet)form.SelectedPassages;
				CollectionAssert.AreEqual(new[] { "GEN", "MAT" }, chosen.SelectedBookIds);
				Assert.IsFalse(form.AllBooksSelected);
			}
		}

		[Test]
		public void Without_a_project_the_priorities_tab_is_left_out()
		{
			using (var form = new BookChooserForm("Books", new BookSet(new[] { "GEN" }), new BookSet()))
			{
				var tabs = Find<TabControl>(form);
				Assert.AreEqual(1, tabs.TabPages.Count);
			}
		}
	}
}
