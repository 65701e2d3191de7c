using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using quavitra;

namespace Paratext.Base
{
	/// <summary>
	/// Asks for the HTML of one row of an HtmlVirtualListControl; the handler sets Html to the
	/// row's cells (the td elements).
	/// </summary>
	public class HtmlVirtualListItemRenderEventArgs : EventArgs
	{
		public HtmlVirtualListItemRenderEventArgs(int index)
		{
			Index = index;
		}

		public int Index { get; }

		public string Html { get; set; }
	}

	/// <summary>
	/// Tells which row became selected (-1 for none).
	/// </summary>
	public class SelectedIndexChangedEventArgs : EventArgs
	{
		public SelectedIndexChangedEventArgs(int selectedIndex)
		{
			SelectedIndex = selectedIndex;
		}

		public int SelectedIndex { get; }
	}

	/// <summary>
	/// A list shown as an HTML table: the owner sets the number of rows and gives the HTML of
	/// each row through RenderItem when the list is drawn. Clicking a row selects it, as the
	/// SelectionMode allows.
	/// </summary>
	public class HtmlVirtualListControl : HtmlBaseControl
	{
		private const string rowIdPrefix = "vlrow";
		private int itemCount;
		private string css = "";
		private string headerHtml = "";
		private string footerHtml = "";
		private string followHtml;
		private SelectionMode selectionMode = SelectionMode.One;
		private readonly SortedSet<int> selected = new SortedSet<int>();

		public event EventHandler<HtmlVirtualListItemRenderEventArgs> RenderItem;
		public event EventHandler<SelectedIndexChangedEventArgs> SelectedIndexChanged;

		protected override void CreateHtmlEditorAdaptor()
		{
			if (ReallyInDesignMode)
				return;
			_htmlEditor = new HtmlEditorAdaptor { Dock = DockStyle.Fill, IsDesignMode = false };
			_htmlEditor.HtmlEvent += HtmlEditor_HtmlEvent;
			Controls.Add(_htmlEditor);
		}

		/// <summary>
		/// The number of rows; setting it draws the list anew and drops selections past the end.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int ItemCount
		{
			get => itemCount;
			set
			{
				itemCount = value;
				if (selected.RemoveWhere(i => i >= itemCount) > 0)
					OnSelectedIndexChanged();
				Render();
			}
		}

		/// <summary>Style sheet of the list's page.</summary>
		[DefaultValue("")]
		public string Css
		{
			get => css;
			set { css = value ?? ""; Render(); }
		}

		/// <summary>The header cells (th elements) of the table.</summary>
		[DefaultValue("")]
		public string HeaderHtml
		{
			get => headerHtml;
			set { headerHtml = value ?? ""; Render(); }
		}

		/// <summary>HTML shown below the table.</summary>
		[DefaultValue("")]
		public string FooterHtml
		{
			get => footerHtml;
			set { footerHtml = value ?? ""; Render(); }
		}

		/// <summary>HTML shown below the footer, e.g. a "more" link; null for none.</summary>
		[DefaultValue(null)]
		public string FollowHtml
		{
			get => followHtml;
			set { followHtml = value; Render(); }
		}

		/// <summary>Whether the mouse pointer stays an arrow over links and text.</summary>
		[DefaultValue(false)]
		public bool ForceArrowCursor { get; set; }

		/// <summary>The least height of a row in pixels.</summary>
		[DefaultValue(0)]
		public int MinItemHeight { get; set; }

		/// <summary>Rows scrolled by one step of the arrow keys.</summary>
		[DefaultValue(0)]
		public int SmallChange { get; set; }

		[DefaultValue(SelectionMode.One)]
		public SelectionMode SelectionMode
		{
			get => selectionMode;
			set
			{
				selectionMode = value;
				if (value == SelectionMode.None && selected.Count > 0)
					SetSelection(Enumerable.Empty<int>());
			}
		}

		/// <summary>
		/// The first selected row, or -1; setting it selects that row alone (-1 clears).
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectedIndex
		{
			get => selected.Count == 0 ? -1 : selected.Min;
			set => SetSelection(value >= 0 && value < itemCount ? new[] { value } : new int[0]);
		}

		/// <summary>
		/// All selected rows, in order.
		/// </summary>
		[Browsable(false)]
		public IEnumerable<int> SelectedIndices => selected.ToList();

		private void SetSelection(IEnumerable<int> rows)
		{
			var newRows = new SortedSet<int>(selectionMode == SelectionMode.None ? Enumerable.Empty<int>() : rows);
			if (newRows.SetEquals(selected))
				return;
			selected.Clear();
			selected.UnionWith(newRows);
			Render();
			OnSelectedIndexChanged();
		}

		private void OnSelectedIndexChanged()
		{
			SelectedIndexChanged?.Invoke(this, new SelectedIndexChangedEventArgs(SelectedIndex));
		}

		/// <summary>
		/// The page of the list: header, one table row per item as RenderItem gives it, footer.
		/// </summary>
		private string GetHtml()
		{
			var html = new StringBuilder();
			html.Append("<html><head><meta charset='utf-8'/><style>");
			html.Append(css);
			html.Append(" tr.selected { background: Highlight; color: HighlightText; }");
			if (MinItemHeight > 0)
				html.Append(" tr.item { height: " + MinItemHeight + "px; }");
			if (ForceArrowCursor)
				html.Append(" body, a { cursor: default; }");
			html.Append("</style></head><body><table>");
			if (headerHtml != "")
				html.Append("<tr>").Append(headerHtml).Append("</tr>");
			for (int i = 0; i < itemCount; i++)
			{
				var args = new HtmlVirtualListItemRenderEventArgs(i);
				RenderItem?.Invoke(this, args);
				html.AppendFormat("<tr id='{0}{1}' class='item{2}'>", rowIdPrefix, i, selected.Contains(i) ? " selected" : "");
				html.Append(args.Html ?? "<td/>").Append("</tr>");
			}
			html.Append("</table>").Append(footerHtml).Append(followHtml ?? "").Append("</body></html>");
			return html.ToString();
		}

		private void Render()
		{
			if (_htmlEditor == null || !IsHandleCreated)
				return;
			_htmlEditor.LoadDocument(GetHtml());
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			Render();
		}

		/// <summary>
		/// A click selects the row clicked: with Ctrl or a multiple selection mode it is added to
		/// or taken from the selection. A double click is raised as the control's DoubleClick.
		/// </summary>
		private void HtmlEditor_HtmlEvent(object sender, HtmlEventArgs e)
		{
			var evt = e.Event;
			if (evt == null || (evt.EventType != "click" && evt.EventType != "dblclick"))
				return;
			int row = RowOf(evt.SrcElement);
			if (row < 0)
				return;
			if (evt.EventType == "dblclick")
			{
				SelectedIndex = row;
				OnDoubleClick(EventArgs.Empty);
				return;
			}
			bool multiple = selectionMode == SelectionMode.MultiSimple ||
				(selectionMode == SelectionMode.MultiExtended && evt.CtrlKey);
			if (!multiple)
				SetSelection(new[] { row });
			else if (selected.Contains(row))
				SetSelection(selected.Where(i => i != row));
			else
				SetSelection(selected.Concat(new[] { row }));
		}

		private static int RowOf(IHTMLElement element)
		{
			for (var e = element; e != null; e = e.parentElement)
			{
				string id = e.id;
				if (id != null && id.StartsWith(rowIdPrefix, StringComparison.Ordinal) &&
					int.TryParse(id.Substring(rowIdPrefix.Length), out int row))
					return row;
			}
			return -1;
		}
	}
}
