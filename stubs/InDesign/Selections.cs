// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	/// <summary>
	/// What is selected: in a document, its page items or text; in a library's panel, its assets.
	/// Nobody works in the host here, so only the program's own Select calls change it.
	/// </summary>
	internal static class Selections
	{
		/// <summary>Selects the item alone, or adds it to what is selected.</summary>
		internal static void Select(List<object> selected, object item, object existingSelection)
		{
			if (selected == null)
				return;
			if (!(existingSelection is idSelectionOptions options && options == idSelectionOptions.idAddTo))
				selected.Clear();
			if (item is IEnumerable items && !(item is ModelObject))
				selected.AddRange(items.Cast<object>().Where(i => !selected.Contains(i)));
			else if (item != null && !selected.Contains(item))
				selected.Add(item);
		}
	}

	public partial class Document
	{
		[System.NonSerialized]
		private List<object> selected;

		internal List<object> Selected => selected ?? (selected = new List<object>());

		/// <summary>What is selected in the document (items no longer there are left out).</summary>
		public dynamic Selection
		{
			get => Objects.Of(Selected.Where(s => !(s is ModelObject m) || !m.Deleted).ToArray());
			set => Selections.Select(Selected, (object)value, null);
		}

		public void Select(object SelectableItems, object ExistingSelection = null) => Selections.Select(Selected, SelectableItems, ExistingSelection);
	}

	public partial class Application
	{
		/// <summary>The active document's selection (nothing when no document is open).</summary>
		public dynamic Selection
		{
			get => ActiveDocument == null ? Objects.Of() : (object)ActiveDocument.Selection;
			set => ActiveDocument?.Select((object)value);
		}
	}

	public partial class LibraryPanel
	{
		internal List<object> Selected { get; } = new List<object>();

		public dynamic Selection => Objects.Of(Selected.Where(s => !((ModelObject)s).Deleted).ToArray());
	}

	public partial class Asset
	{
		/// <summary>Selects the asset in its library's panel.</summary>
		public void Select(object ExistingSelection = null) =>
			Selections.Select((Owner as Library)?.AssociatedPanel.Selected, this, ExistingSelection);
	}
}
