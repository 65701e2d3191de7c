// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	/// <summary>Each document has its layout window (nothing is drawn), showing one of its pages.</summary>
	public partial class LayoutWindows
	{
		internal override IList<LayoutWindow> Items
		{
			get
			{
				if (base.Items.Count == 0 && Owner is Document)
					AddNew(new LayoutWindow());
				return base.Items;
			}
		}
	}

	public partial class LayoutWindow
	{
		/// <summary>The page shown: the document's first page until another is made active.</summary>
		public Page ActivePage
		{
			get
			{
				var page = Get<Page>();
				return page != null && !page.Deleted ? page : OwnerDocument?.Pages.Items.FirstOrDefault();
			}
			set => Set(value);
		}

		public dynamic ActiveSpread => ActivePage?.Owner;
	}

	public partial class Page
	{
		/// <summary>Selecting a page makes it the page its document's window shows.</summary>
		public void Select(object ExistingSelection = null)
		{
			var window = OwnerDocument?.LayoutWindows.Items.FirstOrDefault();
			if (window != null)
				window.ActivePage = this;
		}
	}

	public partial class Application
	{
		/// <summary>The active document's window (none when no document is open), a Variant as the host gives it.</summary>
		public object ActiveWindow => ActiveDocument?.LayoutWindows.Items.FirstOrDefault();
	}
}
