using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Paratext.Base.Plugins;
using Paratext.Data;
using Paratext.SubsystemInterfaces;
using PtxUtils;
using SIL.Scripture;
using WeifenLuo.WinFormsUI.Docking;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// A window of the program's docked workspace: it shows a project at a reference, follows the other windows
	/// of its scroll group, and can be docked, floated or hidden at the side.
	/// </summary>
	public class ParatextWindow : DockContent, IParatextWindow
	{
		private readonly Dictionary<Keys, Action> shortcuts = new Dictionary<Keys, Action>();
		private readonly List<Action> afterLoad = new List<Action>();
		private Enum<ScrollGroup> scrollingGroup = ScrollGroup.A;
		private VerseRef reference;
		private bool loaded;

		public ParatextWindow()
		{
		}

		/// <summary>A window that shows the program's icon (the main window's) or none of its own.</summary>
		protected ParatextWindow(bool useDefaultIcon)
		{
			if (useDefaultIcon && ParatextBase.MainWindow is Form mainForm)
				Icon = mainForm.Icon;
		}

		/// <summary>The window's top menus (those of its main menu strip).</summary>
		protected IEnumerable<ToolStripMenuItem> Menus =>
			MainMenuStrip?.Items.OfType<ToolStripMenuItem>() ?? Enumerable.Empty<ToolStripMenuItem>();

		/// <summary>Which plugin menu items the window's menus take.</summary>
		public virtual MenuType MenuType => MenuType.ScrText;

		/// <summary>The main window of the program.</summary>
		protected ParatextMainWindow MainWindow => ParatextBase.MainWindow;

		/// <summary>The main window (or other window provider) the window is shown in.</summary>
		public IActiveWindowProvider ParentWindow { get; set; }

		/// <summary>The project the window shows; null when it shows none.</summary>
		public virtual ScrText ScriptureText { get; protected set; }

		/// <summary>The projects the project list offers while the window is active (none: choosing one opens a new window).</summary>
		public virtual IEnumerable<ScrText> ProjectsToShowInProjectList => ScriptureText == null ? Enumerable.Empty<ScrText>() : new[] { ScriptureText };

		/// <summary>Shows another project in the window.</summary>
		public virtual void ChangeProject(ScrText scrText)
		{
			ScriptureText = scrText;
			ReferenceChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>The reference the window shows.</summary>
		public virtual VerseRef Reference
		{
			get => reference;
			set
			{
				if (reference.Equals(value))
					return;
				reference = value;
				ReferenceChanged?.Invoke(this, EventArgs.Empty);
			}
		}

		public event EventHandler ReferenceChanged;

		/// <summary>The windows of a group go to the same reference; None goes alone.</summary>
		public Enum<ScrollGroup> ScrollingGroup
		{
			get => scrollingGroup;
			set
			{
				if (scrollingGroup == value)
					return;
				scrollingGroup = value;
				ScrollingGroupChanged?.Invoke(this, value);
			}
		}

		public event Action<ParatextWindow, Enum<ScrollGroup>> ScrollingGroupChanged;

		/// <summary>Whether the user may choose the window's scroll group.</summary>
		public virtual bool ScrollingGroupUserSelectable => true;

		/// <summary>Whether the navigation toolbar (reference, scroll group, history) works for the window.</summary>
		public virtual bool NavToolbarEnabled => true;

		/// <summary>The window's icon at the size of a tab.</summary>
		public Icon SizedIcon => Icon == null ? null : new Icon(Icon, SystemInformation.SmallIconSize);

		/// <summary>Docks, floats or hides the window (in its dock panel).</summary>
		public void ChangeDockState(DockState dockState)
		{
			if (DockPanel == null)
				return;
			if (dockState == DockState.Float)
				FloatAt(new Rectangle(Cursor.Position, Pane?.Size ?? Size));
			else
				DockState = dockState;
		}

		/// <summary>Whether a mouse move that leaves the menus should not open them again (the main window decides).</summary>
		protected virtual bool IgnoreNextMenuRequest => false;

		/// <summary>Turns the window's menus on or off (a window without menus has nothing to do).</summary>
		public virtual void SetAllMenus(bool enabled)
		{
		}

		/// <summary>Runs the action on the key (the window sees its keys before its controls).</summary>
		protected void AddShortcut(Keys keys, Action action)
		{
			shortcuts[keys] = action;
		}

		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			if (shortcuts.TryGetValue(keyData, out Action action))
			{
				action();
				return true;
			}
			return base.ProcessCmdKey(ref msg, keyData);
		}

		/// <summary>Runs the action once the window has loaded (now, when it has).</summary>
		protected void RunAfterLoadFinished(Action action)
		{
			if (loaded)
				action();
			else
				afterLoad.Add(action);
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			loaded = true;
			foreach (var action in afterLoad.ToList())
				action();
			afterLoad.Clear();
		}
	}
}
