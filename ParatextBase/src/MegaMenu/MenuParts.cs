using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Paratext.Base.ParatextWindows;

namespace Paratext.Base.MegaMenu
{
	/// <summary>The items a mega menu shows: top menus (items with drop-downs) or the items of one menu.</summary>
	public interface IMenuItemsProvider
	{
		IEnumerable<ToolStripItem> Items { get; }
	}

	/// <summary>The menus of a window's menu strips.</summary>
	public class MenuStripMenuItemsProvider : IMenuItemsProvider
	{
		private readonly List<MenuStrip> menuStrips;

		public MenuStripMenuItemsProvider(IEnumerable<MenuStrip> menuStrips)
		{
			this.menuStrips = menuStrips.ToList();
		}

		public IEnumerable<ToolStripItem> Items => menuStrips.SelectMany(m => m.Items.Cast<ToolStripItem>());
	}

	/// <summary>Some menu items (a submenu).</summary>
	public class MenuItemMenuItemsProvider : IMenuItemsProvider
	{
		private readonly List<ToolStripItem> items;

		public MenuItemMenuItemsProvider(IEnumerable<ToolStripItem> items)
		{
			this.items = items.ToList();
		}

		public IEnumerable<ToolStripItem> Items => items;
	}

	/// <summary>A column of a mega menu: a menu's title and items.</summary>
	public class TopMenu
	{
		public TopMenu(string text, List<ToolStripItem> items)
		{
			Text = text;
			Items = items;
		}

		public string Text { get; }
		public List<ToolStripItem> Items { get; }
		/// <summary>The widest the column may be drawn, in pixels (0: no limit).</summary>
		public int MaxWidth { get; set; }
	}

	/// <summary>Where the arrow keys go from a menu item (the ids of the items).</summary>
	public class MenuNavigation
	{
		public string Up { get; set; }
		public string Down { get; set; }
		public string Left { get; set; }
		public string Right { get; set; }
	}

	/// <summary>The columns of a mega menu, the ids of its items, and keyboard navigation between them.</summary>
	public class MenuData
	{
		private static readonly ConditionalWeakTable<ToolStripItem, string> ids = new ConditionalWeakTable<ToolStripItem, string>();
		private static int nextId;
		private readonly Dictionary<string, List<ToolStripMenuItem>> itemsById = new Dictionary<string, List<ToolStripMenuItem>>();
		private readonly Dictionary<string, MenuNavigation> navigation = new Dictionary<string, MenuNavigation>();

		public MenuData(IMenuItemsProvider menuItemsProvider, bool expanded)
		{
			Expanded = expanded;
			var items = menuItemsProvider.Items.ToList();
			if (items.All(i => i is ToolStripMenuItem menuItem && menuItem.DropDownItems.Count > 0))
				TopMenus = items.Where(i => i.Available).Select(i => new TopMenu(i.Text, ((ToolStripMenuItem)i).DropDownItems.Cast<ToolStripItem>().ToList())).ToList();
			else
				TopMenus = new List<TopMenu> { new TopMenu("", items) };
			foreach (var item in TopMenus.SelectMany(m => m.Items).OfType<ToolStripMenuItem>())
			{
				string id = GetIdForMenuItem(item);
				if (!itemsById.TryGetValue(id, out var list))
					itemsById[id] = list = new List<ToolStripMenuItem>();
				list.Add(item);
			}
			for (int column = 0; column < TopMenus.Count; column++)
			{
				var available = TopMenus[column].Items.OfType<ToolStripMenuItem>().Where(IsAvailable).ToList();
				for (int row = 0; row < available.Count; row++)
				{
					string Neighbour(int otherColumn)
					{
						if (otherColumn < 0 || otherColumn >= TopMenus.Count)
							return null;
						var other = TopMenus[otherColumn].Items.OfType<ToolStripMenuItem>().Where(IsAvailable).ToList();
						return other.Count == 0 ? null : GetIdForMenuItem(other[Math.Min(row, other.Count - 1)]);
					}

					navigation[GetIdForMenuItem(available[row])] = new MenuNavigation
					{
						Up = GetIdForMenuItem(available[(row + available.Count - 1) % available.Count]),
						Down = GetIdForMenuItem(available[(row + 1) % available.Count]),
						Left = Neighbour(column - 1),
						Right = Neighbour(column + 1),
					};
				}
			}
		}

		public List<TopMenu> TopMenus { get; }

		/// <summary>Whether the full menu is shown (else the standard one).</summary>
		public bool Expanded { get; set; }

		/// <summary>Whether the full menu shows more than the standard one (items hidden in the standard menu).</summary>
		public bool ContainsExpandableItems => false;

		public bool IsAvailable(ToolStripItem item) => item.Available;

		/// <summary>The id of a menu item in the page (its name, else a number of its own).</summary>
		public static string GetIdForMenuItem(ToolStripItem item) =>
			!string.IsNullOrEmpty(item.Name) ? item.Name : ids.GetValue(item, i => "menuItem" + System.Threading.Interlocked.Increment(ref nextId));

		/// <summary>The items of an id (several when menus are merged); null for an unknown id.</summary>
		public ToolStripMenuItem[] MenuItemsForId(string id) => itemsById.TryGetValue(id, out var items) ? items.ToArray() : null;

		/// <summary>Where the arrow keys go from the item; null for an item the menu does not show.</summary>
		public MenuNavigation NavigationForMenu(string id) => navigation.TryGetValue(id, out var result) ? result : null;
	}

	/// <summary>The drop-down a mega menu is shown in.</summary>
	public class PopupControl : ToolStripDropDown
	{
		public PopupControl()
		{
			Padding = Padding.Empty;
			DropShadowEnabled = false;
		}
	}

	/// <summary>The keyboard shortcuts of the items of a window's menus, and the accelerator keys of menus.</summary>
	public class KeyboardShortcutHelper
	{
		/// <summary>The key that opens a window's menus (with Alt).</summary>
		public static string windowMenuAcceleratorKey = "M";

		private readonly IUpdateMenus window;
		private readonly Dictionary<Keys, ToolStripMenuItem> shortcuts = new Dictionary<Keys, ToolStripMenuItem>();

		public KeyboardShortcutHelper(IUpdateMenus window)
		{
			this.window = window;
		}

		/// <summary>Takes the shortcuts of the menus' items (and of their submenus).</summary>
		public void AddShortcutsForMenus(IMenuItemsProvider menuItemsProvider, string acceleratorKey)
		{
			void Add(IEnumerable<ToolStripItem> items)
			{
				foreach (var item in items.OfType<ToolStripMenuItem>())
				{
					if (item.ShortcutKeys != Keys.None)
						shortcuts[item.ShortcutKeys] = item;
					Add(item.DropDownItems.Cast<ToolStripItem>());
				}
			}

			Add(menuItemsProvider.Items);
		}

		private static Keys KeyWithModifiers(Keys key, bool shift, bool ctrl, bool alt) =>
			key | (shift ? Keys.Shift : 0) | (ctrl ? Keys.Control : 0) | (alt ? Keys.Alt : 0);

		public bool ShortCutExists(Keys key, bool shift, bool ctrl, bool alt) => shortcuts.ContainsKey(KeyWithModifiers(key, shift, ctrl, alt));

		/// <summary>Runs the item of the shortcut (when it can be run now); false when there is none.</summary>
		public bool TryShortCut(Keys key, bool shift, bool ctrl, bool alt)
		{
			if (!shortcuts.TryGetValue(KeyWithModifiers(key, shift, ctrl, alt), out var item))
				return false;
			window?.UpdateMenuStatus();
			if (!item.Enabled || !item.Available)
				return false;
			item.PerformClick();
			return true;
		}

		/// <summary>The accelerator key of a menu text (the letter after '&amp;'); null when it has none.</summary>
		public static string GetMenuAcceleratorKey(string text)
		{
			int index = text?.IndexOf('&') ?? -1;
			while (index >= 0 && index + 1 < text.Length && text[index + 1] == '&')
				index = text.IndexOf('&', index + 2);
			return index >= 0 && index + 1 < text.Length ? char.ToUpperInvariant(text[index + 1]).ToString() : null;
		}

		/// <summary>The shortcut as shown beside a menu item ("Ctrl+Shift+S"); "" for none.</summary>
		public static string GetStringForKey(Keys keys) =>
			keys == Keys.None ? "" : (string)new KeysConverter().ConvertTo(keys, typeof(string));
	}

	/// <summary>The row of a menu that zooms the window (zoom in, out and a value).</summary>
	public class ZoomMenuItem : ToolStripMenuItem
	{
		public ZoomMenuItem(string text) : base(text)
		{
		}
	}

	/// <summary>An item that switches something on or off (the menu stays to show the change).</summary>
	public class BinaryMenuItem : ToolStripMenuItem
	{
		public BinaryMenuItem(string text) : base(text)
		{
		}
	}

	/// <summary>An option of how a window shows its text; the change is made at once when InstantlyChange.</summary>
	public class DisplayOptionsMenuItem : ToolStripMenuItem
	{
		public DisplayOptionsMenuItem(string text, bool instantlyChange) : base(text)
		{
			InstantlyChange = instantlyChange;
		}

		public bool InstantlyChange { get; }
	}

	/// <summary>The item that lays the windows out in 1 to 4 columns or rows.</summary>
	public class WindowLayoutMenuItem : ToolStripMenuItem
	{
		public WindowLayoutMenuItem(string text, Orientation orientation, int maxLayoutElements) : base(text)
		{
			Orientation = orientation;
			MaxLayoutElements = maxLayoutElements;
		}

		public Orientation Orientation { get; }

		/// <summary>The most columns (rows) there are windows for.</summary>
		public int MaxLayoutElements { get; }
	}

	/// <summary>An item of a list the user can remove items from (an X beside each).</summary>
	public class WithXsMenuItem : ToolStripMenuItem
	{
		public WithXsMenuItem(string text) : base(text)
		{
		}
	}

	/// <summary>A menu of display options: it stays open while options are switched.</summary>
	public class DisplayOptionsMegaMenu : MegaMenu
	{
		public DisplayOptionsMegaMenu(MegaMenu parentMenu, string owningMenuId, Control parent, IMenuItemsProvider menuItemsProvider,
			Adaptor.IZoomable zoomProvider, bool expanded, string acceleratorKey, bool instantlyChange)
			: base(parentMenu, owningMenuId, parent, menuItemsProvider, zoomProvider, expanded, acceleratorKey)
		{
			forceStayOpen = true;
		}
	}

	/// <summary>A menu of items the user can remove (shown as a plain menu of those items).</summary>
	public class WithXsMegaMenu : MegaMenu
	{
		public WithXsMegaMenu(Control parent, IMenuItemsProvider menuItemsProvider, Adaptor.IZoomable zoomProvider, bool expanded, string acceleratorKey)
			: base(null, null, parent, menuItemsProvider, zoomProvider, expanded, acceleratorKey)
		{
		}
	}
}
