using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Threading;
using Adaptor;
using NetLoc;
using quavitra;
using quavitra.Tools;
using Paratext.Base.ParatextWindows;
using Paratext.FormattedEditor;
using Paratext.Base.SafeMode;
using Paratext.Data.Themes;
using PtxUtils;
using PtxUtils.Progress;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;
using Timer = System.Windows.Forms.Timer;

namespace Paratext.Base.MegaMenu
{
	/// <summary>
	/// User control for creating an HTML-based menu strip with all submenus visible at once.
	/// </summary>
	public class MegaMenu : UserControl
	{
		#region Member Variables

		/// <summary>
		/// Placeholders, as filled by DrawMenu: {0} is the CSS, {1} the menu body, {2} the script,
		/// {3} extra body attributes (the accelerator onload), and {4} extra html attributes (the
		/// RTL dir). Keep the string.Format argument order in DrawMenu in step with these.
		/// </summary>
		private const string baseHtml = "<html{4}>\r\n" +
										"<head>\r\n" +
										"<style type=\"text/css\">\r\n{0}\r\n</style>\r\n" +
										"</head>\r\n" +
										"<body onmouseenter=\"enterHtmlBody()\" onmouseleave=\"leaveHtmlBody()\"{3}>\r\n" +
										"{1}" +
										"\r\n<script>\r\n{2}\r\n</script>\r\n" +
										"</body>\r\n" +
										"</html>";

		private const string zoomPercentageId = "zoomPercentage";

		protected readonly MenuData data;
		private readonly MegaMenu parentMenu;
		private readonly IZoomable zoomProvider;
		private readonly KeyboardShortcutHelper shortcutHelper;
		private readonly string owningMenuId;

		private readonly Control parent;

		// Flag that gets set to true if the menu is not expanded at its first drawing. It allows us to exclude the reduced formatting class in the drawing of menu items.
		// That was only being reflected after clicking expand/contract button.
		private readonly bool originallyExpanded;

		protected string currentMenuItem;

		private int preferredHeight, preferredWidth;
		private int maxHeight;

		private string showingSubmenuId;
		private PopupControl showingPopup;
		private bool startingPopup;
		private Timer closeSubmenuTimer;
		private Timer lostFocusTimer;
		private Timer clickUpdateTimer;
		private bool ignoreNextFocusLostCloseRequest;

		private bool focusOnView;
		private string zoomMenu;
		protected bool forceStayOpen;

		private bool isSingleColumn;
		private bool clickUpdateInProgress;
		private MegaMenu showingSubMenu;

		private System.ComponentModel.IContainer components = null;
		private FirefoxHtmlEditorAdaptorWithoutWsPreWrap htmlMenu;
		#endregion

		private bool mouseInMenu = true;
		public bool MouseInMenu
		{
			get
			{
				// While a submenu popup is showing and the mouse has left this menu, the answer
				// comes from the submenu, recursively. That makes it true while the mouse is
				// anywhere in the open chain below this menu.
				if (mouseInMenu || showingPopup == null)
					return mouseInMenu;
				ToolStripControlHost host = showingPopup?.Items[0] as ToolStripControlHost;
				MegaMenu submenu = host?.Control as MegaMenu;
				return submenu?.MouseInMenu ?? false;
			}
			private set => this.mouseInMenu = value;
		}
		#region Properties

		private string Css
		{
			get
			{
				// The resource is looked up in the namespace of the runtime type within this
				// assembly, so a derived menu in another namespace needs its own copy of the
				// resource.
				using (var stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(), "MegaMenu.css"))
				{
					var str_css = new System.IO.StreamReader(stream).ReadToEnd();
					str_css = str_css.Replace("BASE_FONT", (ParatextLocalizer.LocFont == null) ? "Arial, sans-serif" : ParatextLocalizer.LocFont.FontFamily.Name);
					return Theme.Current.ReplaceTokens(str_css, true);
				}
			}
		}

		private string JavaScript
		{
			get
			{
				using (var stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(), "MegaMenu.js"))
					return new System.IO.StreamReader(stream).ReadToEnd();
			}
		}

		private string ZoomString
		{
			get
			{
				if (zoomProvider == null)
					return "100%";
				// The percent format multiplies by 100, so 1.25 shows as "125%" and 0.9 as "90%".
				return zoomProvider.Zoom.ToString("###%");
			}
		}

		#endregion

		#region Events

		public event EventHandler ItemClicked;
		public delegate void CloseRequestedHandler(MegaMenu sender, bool lostFocus, ToolStripDropDownCloseReason reason);
		public event CloseRequestedHandler CloseRequested;

		#endregion

		#region Constructor

		protected MegaMenu(MegaMenu parentMenu, string owningMenuId, Control parent, IMenuItemsProvider menuItemsProvider, IZoomable zoomProvider, bool expanded, string acceleratorKey)
		{
			this.parentMenu = parentMenu;
			BeginStartingPopup();

			InitializeComponent();

			this.owningMenuId = owningMenuId;
			this.parent = parent;
			shortcutHelper = new KeyboardShortcutHelper(parent as IUpdateMenus);
			data = new MenuData(menuItemsProvider, expanded);
			this.zoomProvider = zoomProvider;
			originallyExpanded = expanded;
			// Shortcuts are registered with the window-menu accelerator key, not the
			// acceleratorKey argument, which is only used to preselect an item.
			shortcutHelper.AddShortcutsForMenus(menuItemsProvider, KeyboardShortcutHelper.windowMenuAcceleratorKey);
			HtmlEditorFocusFixer.Fix(htmlMenu, this);
			htmlMenu.AlwaysCancelDefaultNavigation = true;
			htmlMenu.BeforeNavigate += HtmlMenu_BeforeNavigate;
			htmlMenu.HtmlEvent += HtmlMenu_HtmlEvent;

			DrawMenu(acceleratorKey);

			MouseInMenu = true;
		}

		#endregion

		#region Public static functions

		internal static PopupControl Show(Control parent, Form parentForm, IEnumerable<MenuStrip> menuStrips, IZoomable zoomProvider,
			Point location, bool expanded, string acceleratorKey, bool isMainMenu)
		{
			return Show(null, null, parent, parentForm, new MenuStripMenuItemsProvider(menuStrips), zoomProvider, location,
				Rectangle.Empty, expanded, acceleratorKey, isMainMenu, out var _);
		}

		private static PopupControl Show(MegaMenu parentMenu, string owningMenuId, Control parent, Form parentForm, IMenuItemsProvider menuItemsProvider, IZoomable zoomProvider,
			Point location, Rectangle owningMenuItem, bool expanded, string acceleratorKey, bool isMainMenu, out MegaMenu createdMegaMenu)
		{
			createdMegaMenu = null;
			if (parentForm == null)
				return null;
			var popup = new PopupControl();
			MegaMenu megaMenu = null;
			EventHandler formMoved = null;
			formMoved = delegate
			{
				parentForm.LocationChanged -= formMoved;
				popup?.Close();
			};
			parentForm.LocationChanged += formMoved;
			EventHandler formActivated = null;
			formActivated = delegate
			{
				parentForm.Activated -= formActivated;
				// LT-19054 : We don't want the MegaMenu code actually executing under this invoke,
				// but we need the parent form to process focus events before we re-focus our window
				// after clicking the (...) button.
				ProgressUtils.InvokeLaterOnUIThread(() =>
				{
					ProgressUtils.InvokeLaterOnIdle(delegate
					{
						if (parent?.Parent == null)
							return;

						Rectangle buttonParentBounds = parent.Parent.RectangleToScreen(parent.Bounds);
						bool mouseInside = buttonParentBounds.Contains(Cursor.Position);
						if (!mouseInside)
							popup?.Close();
					});
				});
			};
			if (Platform.IsWindows)
				parentForm.Activated += formActivated;
			popup.Closing += (s, a) =>
				{
					if (parent?.Parent == null)
						return;

					Rectangle buttonParentBounds = parent.Parent.RectangleToScreen(parent.Bounds);
					bool mouseInside = buttonParentBounds.Contains(Cursor.Position);
					// If the click was on the control that opened the megamenu, don't close it.
					a.Cancel = (a.CloseReason == ToolStripDropDownCloseReason.AppClicked && mouseInside) || megaMenu.forceStayOpen;
					megaMenu.forceStayOpen = false;
				};
			bool changedLocation = false;
			popup.LocationChanged += (s, a) =>
				{
					// changedLocation makes the adjustment run at most once. Setting Location here
					// raises LocationChanged again and would otherwise re-enter. If the popup
					// overlaps the opening button vertically, it is placed 4 pixels above the
					// button.
					if (parent?.Parent == null || popup == null || changedLocation)
						return;

					var buttonParentMenuBounds = parent.Parent.RectangleToScreen(parent.Bounds);
					if (popup.Bottom > buttonParentMenuBounds.Top && popup.Top < buttonParentMenuBounds.Bottom)
					{
						popup.Location = new Point(popup.Left, buttonParentMenuBounds.Top - popup.Height - 4);
						changedLocation = true;
					}
					else
							changedLocation = AdjustSubmenuPosition(parent, popup, owningMenuItem, isMainMenu);
				};

			using (FirefoxMenuFixer.DisableAutoMenuClose())
			{
				// The provider must have at least one item, because First() throws on an empty
				// sequence. The type of the first item picks the menu class.
				if (menuItemsProvider.Items.First() is DisplayOptionsMenuItem)
				{
					megaMenu = new DisplayOptionsMegaMenu(parentMenu, owningMenuId, parent, menuItemsProvider, zoomProvider,
				                                          expanded, acceleratorKey, ((DisplayOptionsMenuItem) menuItemsProvider.Items.First()).InstantlyChange);
				}
				else if(menuItemsProvider.Items.First() is WithXsMenuItem)
					megaMenu = new WithXsMegaMenu(parent, menuItemsProvider, zoomProvider, expanded, acceleratorKey);
				else
					megaMenu = new MegaMenu(parentMenu, owningMenuId, parent, menuItemsProvider, zoomProvider, expanded, acceleratorKey);
			}  

			var host = new ToolStripControlHost(megaMenu);
			host.Margin = Padding.Empty;
			megaMenu.ItemClicked += (o, a) =>
				{
					popup?.Close();
				};
			megaMenu.CloseRequested += (o, lostFocus, reason) =>
				{
					// On Linux every close is reported as CloseCalled.
					if (Platform.IsLinux)
						reason = ToolStripDropDownCloseReason.CloseCalled;

					popup?.Close(reason);
					// This event handler has logic that should only run if we are trying to close the menu because
					// we no longer have focus. Since this event handler is run as the last part of the menu closing process,
					// by the time the code runs that is supposed to determine if keyboard navigation should take place,
					// we are technically still in a submenu, so the MouseInMenu check will always fail. Fortunately, the
					// HandleFocusLostTimer in our parent menu will either revert control back to us or somewhere outside the
					// window, so this doesn't cause any real issue.
					if (lostFocus && parentMenu != null && !parentMenu.MouseInMenu)
						parentMenu.OnCloseRequested(o, true, reason);
				};
			megaMenu.Layout += (o, a) =>
				{
					if ((megaMenu.Size != Size.Empty) && (popup != null))
					{
						popup.MinimumSize = megaMenu.GetPreferredSize(Size.Empty);
						popup.Size = popup.MinimumSize;
						AdjustSubmenuPosition(parent, popup, owningMenuItem, isMainMenu);
					}
				};
			// AutoClose is off, so the popup closes only through the handlers here and
			// CloseRequested.
			popup.AutoClose = false;
			popup.Padding = new Padding(1);
			popup.Items.Add(host);

			if (Platform.IsLinux)
			{
				// Prevents the popup from closing when you click to focus the megamenu
				popup.Closed += (s, a) =>
				{
					megaMenu.showingPopup?.Close();
				};
			}

			// Disposal is deferred to the UI thread so it happens after the Closed handlers
			// finish. Setting the shared popup variable to null makes the other handlers that
			// capture it (form moved, item clicked, close requested) do nothing afterwards.
			popup.Closed += (s, a) =>
				{
					if (popup == null)
						return;

					var toDispose = popup;
					ProgressUtils.InvokeLaterOnUIThread(() =>
					{
						parentForm.LocationChanged -= formMoved;
						parentForm.Activated -= formActivated;
						toDispose.Dispose();
					});
					popup = null;
				};
			popup.Show(parent, location);
			if (Platform.IsLinux)
			{
				megaMenu.htmlMenu?.Perform(() =>
					{
						// Activate the document only once the main form has been activated.
						var mainForm = parent?.FindForm();
						EventHandler focusAfterActivateEvent = null;
						focusAfterActivateEvent = delegate
						{
							if (mainForm != null)
								mainForm.Activated -= focusAfterActivateEvent;
							ProgressUtils.InvokeLaterOnUIThread(() =>
							{
								megaMenu?.htmlMenu?.ActivateDocument();
								ProgressUtils.InvokeLaterOnIdle(() =>
								{
									megaMenu?.EndStartingPopup();
								});
							});
						};
						if (mainForm != null)
							mainForm.Activated += focusAfterActivateEvent;
					});
			}
			if (!Platform.IsLinux)
				megaMenu.EndStartingPopup();
			createdMegaMenu = megaMenu;
			return popup;
		}

		#endregion

		#region Overridden functions

		/// <summary>
		/// The proposed size is ignored. The value comes from UpdateSize and stays 0 by 0 until the
		/// document has been measured.
		/// </summary>
		public override Size GetPreferredSize(Size proposedSize)
		{

			return new Size(preferredWidth, preferredHeight);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
				components.Dispose();
			base.Dispose(disposing);
		}

		#endregion


		protected internal virtual void OnCloseRequested(MegaMenu sender, bool lostFocus, ToolStripDropDownCloseReason reason = ToolStripDropDownCloseReason.CloseCalled)
		{
			CloseRequested?.Invoke(sender, lostFocus, reason);
		}

		/// <summary>
		/// The ancestors are closed with lostFocus false, so none of them tries to take focus back.
		/// </summary>
		protected internal void OnItemClicked(MegaMenu sender)
		{
			ItemClicked?.Invoke(sender, EventArgs.Empty);

			// We need to close the menus all the way up the chain. The 'false' argument to each parent indicates that we don't need control back
			// to that parent menu (we clicked on the item somewhere, so we have not lost focus).
			for (MegaMenu current = parentMenu; current != null; current = current.parentMenu)
				current.OnCloseRequested(current, false);
		}

		#region Event handlers

		protected virtual void HtmlMenu_HtmlEvent(object s, HtmlEventArgs e)
		{
			if (e.Event.EventType == "keydown")
			{
				// The menus are closed before the shortcut runs, so the shortcut acts on the
				// window and not the popup.
				if (shortcutHelper.ShortCutExists((Keys)e.Event.keyCode, e.Event.ShiftKey, e.Event.CtrlKey, e.Event.AltKey))
				{
					OnItemClicked(this);
					shortcutHelper.TryShortCut((Keys)e.Event.keyCode, e.Event.ShiftKey, e.Event.CtrlKey, e.Event.AltKey);
				}
			}
			else if ((e.Event.EventType == "keyup"))
			{
				// Since moving focus is not nice in Firefox or Chromium, we simply
				// transfer control to the parent menu and tell it to close us back up.
				if (e.Event.keyCode == 18 || e.Event.keyCode == 27) //ALT or ESC keys
				{
					if (parentMenu != null)
						MakeMenuActive(parentMenu);
					OnCloseRequested(this, false);
				}

				//LEFT arrow on left column
				int kbArrowButton = Localizer.RightToLeft ? 39 : 37;
				if (e.Event.keyCode == kbArrowButton && (parentMenu != null))
				{
					MakeMenuActive(parentMenu);
					OnCloseRequested(this, false);
				}
			}
			else if (e.Event.EventType == "focusout" && showingPopup == null && !startingPopup)
			{
				if (lostFocusTimer == null && Visible)
				{
					// The 200 ms delay lets focus settle before the menu decides it has lost
					// focus. ignoreNextFocusLostCloseRequest is set when the item whose submenu is
					// already open is clicked again; in that case focus is taken back instead of
					// closing.
					lostFocusTimer = new Timer { Enabled = true, Interval = 200 };
					lostFocusTimer.Tick += (timer, te) =>
						{
							StopFocusLostTimer();

							if (ignoreNextFocusLostCloseRequest)
							{
								ignoreNextFocusLostCloseRequest = false;
								MakeMenuActive(this);
								return;
							}

							if (startingPopup)
								return;

							// Allow the derived classes to do any final resulting work they
							// need to do when we find ourselves no longer in focus.
							HandleFocusLostTimer();

							// Tell ourselves to close first
							OnCloseRequested(this, true, ToolStripDropDownCloseReason.AppClicked);

							// If the mouse is in the parent menu, give control back to it; otherwise close it too.
							if (parentMenu?.MouseInMenu ?? false)
							{
								MakeMenuActive(parentMenu);
								return;
							}
							parentMenu?.OnCloseRequested(this, true, ToolStripDropDownCloseReason.AppClicked);
						};
					lostFocusTimer.Start();
				}
			}
		}

		protected virtual void HandleFocusLostTimer()
		{
		}

		protected virtual void HtmlMenu_BeforeNavigate(object s, BeforeNavigateEventArgs e)
		{
			e.Cancel = true;
			if (clickUpdateInProgress)
				return;

			string[] urlParts = ParseTarget(e.Target);
			if (urlParts[0] == "menu" && urlParts.Length == 2)
			{
				var menuItems = data.MenuItemsForId(urlParts[1]);
				if (menuItems == null)
					return;

				if (menuItems.Length > 1 || menuItems.Any(m => m.DropDownItems.Count > 0))
				{
					// Tag holds the array that was passed when this submenu was shown, and the
					// comparison is by reference. When it matches, the open submenu is brought
					// forward instead of being rebuilt.
					if (showingPopup != null && showingPopup.Tag == menuItems)
					{
						var submenuHost = showingPopup.Items[0] as ToolStripControlHost;
						var submenu = submenuHost?.Control as MegaMenu;
						if (submenu != null)
						{
							submenu.ignoreNextFocusLostCloseRequest = true;
							showingPopup.BringToFront();
						}
						return;
					}

					StopCloseTimer();
					showingSubMenu?.OnCloseRequested(this, false);

					Rectangle itemRect;
					Point p;
					if (e.SrcElement != null)
						p = GetElementRightBoundary(e.SrcElement, out itemRect);
					else
					{
						p = Control.MousePosition;
						itemRect = Rectangle.Empty;
					}

					showingPopup = Show(this, urlParts[1], parent, parent.FindForm(), new MenuItemMenuItemsProvider(menuItems), zoomProvider,
						parent.PointToClient(p), itemRect, data.Expanded, null, false, out showingSubMenu);
					showingPopup.Closed += (se, ev) =>
						{
							showingPopup = null;
							showingSubMenu = null;
						};
					showingPopup.Tag = menuItems;
					showingSubmenuId = urlParts[1];
					// After this, MouseInMenu defers to the new submenu (see the getter).
					MouseInMenu = false;
				}
				else if (menuItems[0] is BinaryMenuItem || menuItems[0] is DisplayOptionsMenuItem)
				{
					IHTMLElement clickedElement = htmlMenu?.DocumentHTML.GetElementByID(MenuData.GetIdForMenuItem(menuItems[0]));
					if (clickedElement != null)
					{
						// This redraws only the clicked row's cells with the checkmark inverted
						// and the class "clicked" added, so the toggle is seen before the action
						// runs 300 ms later. While clickUpdateInProgress is set, every navigation
						// is ignored, which stops a second click from firing the item twice.
						clickUpdateInProgress = true;
						StringBuilder strBuilder = new StringBuilder();
						AppendMenuHtml(strBuilder, menuItems[0], false, null, false, true);
						clickedElement.innerHTML = strBuilder.ToString();
						clickedElement.className += " clicked";

						clickUpdateTimer = new Timer {Interval = 300};
						clickUpdateTimer.Tick += (sender, args) =>
							{
								clickUpdateTimer.Stop();
								clickUpdateTimer = null;
								clickUpdateInProgress = false;
								ClickMenuItem(menuItems[0]);
							};
						clickUpdateTimer.Start();
					}
					else
						ClickMenuItem(menuItems[0]);
				}
				else if (!(menuItems[0] is ZoomMenuItem))
				{
					ClickMenuItem(menuItems[0]);
				}
			}
			else if (urlParts[0] == "zoom" && zoomProvider != null)
			{
				// focusOnView marks the zoom row and its column as current in the redraw, so
				// keyboard focus stays on it.
				focusOnView = true;
				if (urlParts[1] == "in")
				{
					currentMenuItem = "zoom";
					IncreaseZoom();
				}
				else if(urlParts[1] == "out")
				{
					currentMenuItem = "zoom";
					DecreaseZoom();
				}
				else if(urlParts[1].Contains("set"))
				{
					// if not numeric, leave it as the current value
					var parts = urlParts[1].Split(new[] { ':' }, 2);
					var newValue = parts[1];
					var percentStripped = newValue.Replace("%", string.Empty);
					short number;
					if (!short.TryParse(percentStripped, out number))
						number = (short)(zoomProvider.Zoom * 100);

					if (number < 25)
						number = 25;
					else if (number > 400)
						number = 400;

					zoomProvider.Zoom = number / 100.0;
					// Ensure we call back into the Zoom menu item.
					zoomMenu = null;
					focusOnView = false;
				}
				DrawMenu(null);
			}
			else if (urlParts[0] == "column" || urlParts[0] == "row")
			{
				var parentForm = parent.FindForm() as IWindowLayoutHandler;
				if (parentForm != null)
				{
					var orientation = (urlParts[0] == "column") ? Orientation.Column : Orientation.Row;
					var numElements = int.Parse(urlParts[1]);
					parentForm.LayoutWindows(orientation, numElements);
					OnItemClicked(this);
				}
			}
			else if (urlParts[0] == "html")
			{
				if (urlParts[1] == "enter")
				{
					// This tells the parent that the pointer reached this submenu, so the parent
					// cancels its pending close and highlights the owning row.
					if (parentMenu != null)
					{
						parentMenu.SubMenuEntered(owningMenuId);
						parentMenu.MouseInMenu = false;
					}

					MakeMenuActive(this);
				}
				else if (urlParts[1] == "leave")
				{
					MouseInMenu = false;
				}
			}
			else if (urlParts[0] == "setcurrent")
			{
				// If we're entering a new item, and we have a submenu showing, make sure to close
				// that submenu (to simulate normal Windows behavior). However, use a delay
				// before the submenu actually closes since Firefox seems to report a hover before the
				// mouse actually does so...
				var menuId = urlParts[1];
				// A submenu closes 500 ms after the pointer moves to another row. If the pointer
				// returns to the owning row first, the close is cancelled.
				if (showingSubmenuId != menuId)
				{
					if (closeSubmenuTimer == null && showingSubmenuId != null)
					{
						closeSubmenuTimer = new Timer();
						closeSubmenuTimer.Interval = 500;
						closeSubmenuTimer.Tick += (se, ar) =>
							{
								closeSubmenuTimer.Stop();
								closeSubmenuTimer = null;
								MakeMenuActive(this);
								showingSubMenu?.OnCloseRequested(this, false);
							};
						closeSubmenuTimer.Start();
					}
				}
				else
				{
					// the mouse action happened so stop the closing timer.
					StopCloseTimer();
				}
			}
			else if (urlParts[0] == "toggleexpand")
			{
				data.Expanded = !data.Expanded;
				focusOnView = false;
				zoomMenu = null;

				DrawMenu(null);
			}
		}

		/// <summary>
		/// Only the text after the last '/' is used, and it is split at the first '.' only. For
		/// example ".../menu.Foo.Bar" gives ["menu", "Foo.Bar"]. A null target gives [""], which
		/// matches no branch.
		/// </summary>
		internal static string[] ParseTarget(string targetString)
		{
			if (targetString == null)
				return new[] { "" };

			int iLastPart = targetString.LastIndexOf('/');
			string lastPart = (iLastPart >= 0) ? targetString.Substring(iLastPart + 1) : targetString;
			return lastPart.Split(new[] { '.' }, 2);
		}

		#endregion

		#region Protected methods

		protected void DrawMenu(string acceleratorKey)
		{
			// Redrawing after this control or its parent is disposed does nothing.
			if (IsDisposed || parent?.IsDisposed == true)
				return;

			// Presumably the zoom menuitem uses this.zoomMenu to retain information about whether the menuItem was focused on
			// view the last time it was drawn. But if we are redrawing the entire view, it must not have been focused on it then.
			if (string.IsNullOrEmpty(zoomMenu))
				focusOnView = false;

			isSingleColumn = data.TopMenus.Count == 1;
			// The maximum height is three quarters of the working area, using integer arithmetic:
			// a height of 1050 gives 1050 / 4 * 3 = 786. It falls back to 480 when there is no
			// parent.
			maxHeight = parent != null ? Screen.GetWorkingArea(parent).Height / 4 * 3 : 480;

			string acceleratorOnLoad = "";
			if (!string.IsNullOrEmpty(acceleratorKey))
				acceleratorOnLoad = " onload=\"selectMenuItem('"+acceleratorKey+"')\"";

			string isRTLDir = Localizer.RightToLeft ? " dir='rtl'" : "";
			htmlMenu.LoadDocument(string.Format(baseHtml, Css, GetHtml(), JavaScript, acceleratorOnLoad, isRTLDir));
			InitializeEditHandlers(htmlMenu);
			
			// UpdateSize is queued before the focus call, so the size is known when the menu
			// becomes active.
			htmlMenu.Perform(UpdateSize);
			htmlMenu.Perform(
				() =>
					{
						MakeMenuActive(this);
					});
		}

		protected void StopFocusLostTimer()
		{
			if (lostFocusTimer == null)
				return;
			lostFocusTimer.Enabled = false;
			lostFocusTimer.Dispose();
			lostFocusTimer = null;
		}

		#endregion

		#region Private Static Methods

		/// <summary>
		/// Sets startingPopup on this menu and on every ancestor. The focusout handler and its
		/// lost-focus timer do nothing while the flag is set, so focus moving into a new popup does
		/// not close the chain. The constructor calls this first, and Show clears it: at once on
		/// Windows, and on Linux only after the main form is activated and the UI is idle.
		/// </summary>
		private void BeginStartingPopup()
		{
			startingPopup = true;

			// I think we generally want the start popup state to bubble up through MegaMenus until the outermost on is launched.
			parentMenu?.BeginStartingPopup();
		}

		private void EndStartingPopup()
		{
			startingPopup = false;
			parentMenu?.EndStartingPopup();
		}

		private static void InitializeEditHandlers(IHtmlEditorAdaptor editor)
		{
			// register editor so keyboard watchers work.
			var manager = new EditHandlerManager(editor);
			var hldr = new ContextMenuEditHandler(editor, true);
			hldr.CreateContextMenu += (sender, args) =>
				{
					if (args.HtmlEvent.ShiftKey)
					{
						args.ContextMenuStrip.Items.Add(new ToolStripMenuItem(
							Localizer.Str("Open In System Browser"),
							null, (a, b) => SystemTools.OpenInSystemBrowser(editor.HtmlDocument2.GetBody().parentElement.outerHTML),
							Keys.None));
					}
				};
			manager.Add(hldr);
		}

		protected static void MakeMenuActive(MegaMenu menu)
		{
			menu.MouseInMenu = true;
			((Control)menu.htmlMenu).Focus();
		}

		private Point GetElementRightBoundary(IHTMLElement e, out Rectangle owningMenuItem)
		{
			// The point starts at the element's right edge, 3 pixels up. When the element has no
			// "arrow" attribute (the text link, not the arrow cell), 37 pixels are added to move
			// past the arrow column. Walking up the parents, the first TR gives the owning row's
			// screen rectangle and each DIV shifts that rectangle sideways. All other elements add
			// their offsets to the point.
			Point p = new Point(e.offsetWidth, -3);

			// IHTMLElement.getAttribute returns DBNull when the attribute is absent.
			if (e.GetAttribute("arrow", 0) == DBNull.Value)
				p.X += 37;

			var controlScreenPos = this.PointToScreen(Point.Empty);

			owningMenuItem = Rectangle.Empty;
			for (;
				e != null;
				e = e.parentElement)
			{
				if (e.tagName == "TR")
				{
					if (owningMenuItem.IsEmpty)
					owningMenuItem = new Rectangle(controlScreenPos.X + e.offsetLeft, controlScreenPos.Y + e.offsetTop, e.offsetWidth,
						e.offsetHeight);
				}
				else if (e.tagName == "DIV")
				{
					if (!owningMenuItem.IsEmpty)
					owningMenuItem = new Rectangle(new Point(owningMenuItem.Left + e.offsetLeft, owningMenuItem.Top), owningMenuItem.Size);
				}
				else
				{
					p.X += e.offsetLeft;
					p.Y += e.offsetTop;
				}
			}

			return new Point(controlScreenPos.X + p.X, controlScreenPos.Y + p.Y);
		}

		private void SubMenuEntered(string menuId)
		{
			if (showingSubmenuId == menuId)
			{
				// the mouse action happened so stop the closing timer.
				StopCloseTimer();

				htmlMenu.ExecuteJavascript($"makeRowCurrent(document.getElementById(\"{menuId}\"), true);");
			}
		}

		protected void StopCloseTimer()
		{
			closeSubmenuTimer?.Stop();
			closeSubmenuTimer = null;
		}

		private void UpdateSize()
		{
			if (htmlMenu?.HtmlDocument2?.GetBody() == null)
				return;

			var maxWidth = 0;
			foreach (IHTMLElement table in htmlMenu.HtmlDocument2.GetAll("//TABLE[@id='container']").OfType<IHTMLElement>())
				if (table.offsetWidth > maxWidth)
					maxWidth = table.offsetWidth;
			// The width is that of the widest container table, and the height is that of the body.
			preferredWidth = maxWidth;
			preferredHeight = htmlMenu.HtmlDocument2.GetBody().offsetHeight;

			if (Width != preferredWidth || Height != preferredHeight)
				MinimumSize = new Size(preferredWidth, preferredHeight);
		}

		/// <summary>
		/// Returns true only when the popup was actually moved. A computed target of exactly (0, 0)
		/// is treated as no move.
		/// </summary>
		private static bool AdjustSubmenuPosition(Control parent, PopupControl showingPopup, Rectangle owningMenuItem, bool isMainMenu)
		{
			if (parent?.Parent == null)
				return false;

			Point newPoint = Point.Empty;
			if (Localizer.RightToLeft && isMainMenu)
			{
				// LT-19114 : hack for situation with right to left and the 'show options' menu that doesn't have a 'owningMenuItem'
				newPoint = new Point(parent.Parent.Right - 9 - showingPopup.Width, showingPopup.Top);   //-9 accounts for the right button on the main window.
			}
			else
			{
				var rect = showingPopup.Bounds;
				if (Localizer.RightToLeft && owningMenuItem.IsEmpty)
				{
					// In RTL with no owning row, the popup's right edge is placed 2 pixels inside
					// the opener's right edge, just below it.
					newPoint = new Point(parent.Right - 2, parent.Bottom);
					newPoint = parent.Parent.PointToScreen(newPoint);
					newPoint.X -= showingPopup.Width;
					rect = new Rectangle(newPoint, new Size(showingPopup.Width, showingPopup.Height));
				}
				Screen screen = Screen.FromControl(parent.Parent);

				// This code tries to avoid having the popup offscreen or overlapping the owning menu item.
				if (rect.Right > screen.Bounds.Right)
				{
					// We are offscreen: first try to get the whole menu onscreen preferrring to avoid overlapping, and
					// then resize if we need to.
					newPoint = new Point(screen.Bounds.Right - rect.Width, rect.Top);
				}
				else if (!Localizer.RightToLeft && owningMenuItem.Width > 0 && rect.Right > owningMenuItem.Left && rect.Left <= owningMenuItem.Right - 30)
				{
					// LT-19938 met with the fact that the +30 I put in caused misbehavior when owningMenuItem.Width was very little.
					// Subtracting 30 instead of adding it seems to fix that issue. Regular LTR version.
					// We don't want to overlap the owning menu item: move it to the left
					newPoint = new Point(owningMenuItem.Left - rect.Width, rect.Top);
				}
				else if (Localizer.RightToLeft && owningMenuItem.Width > 0 && rect.Right > owningMenuItem.Left)
				{
					// RTL version: We don't want to overlap the owning menu item: move it to the left
					newPoint = new Point(owningMenuItem.Left - rect.Width - 0, rect.Top);
				}

				if (rect.Bottom > screen.Bounds.Bottom)
				{
					// We are offscreen: we need to move up so that the complete popup shows, and we shouldn't overlap the owning menu item
					newPoint = new Point(rect.Left, screen.Bounds.Bottom - rect.Height);
				}
				else if (owningMenuItem.Height > 0 && rect.Bottom > owningMenuItem.Top && rect.Top <= owningMenuItem.Bottom - 30)
				{
					// LT-19894 found that using the magic number boundaries occasionally cause issues where the value for Height is very small when it shouldn't be.
					// LT-19938 : + caused issues with some weird values of Height; so changing + to - as per suggestion.
					// We don't want to overlap the owning menu item: move it up
					newPoint = new Point(rect.Left, screen.Bounds.Bottom - rect.Height);
				}
			}

			if (newPoint.IsEmpty || showingPopup.Location.Equals(newPoint))
				return false;

			showingPopup.Location = newPoint;
			return true;
		}
		#endregion

		#region Html generation

		private string GetHtml()
		{
			var strBldr = new StringBuilder();

			// Only output an expand/collapse caret if we contain an item that would be affected by the setting
			// and this is a main menu.
			if (data.ContainsExpandableItems && parentMenu == null)
				strBldr.Append("<div class='" + (data.Expanded ? "collapse" : "expand") + "' title='" + (data.Expanded ? Localizer.Str("Switch to standard menu") : Localizer.Str("Switch to full menu")) + "'><a href='toggleexpand.nothing'>&nbsp;</a></div>");

			// For a single column this emits, for example, singlecolumn='true'
			// style='--viewHeight: 786', passing maxHeight to the CSS. Otherwise it emits
			// singlecolumn='false'.
			strBldr.Append("<div singlecolumn='" + (isSingleColumn ? "true' style='--viewHeight: " + maxHeight : "false") + "'>");
			strBldr.Append("<table id = 'container'><tr>");
			foreach (var topMenu in data.TopMenus)
			{
				var acceleratorKey = KeyboardShortcutHelper.GetMenuAcceleratorKey(topMenu.Text);
				strBldr.Append("<td><div class='menucol' onmouseover='handleCurrentMenuColumn(this)' onmouseout='clearCurrentMenuColumn(this)'"
					+ " current='" + (IsCurrentMenu(topMenu) ? "true" : "false") + "'>");
				strBldr.Append("<table><tr " + (acceleratorKey != null ? " acc='" + acceleratorKey + "'" : "") + "><th></th><th>"+FormatItemText(topMenu.Text)+"</th><th></th></tr>");
				AppendMenuItems(strBldr, topMenu);
				strBldr.Append("</table></div></td>");
			}
			strBldr.Append("</tr>");
			strBldr.Append("</table>");
			strBldr.Append("</div>");

			AppendFooter(strBldr);

			return strBldr.ToString();
		}

		protected virtual bool IsCurrentMenu(TopMenu topMenu)
		{
			return focusOnView && topMenu.Text.Equals(zoomMenu);
		}

		protected virtual void AppendMenuItems(StringBuilder strBldr, TopMenu topMenu)
		{
			bool prevItemIsSeparator = false;
			for(var i = 0; i < topMenu.Items.Count; i++)
			{
				var item = topMenu.Items[i];
				if (item is ToolStripSeparator)
				{
					// Separators are not written out. A run of separators becomes one flag on the
					// next available item, and a separator that is not available does not set the
					// flag. A trailing separator produces nothing.
					prevItemIsSeparator |= data.IsAvailable(item);
					continue;
				}

				var menuItem = item as ToolStripMenuItem;
				if (menuItem != null && data.IsAvailable(item))
				{
					// This records which column holds the zoom row, for IsCurrentMenu.
					if (menuItem is ZoomMenuItem)
						zoomMenu = topMenu.Text;

					// isLast refers to the last position in topMenu.Items, which counts separators
					// and unavailable entries.
					AppendMenuHtml(strBldr, menuItem, prevItemIsSeparator, topMenu, i == topMenu.Items.Count - 1);
					prevItemIsSeparator = false;
				}
			}
		}

		protected virtual void AppendMenuHtml(StringBuilder strBldr, ToolStripMenuItem item, bool prevItemIsSeparator, TopMenu topMenu, bool isLast = false, bool clickUpdate = false)
		{
			string shortcutText = item.ShortcutKeyDisplayString;
			if (string.IsNullOrEmpty(shortcutText))
				shortcutText = CreateShortcutStr(item);
			var menuId = MenuData.GetIdForMenuItem(item);
			var navigation = data.NavigationForMenu(menuId);
			// An item with no navigation entry is left out of the page entirely.
			if (navigation == null)
				return;

			var itemClass = (prevItemIsSeparator ? "separator" : "noseparator");
			if (!item.Enabled || (item is ZoomMenuItem && zoomProvider == null))
				itemClass += " disabled";
			if (item is ZoomMenuItem && zoomProvider != null)
				itemClass += " zoomRow";

			var acceleratorKey = KeyboardShortcutHelper.GetMenuAcceleratorKey(item.Text);

			var current = item.Name == currentMenuItem || ((item is ZoomMenuItem) && (focusOnView == true) )? "true" : "false";
			// In a click update, only the cells are written, because they replace the innerHTML of
			// the existing row; the tr tags are skipped.
			if (!clickUpdate)
				strBldr.Append("<tr class='" + itemClass + "' current='" + current + "' id='" + menuId +
				"' up='" + navigation.Up + "' down='" + navigation.Down + "' left='" + navigation.Left + "' right='" + navigation.Right + "' " + (acceleratorKey != null ? " acc='" + acceleratorKey + "'" : "") +
				" tooltiptext='" + StringUtils.EscapeHtml(item.ToolTipText ?? "", false) +
				"' shortcuttext='" + shortcutText + "' onmouseover='handleMouseOverMenuItem(this)' onmouseout='clearCurrentMenuItem(this)'>");
			strBldr.Append("<td>");

			var hasDropDown = item.DropDownItems.Count > 0;
			if (item.Enabled && !hasDropDown)
				strBldr.Append("<a href='menu." + menuId + "'>");

			strBldr.Append("<div class='rowHeight " + (item.Image != null ? " icon" : "") + "'>" );
			// The checkmark shown during a click update is the state the click is about to
			// produce.
			var checkmarkState = clickUpdate ? !item.Checked : item.Checked;
			if (item.Image != null)
				strBldr.Append("<img" + (checkmarkState ? " class ='checked' " : "") + " src=\"data:image/png;base64," + ImageUtils.ConvertImageToPngBase64StringCached(item.Image) + "\" />");
			else if (checkmarkState)
				strBldr.Append("<img class ='blue checkmark checked' src=\"file://" + Theme.Current.GetImagePath("checkmark_black") + "\" />");
			else
				strBldr.Append("<span class='iconSpace'>&nbsp;</span>");
			strBldr.Append("</div>");

			if (item.Enabled && !hasDropDown)
				strBldr.Append("</a>");

			// originallyExpanded, not the current expand state, picks the class for rows that safe
			// mode marks as unsafe.
			strBldr.Append("</td><td" + (SafeModeManager.Default.IsControlUnsafe(item) ? " class='" + (originallyExpanded ? "reducedMenu" : "reducedMenuShown") + "'" : ""));
			var itemclass = (item is WindowLayoutMenuItem) ? " class='windowLayoutItem'": "";
			strBldr.Append(itemclass + ">");
			if (item is ZoomMenuItem)
			{
				strBldr.Append("<span>" + FormatItemText(item.Text) + "</span>" +
				               "<span class='zoom'>"+
				               "<a href='zoom.out' class='left'" + (zoomProvider?.Zoom == 0.25 ? " id='dimmed'" : "") + ">-</a>" +
				               "<span id='zoomPercent'><input type='text' id='zoomPercentage' value='" + ZoomString + "' maxlength='4' size='6' onchange='updateZoom()'></span>" +
				               "<a href='zoom.in'" + (zoomProvider?.Zoom == 4 ? " id='dimmed'" : "") + "class='right'>+</a></span>" +
				               "<a href='zoom.set:' id='hidden'></a>");
			}
			else if (item is WindowLayoutMenuItem)
			{
				var windowItem = item as WindowLayoutMenuItem;
				var alignment = (windowItem.Orientation == Orientation.Row) ? "row" : "column";
				var columnHint = (windowItem.Orientation == Orientation.Column) ? Localizer.Str("{0} column") : Localizer.Str("{0} row");
				var rowHint = (windowItem.Orientation == Orientation.Column) ? Localizer.Str("{0} columns") : Localizer.Str("{0} rows");
				strBldr.Append("<span>" + FormatItemText(item.Text) + "</span>" +
					"<span class='windowLayout'>");
				// Four layout buttons are generated, for 1 to 4 panes. Buttons above
				// MaxLayoutElements are disabled. Button 2 for columns gets href 'column.2', which
				// the "column"/"row" branch parses with int.Parse.
				for (int i = 1; i < 5; i++)
				{
					var disabled = (i > windowItem.MaxLayoutElements) ? "disabled" : "";
					strBldr.Append(string.Format("<a href='{0}.{1}' class='layout{2} {3} {4}'",
						alignment, i,
						i, alignment, disabled));
					strBldr.Append("title='" + string.Format((i == 1) ? columnHint : rowHint, i) + "'></a>");
				}
				strBldr.Append("</span>");
			}
			else if ((item as MenuItemWithPill) is MenuItemWithPill menuItem && !System.String.IsNullOrEmpty(menuItem.PillText))
			{
				strBldr.Append("<div class='pillHolder'");
				if(topMenu != null && topMenu.MaxWidth > 0)
					strBldr.Append(string.Format(" style='max-width: {0}px'", topMenu.MaxWidth));
				strBldr.Append("><a  href='menu." + menuId + "' class='menuItem'>" + FormatItemText(item.Text) + "</a>");
				strBldr.Append("<span class='pillText'>"+ menuItem.PillText + "</span>");
				strBldr.Append("</div>");
			}
			else if(item.Enabled)
			{
				strBldr.Append("<a");
				if (topMenu != null && topMenu.MaxWidth > 0)
					strBldr.Append(string.Format(" style='max-width: {0}px'", topMenu.MaxWidth));
				strBldr.Append(" href='menu." + menuId + "' " + (hasDropDown ? "submenu='true'" : "") + " class='menuItem'>" + FormatItemText(item.Text) + "</a>");
			}
			else
			{
				strBldr.Append(FormatItemText(item.Text));
			}

			strBldr.Append("</td><td>");

			AppendItemLastColumn(strBldr, item, menuId);

			strBldr.Append("</td>");

			if (!clickUpdate)
			   strBldr.Append("</tr>");
		}

		protected virtual void AppendItemLastColumn(StringBuilder strBldr, ToolStripMenuItem item, string menuId)
		{
			var hasDropDown = item.DropDownItems.Count > 0;
			if(hasDropDown)
				strBldr.Append("<a href='menu." + menuId + "' submenu='true' arrow='true' class='menuItem'><div class='submenu'>&nbsp;</div></a>");
		}

		protected virtual void AppendFooter(StringBuilder strBldr)
		{
			// The footer cell spans one column for each top menu.
			strBldr.Append($"<table id='footer'><tr wrap='false' ellipsis='false'><td colspan='{data.TopMenus.Count}'><div id='tooltiptext'>&nbsp;</div><div id='shortcuttext'>&nbsp;</div></td></tr></table>");
		}

		private static string CreateShortcutStr(ToolStripMenuItem menuItem)
		{
			if (menuItem.ShortcutKeys == Keys.None)
				return "";
			return KeyboardShortcutHelper.GetStringForKey(menuItem.ShortcutKeys);
		}

		/// <summary>
		/// Only the first '&amp;' is handled. "&amp;File" becomes "&lt;u&gt;F&lt;/u&gt;ile",
		/// "A&amp;&amp;B" becomes "A&lt;u&gt;&amp;&lt;/u&gt;B", and a trailing '&amp;' leaves the
		/// text unchanged.
		/// </summary>
		protected static string FormatItemText(string itemText)
		{
			if (string.IsNullOrEmpty(itemText))
				return "";

			var acceleratorIndex = itemText.IndexOf("&", StringComparison.Ordinal);
			if (acceleratorIndex < 0 || acceleratorIndex >= (itemText.Length - 1))
				return itemText;

			var prefix = itemText.Substring(0, acceleratorIndex);
			var accelerator = itemText.Substring(acceleratorIndex + 1, 1);
			if (acceleratorIndex >= itemText.Length - 2)
				return prefix + "<u>" + accelerator + "</u>";

			return prefix + "<u>" + accelerator + "</u>" + itemText.Substring(acceleratorIndex + 2);
		}

		/// <summary>
		/// Steps to the next fixed level above the current zoom: 1.3 goes to 1.5, and at 4.0 or
		/// above nothing changes. zoomProvider must not be null.
		/// </summary>
		public void IncreaseZoom()
		{
			double zoom = Convert.ToDouble(zoomProvider.Zoom);
			if (zoom < 0.25)
				zoomProvider.Zoom = 0.25;
			else if (zoom < 0.5)
				zoomProvider.Zoom = 0.5;
			else if (zoom < 0.75)
				zoomProvider.Zoom = 0.75;
			else if (zoom < 0.9)
				zoomProvider.Zoom = 0.9;
			else if (zoom < 1.0)
				zoomProvider.Zoom = 1.0;
			else if (zoom < 1.1)
				zoomProvider.Zoom = 1.1;
			else if (zoom < 1.25)
				zoomProvider.Zoom = 1.25;
			else if (zoom < 1.5)
				zoomProvider.Zoom = 1.5;
			else if (zoom < 1.75)
				zoomProvider.Zoom = 1.75;
			else if (zoom < 2.0)
				zoomProvider.Zoom = 2.0;
			else if (zoom < 2.5)
				zoomProvider.Zoom = 2.5;
			else if (zoom < 3.0)
				zoomProvider.Zoom = 3.0;
			else if (zoom < 3.5)
				zoomProvider.Zoom = 3.5;
			else if (zoom < 4.0)
				zoomProvider.Zoom = 4.0;
		}

		/// <summary>
		/// Steps to the next fixed level below the current zoom: 1.3 goes to 1.25, anything above 4
		/// goes to 4, and at 0.25 or below nothing changes.
		/// </summary>
		private void DecreaseZoom()
		{
			var zoom = Convert.ToDouble(zoomProvider.Zoom);
			if (zoom > 4.0)
				zoomProvider.Zoom = 4.0;
			else if (zoom > 3.5)
				zoomProvider.Zoom = 3.5;
			else if (zoom > 3.0)
				zoomProvider.Zoom = 3.0;
			else if (zoom > 2.5)
				zoomProvider.Zoom = 2.5;
			else if (zoom > 2.0)
				zoomProvider.Zoom = 2.0;
			else if (zoom > 1.75)
				zoomProvider.Zoom = 1.75;
			else if (zoom > 1.5)
				zoomProvider.Zoom = 1.5;
			else if (zoom > 1.25)
				zoomProvider.Zoom = 1.25;
			else if (zoom > 1.1)
				zoomProvider.Zoom = 1.1;
			else if (zoom > 1.0)
				zoomProvider.Zoom = 1.0;
			else if (zoom > 0.9)
				zoomProvider.Zoom = 0.9;
			else if (zoom > 0.75)
				zoomProvider.Zoom = 0.75;
			else if (zoom > 0.5)
				zoomProvider.Zoom = 0.5;
			else if (zoom > 0.25)
				zoomProvider.Zoom = 0.25;
		}

		private void ClickMenuItem(ToolStripMenuItem menuItem)
		{
			if (!menuItem.Enabled)
				return;

			// Starting with the parent menus up the chain, tell them to close
			OnItemClicked(this);

			// Give the owner form a chance to close the popup before we perform the action the user selected.
			ProgressUtils.InvokeLaterOnIdle(() =>
				{
					// PerformClick does nothing on a disabled item. Enabled is forced on for this
					// call and then restored, which covers the item becoming disabled between the
					// check above and this idle callback.
					var oldMenuItemEnableSetting = menuItem.Enabled;
					menuItem.Enabled = true;
					menuItem.PerformClick();
					menuItem.Enabled = oldMenuItemEnableSetting;
				});
		}
		#endregion

		#region Component Designer generated code

		private void InitializeComponent()
		{
			this.htmlMenu = new FirefoxHtmlEditorAdaptorWithoutWsPreWrap();
			this.SuspendLayout();
			// 
			// htmlMenu
			// 
			this.htmlMenu.AcceptsReturn = false;
			this.htmlMenu.AcceptsTab = false;
			this.htmlMenu.BackColor = System.Drawing.Color.White;
			this.htmlMenu.ChangeCookie = ((uint)(0u));
			this.htmlMenu.CurrentElement = null;
			this.htmlMenu.DefaultPreamble = EncodingType.UTF8;
			this.htmlMenu.Dock = System.Windows.Forms.DockStyle.Fill;
			this.htmlMenu.DocumentEncoding = EncodingType.UTF8;
			this.htmlMenu.IsActivationEnabled = true;
			this.htmlMenu.IsActiveContentEnabled = true;
			this.htmlMenu.IsAutoCompleteEnabled = false;
			this.htmlMenu.IsContextMenuEnabled = true;
			this.htmlMenu.IsDesignMode = false;
			this.htmlMenu.IsDivOnEnter = false;
			this.htmlMenu.IsScrollBarShown = true;
			this.htmlMenu.Location = new System.Drawing.Point(0, 0);
			this.htmlMenu.Margin = new System.Windows.Forms.Padding(0);
			this.htmlMenu.MultiLineTextWraps = false;
			this.htmlMenu.Name = "htmlMenu";
			this.htmlMenu.NeedsActivation = false;
			this.htmlMenu.OpenLinksInNewWindow = false;
			this.htmlMenu.OptionKeyPath = null;
			this.htmlMenu.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Left;
			this.htmlMenu.SelectionBackColor = System.Drawing.Color.Empty;
			this.htmlMenu.SelectionBullets = false;
			this.htmlMenu.SelectionFont = null;
			this.htmlMenu.SelectionForeColor = System.Drawing.Color.Empty;
			this.htmlMenu.SelectionNumbering = false;
			this.htmlMenu.Size = new System.Drawing.Size(150, 150);
			this.htmlMenu.TabIndex = 0;
			this.htmlMenu.WhiteSpacePreWrap = false;
			this.htmlMenu.Zoom = 1D;
			// 
			// MegaMenu
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.htmlMenu);
			this.Margin = new System.Windows.Forms.Padding(0);
			this.Name = "MegaMenu";
			this.ResumeLayout(false);
		}

		#endregion
	}
}
