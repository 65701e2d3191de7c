/*
 * Supplies window menu items and is notified when full menus are toggled.
 */
using System.Collections.Generic;

namespace HelpSystem
{
	public interface IWindowMenuProvider
	{
		IEnumerable<WindowMenuItem> GetWindowMenuItems();

		void FullMenusToggled();
	}
}
