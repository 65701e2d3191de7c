using Paratext.Data;
using Paratext.Data.ProjectSettingsAccess;
using System.Windows.Forms;
using Paratext.Data.Languages;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// There are several variables that control enabled, visible, and checked status of menu items.
	/// Many are static, and this interface allows us to recompute appropriately for tests (e.g.).
	/// many of its methods are only used in MainWindow, but they are provided here for the convenience
	/// of those who may be tempted to override them).
	/// </summary>
	public interface IUpdateMenus
	{
		/// <summary>
		/// Turn ALL primary menus on or off. This affects both the main menu and those of all subwindows.
		/// </summary>
		/// <param name="enabled"></param>
		void SetAllMenus(bool enabled);

		/// <summary>
		/// Update all menu items based on current application state. Also the class that uses this, updates
		/// all plugin menu items and command items and the status pane.
		/// </summary>
		void UpdateMenuStatus();
	}
}
