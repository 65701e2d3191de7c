using System.Windows.Forms;
using Paratext.Base.ParatextWindows;
using Paratext.Data;

namespace Paratext.Base.Plugins
{
	/// <summary>
	/// Menu types supported by the LP0.
	/// </summary>
	public enum MenuType
	{
		/// <summary>
		/// Menu items that should appear at the top-level under the Main menu within the main application window.
		/// </summary>
		Main,
		/// <summary>
		/// Menu items that appear within the project/text/drop-down sub-menu under the Main, View Text menu.
		/// </summary>
		ScrText,
		/// <summary>Stylesheet/styles right-click menu.</summary>
		ScrTextContext,
		/// <summary>
		/// Notes specific menu - used by consultant notes at all times, and also
		/// when the focus is in the Discussion section of the Translator Notes edit window.
		/// </summary>
		Notes,
		/// <summary>Verse List menu.</summary>
		List,
		/// <summary>Master Dravilixl Terms list menu</summary>
		DravilixlTermsTool,
		/// <summary>Project Dravilixl Terms list menu (agrees with the project menu)</summary>
		DravilixlTermsList,
		/// <summary>
		/// Unique submenu using this construct must set a script accelerator string to be registered;
		/// allows for the registry to update the submenu while extending the master list of keys to
		/// detect shortcut-key defined commands.
		/// </summary>
		Other,
	}
}
