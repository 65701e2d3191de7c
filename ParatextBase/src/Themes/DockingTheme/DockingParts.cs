using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using Paratext.Base.MegaMenu;
using Paratext.Base.ParatextWindows;
using Paratext.Data.Themes;
using Paratext.SubsystemInterfaces;
using PtxUtils;
using WeifenLuo.WinFormsUI.Docking;

namespace Paratext.Base.Themes.DockingTheme
{
	/// <summary>The colours of the docked windows, from the program's theme.</summary>
	public class ParatextSkin : DockPanelSkin
	{
		public ParatextSkin()
		{
			Color Themed(string name, Color fallback)
			{
				var color = ThemeEx.GetColor(Theme.Current, name);
				return color.IsEmpty ? fallback : color;
			}

			AutoHideActiveTabGradient = new TabGradient
			{
				StartColor = Themed("background_dark_gray", SystemColors.ControlDark),
				EndColor = Themed("background_dark_gray", SystemColors.ControlDark),
				TextColor = Themed("text_normal", SystemColors.ControlText),
			};
			AutoHideInactiveTabGradient = new TabGradient
			{
				StartColor = SystemColors.Control,
				EndColor = SystemColors.Control,
				TextColor = Themed("text_dimmed", SystemColors.GrayText),
			};
			CaptionGradient = new TabGradient
			{
				StartColor = SystemColors.ControlLight,
				EndColor = SystemColors.Control,
				TextColor = Themed("text_normal", SystemColors.ControlText),
				LinearGradientMode = LinearGradientMode.Vertical,
			};
		}

		public TabGradient AutoHideActiveTabGradient { get; }
		public TabGradient AutoHideInactiveTabGradient { get; }
		public TabGradient CaptionGradient { get; }
	}

	/// <summary>A pane of the docked windows.</summary>
	public class ParatextDockPane : DockPane
	{
		public ParatextDockPane(IDockContent content, DockState visibleState, bool show) : base(content, visibleState, show)
		{
		}

		public ParatextDockPane(IDockContent content, FloatWindow floatWindow, bool show) : base(content, floatWindow, show)
		{
		}

		public ParatextDockPane(IDockContent content, DockPane previousPane, DockAlignment alignment, double proportion, bool show)
			: base(content, previousPane, alignment, proportion, show)
		{
		}

		public ParatextDockPane(IDockContent content, Rectangle floatWindowBounds, bool show) : base(content, floatWindowBounds, show)
		{
		}
	}

	/// <summary>A window of floating panes: a tool window that stays with the main window.</summary>
	public class ParatextFloatWindow : FloatWindow
	{
		public ParatextFloatWindow(DockPanel dockPanel, DockPane pane) : base(dockPanel, pane)
		{
			ShowInTaskbar = false;
		}

		public ParatextFloatWindow(DockPanel dockPanel, DockPane pane, Rectangle bounds) : base(dockPanel, pane, bounds)
		{
			ShowInTaskbar = false;
		}
	}

	/// <summary>The window an auto-hidden pane slides out in.</summary>
	public class ParatextAutoHideWindow : DockPanel.AutoHideWindowControl
	{
		public ParatextAutoHideWindow(DockPanel dockPanel) : base(dockPanel)
		{
		}
	}

	/// <summary>A triangle, for hit tests of the dock indicator.</summary>
	public class Triangle
	{
		private readonly Point a, b, c;

		public Triangle(Point a, Point b, Point c)
		{
			this.a = a;
			this.b = b;
			this.c = c;
		}

		/// <summary>Whether the point is inside the triangle (or on its edge).</summary>
		public bool PointInside(Point p)
		{
			long Side(Point p1, Point p2) => (long)(p.X - p2.X) * (p1.Y - p2.Y) - (long)(p1.X - p2.X) * (p.Y - p2.Y);
			long d1 = Side(a, b), d2 = Side(b, c), d3 = Side(c, a);
			bool negative = d1 < 0 || d2 < 0 || d3 < 0, positive = d1 > 0 || d2 > 0 || d3 > 0;
			return !(negative && positive);
		}
	}

	/// <summary>Runs a value from one number to another over a time, step by step on the UI thread.</summary>
	public static class AnimationHelper
	{
		private const int stepMilliseconds = 15;

		public static void RunAnimation(int milliseconds, int from, int to, Action<int> step, Action finished = null)
		{
			var timer = new Timer { Interval = stepMilliseconds };
			var start = DateTime.Now;
			timer.Tick += (s, e) =>
			{
				double done = Math.Min(1, (DateTime.Now - start).TotalMilliseconds / Math.Max(1, milliseconds));
				step((int)Math.Round(from + (to - from) * done));
				if (done < 1)
					return;
				timer.Dispose();
				finished?.Invoke();
			};
			timer.Start();
		}
	}

	/// <summary>
	/// The send/receive badge on a window's icon. Projects are not sent and received by this program, so no
	/// window has news to show and nothing is drawn.
	/// </summary>
	public static class SendReceiveBadgeHelper
	{
		public static void DrawBadge(Graphics g, Rectangle iconRect, int size, WeakReference<ParatextWindow> window, bool selected, bool hot, bool large)
		{
		}
	}

	/// <summary>The badge of a window's scroll group: its letter in a small box beside the icon.</summary>
	public static class ScrollGroupBadgeHelper
	{
		private const int badgeSize = 11;

		/// <summary>Whether no window is in a scroll group other than A or None (one group needs no badge).</summary>
		public static bool ShouldHideScrollingGroupBadge() =>
			ParatextBase.MainWindow?.ParatextWindows.All(w => w.ScrollingGroup == ScrollGroup.A || w.ScrollingGroup == ScrollGroup.None) ?? true;

		/// <summary>The group the badge shows (None when badges are hidden).</summary>
		public static Enum<ScrollGroup> GetCombinedScrollingGroup(Enum<ScrollGroup> scrollGroup) =>
			ShouldHideScrollingGroupBadge() ? ScrollGroup.None : scrollGroup;

		public static int GetBadgeGap(Enum<ScrollGroup> scrollGroup) => scrollGroup == ScrollGroup.None ? 0 : badgeSize;

		public static void DrawImage(Graphics g, Enum<ScrollGroup> scrollGroup, Rectangle rect, int x, bool belowIcon)
		{
			if (scrollGroup == ScrollGroup.None)
				return;
			var box = new Rectangle(x + (belowIcon ? 8 : 0), rect.Y + (belowIcon ? 8 : 0), badgeSize, badgeSize);
			g.FillRectangle(Brushes.White, box);
			g.DrawRectangle(Pens.Gray, box);
			using (var font = new Font(FontFamily.GenericSansSerif, 6.5f))
				TextRenderer.DrawText(g, scrollGroup.ToString(), font, box, Color.Black, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
		}
	}

	/// <summary>
	/// Follows a window being dragged on Linux (where the drag does not report the pane under the pointer): when the
	/// main window becomes active during the drag, its active pane is the drop target.
	/// </summary>
	public class WindowListener
	{
		public static event Action<DockPane> TargetDockPaneChanged;

		public WindowListener(Form draggedForm, Form mainForm)
		{
			if (mainForm == null)
				return;
			mainForm.Activated += (s, e) =>
			{
				var pane = (mainForm.ActiveControl as DockPanel)?.ActivePane ?? mainForm.Controls.OfType<DockPanel>().FirstOrDefault()?.ActivePane;
				if (pane != null && pane.FindForm() != draggedForm)
					TargetDockPaneChanged?.Invoke(pane);
			};
		}
	}

	/// <summary>
	/// Draws the tabs (or the caption) of a pane: each window's icon and text, the active one highlighted, and a menu
	/// button that shows the active window's menus (its menu strips) as a mega menu.
	/// </summary>
	public class PaneCaptionHelper : IDisposable
	{
		/// <summary>The control whose tabs are drawn.</summary>
		public interface ITabsProvider
		{
			Rectangle ClientRectangle { get; }
			int TabCount { get; }
			int ActiveTabIndex { get; }
			IDockContent GetTabContent(int index);
		}

		private const int padding = 4;
		private const int menuButtonWidth = 18;
		private readonly ITabsProvider provider;
		private readonly DockPane pane;
		private readonly Control control;
		private readonly List<Rectangle> tabBounds = new List<Rectangle>();
		private int firstVisibleTab;
		private PopupControl menu;

		public PaneCaptionHelper(ITabsProvider provider, DockPane pane)
		{
			this.provider = provider;
			this.pane = pane;
			control = provider as Control;
			if (control != null)
			{
				control.Paint += Control_Paint;
				control.MouseClick += Control_MouseClick;
			}
		}

		public int MeasureHeight() => Math.Max(SystemInformation.SmallIconSize.Height, control?.Font.Height ?? 13) + 2 * padding;

		/// <summary>Lays the tabs out again (after a change of the pane's windows).</summary>
		public void OnRefreshChanges()
		{
			tabBounds.Clear();
			if (control == null)
				return;
			int x = provider.ClientRectangle.Left + menuButtonWidth;
			for (int i = 0; i < provider.TabCount; i++)
			{
				var content = provider.GetTabContent(i);
				int width = i < firstVisibleTab ? 0 : TextRenderer.MeasureText(content?.DockHandler.TabText ?? "", control.Font).Width +
					SystemInformation.SmallIconSize.Width + 3 * padding;
				tabBounds.Add(new Rectangle(x, provider.ClientRectangle.Top, width, provider.ClientRectangle.Height));
				x += width;
			}
		}

		/// <summary>Scrolls the tabs so that the tab shows; true when they had to move.</summary>
		public bool EnsureTabVisible(int index)
		{
			if (tabBounds.Count <= index)
				OnRefreshChanges();
			if (index < firstVisibleTab || index < tabBounds.Count && tabBounds[index].Right > provider.ClientRectangle.Right)
			{
				firstVisibleTab = index;
				return true;
			}
			return false;
		}

		/// <summary>The tab at the point; -1 for none.</summary>
		public int HitTest(Point point)
		{
			if (tabBounds.Count != provider.TabCount)
				OnRefreshChanges();
			return tabBounds.FindIndex(r => r.Width > 0 && r.Contains(point));
		}

		public Rectangle GetTabBounds(int index)
		{
			if (tabBounds.Count != provider.TabCount)
				OnRefreshChanges();
			return index >= 0 && index < tabBounds.Count ? tabBounds[index] : Rectangle.Empty;
		}

		/// <summary>Shows the menus of the active window (closes them when they show); the key opens the menu it starts.</summary>
		public void ToggleShowMenu(string acceleratorKey = null)
		{
			if (menu != null && !menu.IsDisposed && menu.Visible)
			{
				menu.Close();
				return;
			}
			var form = pane.ActiveContent?.DockHandler.Form;
			var menuStrips = form?.Controls.OfType<MenuStrip>().ToList();
			if (control == null || menuStrips == null || menuStrips.Count == 0)
				return;
			menu = MegaMenu.MegaMenu.Show(control, form, menuStrips, null, control.PointToScreen(new Point(0, provider.ClientRectangle.Bottom)), true, acceleratorKey, false);
		}

		private void Control_MouseClick(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && e.X < provider.ClientRectangle.Left + menuButtonWidth)
				ToggleShowMenu();
		}

		private void Control_Paint(object sender, PaintEventArgs e)
		{
			if (tabBounds.Count != provider.TabCount)
				OnRefreshChanges();
			var g = e.Graphics;
			var menuButton = new Rectangle(provider.ClientRectangle.Left, provider.ClientRectangle.Top, menuButtonWidth, provider.ClientRectangle.Height);
			TextRenderer.DrawText(g, "\u2261", control.Font, menuButton, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
			for (int i = 0; i < tabBounds.Count; i++)
			{
				var bounds = tabBounds[i];
				if (bounds.Width == 0)
					continue;
				var content = provider.GetTabContent(i);
				bool active = i == provider.ActiveTabIndex;
				g.FillRectangle(active ? SystemBrushes.ControlLightLight : SystemBrushes.Control, bounds);
				int x = bounds.X + padding;
				if (content is ParatextWindow window && window.SizedIcon != null)
				{
					g.DrawIcon(window.SizedIcon, new Rectangle(x, bounds.Y + padding, SystemInformation.SmallIconSize.Width, SystemInformation.SmallIconSize.Height));
					x += SystemInformation.SmallIconSize.Width + padding;
				}
				TextRenderer.DrawText(g, content?.DockHandler.TabText ?? "", control.Font, new Rectangle(x, bounds.Y, bounds.Right - x, bounds.Height),
					active ? SystemColors.ControlText : SystemColors.GrayText, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
			}
		}

		public void Dispose()
		{
			if (control != null)
			{
				control.Paint -= Control_Paint;
				control.MouseClick -= Control_MouseClick;
			}
			if (menu != null && !menu.IsDisposed)
				menu.Dispose();
		}
	}
}
