using System;
using System.Diagnostics;
using System.Reflection;
using System.Windows.Forms;

namespace quavitra
{
	public static class UIFrameworkHelper
	{
		/// <summary>
		/// Raises the DockPanel.ActiveContentChanged event. There is a bug in
		/// WeifenLuo.WinFormsUI.Docking.dll 2.8.0 that does not raise the
		/// DockPanel.ActiveContentChanged event when switching between dockiable windows
		/// floating in their own window which means all our plugins don't know if they
		/// are active or not. Using this fixes the bug.
		/// </summary>
		/// <param name="form">A passed in DockableWindow.</param>
		/// <param name="dockpane">A passed in child form (again a DockableWindow).</param>
		public static bool FireActiveContentChanged(Form form, Control dockpane)
		{
			var dockpaneFloatWindow = dockpane.Parent;
			if (dockpaneFloatWindow == null)
			{
				Trace.TraceWarning("FireActiveContentChanged dockPaneParent is null");
				return false;
			}
			// A floating window may have no Parent. In that case the owning dock panel is read
			// from the private m_dockPanel field on the window's base type.
			var dockpaneFloatWindowParent = dockpaneFloatWindow.Parent ??
											(Control) dockpaneFloatWindow.GetType().BaseType?.GetField("m_dockPanel",
												BindingFlags.NonPublic | BindingFlags.Instance)
												?.GetValue(dockpane.Parent);

			var dockPanel = dockpaneFloatWindowParent;

			var focusManager = dockPanel?.GetType().GetField("m_focusManager",
				BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(dockPanel);
			if (focusManager == null)
			{
				Trace.TraceWarning($"FireActiveContentChanged focusManager is null. dp : {dockpane}");
				return false;
			}

			var activePaneField =
				focusManager.GetType().GetField("m_activePane", BindingFlags.Instance | BindingFlags.NonPublic);
			if (activePaneField == null)
			{
				Trace.TraceWarning("FireActiveContentChanged activePaneField is null.");
				return false;
			}

			var activePane = (Control) activePaneField.GetValue(focusManager);
			// This pane is already active, so there is nothing to change, and the call counts as
			// success.
			if (activePane == dockpane)
				return true;

			// Setting the active pane to our forms' parent
			activePaneField.SetValue(focusManager, dockpane);

			var activeContentField =
				focusManager.GetType().GetField("m_activeContent", BindingFlags.Instance | BindingFlags.NonPublic);
			if (activeContentField == null)
			{
				Trace.TraceWarning("FireActiveContentChanged activeContentField is null.");
				return false;
			}

			// Setting the active content to our this form
			activeContentField.SetValue(focusManager, form);

			// Any early return after this point leaves m_activePane and m_activeContent already
			// changed.
			var isActivatedField = dockpane.GetType().BaseType?
				.GetField("m_isActivated", BindingFlags.NonPublic | BindingFlags.Instance);
			if (isActivatedField == null)
			{
				Trace.TraceWarning("FireActiveContentChanged isActivatedField is null.");
				return false;
			}
			// The new pane is marked active and the previous one inactive. Invalidate repaints
			// both captions to match.
			isActivatedField.SetValue(dockpane, true);
			dockpane.Invalidate(true);
			if (activePane != null)
			{
				isActivatedField.SetValue(activePane, false);
				activePane.Invalidate(true);
			}

			var setActivePaneMethod = dockPanel.GetType().GetMethod("OnActiveContentChanged",
				BindingFlags.NonPublic | BindingFlags.Instance);
			if (setActivePaneMethod == null)
			{
				Trace.TraceWarning("FireActiveContentChanged setActivePaneMethod is null.");
				return false;
			}

			// This raises ActiveContentChanged on the dock panel once the private state is
			// consistent.
			setActivePaneMethod.Invoke(dockPanel, new object[] { EventArgs.Empty });
			return true;
		}
	}
}
