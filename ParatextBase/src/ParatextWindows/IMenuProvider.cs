namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// Interface for showing the menu of any window that provides a main menu, or one specific to the focused window.
	/// </summary>
	internal interface IMenuProvider
	{
		/// <summary>
		/// Toggles the ShowMenu property of all menus
		/// </summary>
		void ToggleShowMenu(string acceleratorKey = null);
	}
}
