/*
 * Exercises the virtual HTML list. Rows are never stored; each row's HTML is asked for through the
 * RenderItem event, by index, up to ItemCount. Selection is tracked as an index that is reported
 * through SelectedIndexChanged and is cleared when the item count drops below it or when the
 * selection mode forbids it.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Base;

namespace ParatextBase.Tests
{
	[TestFixture]
	[Apartment(System.Threading.ApartmentState.STA)]
	public class HtmlVirtualListTests
	{
		[Test]
		public void RowsComeFromRenderItem_AndSelectionIsReported()
		{
			var names = new List<string> { "GEN", "EXO", "LEV" };
			using (var list = new HtmlVirtualListControl())
			{
				list.HeaderHtml = "<th>Book</th>";
				// The handler reads names by index, so the control must only ask for indexes below
				// ItemCount.
				list.RenderItem += (s, e) => e.Html = "<td>" + names[e.Index] + "</td>";
				var reported = new List<int>();
				list.SelectedIndexChanged += (s, e) => reported.Add(e.SelectedIndex);
				list.CreateControl();
				list.ItemCount = names.Count;

				string html = list.HtmlEditor.GetDocumentSource();
				StringAssert.Contains("<th>Book</th>", html);
				// GEN appears before LEV in the generated source, showing rows are rendered in
				// index order.
				Assert.Less(html.IndexOf("<td>GEN</td>"), html.IndexOf("<td>LEV</td>"));

				list.SelectedIndex = 2;
				list.ItemCount = 2; // the selected row is gone
				// Two events: 2 when selected, then -1 when shrinking the count to 2 removed index
				// 2.
				CollectionAssert.AreEqual(new[] { 2, -1 }, reported);
				Assert.AreEqual(-1, list.SelectedIndex);
			}
		}

		[Test]
		public void SelectionModeNone_KeepsNothingSelected()
		{
			using (var list = new HtmlVirtualListControl { SelectionMode = SelectionMode.None })
			{
				list.RenderItem += (s, e) => e.Html = "<td/>";
				list.ItemCount = 3;
				// With SelectionMode.None the assignment is ignored; SelectedIndex stays -1 and
				// SelectedIndices is empty.
				list.SelectedIndex = 1;
				Assert.AreEqual(-1, list.SelectedIndex);
				Assert.IsFalse(list.SelectedIndices.Any());
			}
		}
	}
}
