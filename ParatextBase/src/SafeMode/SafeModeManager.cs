using System.Collections.Generic;
using System.Windows.Forms;

namespace Paratext.Base.SafeMode
{
	/// <summary>
	/// Keeps which menu items are unsafe, i.e. hidden or blocked while the program runs in safe
	/// mode. Nothing here starts safe mode, so no item is blocked.
	/// </summary>
	public class SafeModeManager
	{
		private readonly HashSet<ToolStripItem> unsafeItems = new HashSet<ToolStripItem>();

		public static SafeModeManager Default { get; } = new SafeModeManager();

		/// <summary>Whether the program runs in safe mode.</summary>
		public bool InSafeMode { get; private set; }

		/// <summary>Whether the item is one that safe mode hides.</summary>
		public bool IsControlUnsafe(ToolStripItem item) => unsafeItems.Contains(item);

		/// <summary>Whether the item may not be used now.</summary>
		public bool IsControlBlocked(ToolStripItem item) => InSafeMode && IsControlUnsafe(item);

		/// <summary>
		/// Hides the unsafe items of a menu while in safe mode.
		/// </summary>
		public void SetupControl(ToolStrip menu)
		{
			foreach (ToolStripItem item in menu.Items)
				if (IsControlBlocked(item))
					item.Visible = false;
		}
	}
}
