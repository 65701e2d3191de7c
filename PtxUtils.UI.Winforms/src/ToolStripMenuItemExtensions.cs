/*
 * Walks a menu item's OwnerItem chain upward to return the top-level item that owns it.
 */
using System.Windows.Forms;

namespace PtxUtils.UI.Winforms
{
	public static class ToolStripMenuItemExtensions
	{
		public static ToolStripItem GetTopLevelOwnerItem(this ToolStripMenuItem menuItem)
		{
			ToolStripItem ownerItem = menuItem;
			// An item with no owner returns itself.
			while (ownerItem.OwnerItem != null)
				ownerItem = ownerItem.OwnerItem;
			return ownerItem;
		}
	}
}
