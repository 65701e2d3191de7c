using System;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Adaptor;
using Gecko;
using PtxUtils;
using PtxUtils.UI;

namespace quavitra
{
	/// ----------------------------------------------------------------------------------
	/// <remarks>
	/// Whenever a firefox HTML editor (not necessarily the Edit window) is focused we
	/// need to sometimes monitor the Gtk focus to see if it has changed to some other
	/// control or Form in ParaTExt. When that happens we want to move the inputfocus to
	/// the Firefox HTML editor so Gecko doesn't throw up. Hence this class is a singleton
	/// as there is only one input focus that needs to be monitored.
	/// 
	/// We should remove the input focus when we get a focus but do removing the input
	/// focus on a textbox was actually the thing that was triggering the problem in the
	/// first place.
	/// 
	/// The rules of the game are:
	/// Only remove input focus when we get focus.
	/// Don't name child controls to the same class. Can't remember now why this might be.
	/// Plugins in ParaTExt are a special case.
	/// Need to try and move the input back when the form gets focus - this has been added.
	/// </remarks> 
	/// ----------------------------------------------------------------------------------
	internal class GtkFocusFixerSingleton : IMessageFilter
	{
		private static readonly GtkFocusFixerSingleton _singletonInstance = new GtkFocusFixerSingleton();
		/// <summary>
		/// Mono's Control keeps its own focus flag in this private field. Clearing it by reflection
		/// lets managed code see that the HTML editor has lost focus. The lookup yields null where
		/// no such field exists.
		/// </summary>
		private static readonly FieldInfo hasFocusField = typeof(Control).GetField("has_focus", BindingFlags.NonPublic | BindingFlags.Instance);
		private FirefoxHtmlEditor _focusedEditor;
		private Control _currentControl;
		private DateTimeOffset _lastPosChanged;
		private DateTimeOffset _lastIdleCheck;
		/// <summary>
		/// Both windows are in milliseconds. They throttle focus checks that arrive in bursts of
		/// messages within a few milliseconds.
		/// </summary>
		private const int MinTimeBetweenIdleMS = 200;
		private const int MinTimeToIgnoreIdleProcessingAfterWmWindowPosChangedEventMS = 200;
		private Control _controlClickedOnWhenFormInactive;

		private const int WM_ACTIVATE = 0x0006;
		private const int WM_SETFOCUS = 0x0007;
		private const int WM_WINDOWPOSCHANGED = 0x0047;
		private const int WM_ENTERIDLE = 0x0121;
		private const int WM_LBUTTONDOWN = 0x0201;

		/// <summary>
		/// These are matched against the exact runtime type name from GetType().ToString(). Nested
		/// types use '+', and subclasses are not matched unless they are listed themselves.
		/// </summary>
		private readonly string[] controlsThatRemoveFocus = new[]
			{
				"Utilities.EnterTextBox",
				"Utilities.SafeComboBox",
				"Paratext.Base.ScriptureEditor.HtmlScrTextBox",
				"Paratext.Base.ScriptureEditor.SearchScrTextBox",
				"HelpSystem.GuideStepControl",
				"System.Windows.Forms.TextBox",
				"System.Windows.Forms.RadioButton",
				"System.Windows.Forms.ComboBox",
				"System.Windows.Forms.CheckBox",
				"System.Windows.Forms.DataGridView",
				// glossary tool
				"Paratext.Terms.DravilixlTermsGridControl",
				// bulk edit tool
				"System.Windows.Forms.ToolStripComboBox+ToolStripComboBoxControl",
				"System.Windows.Forms.ToolStripTextBox",
				"System.Windows.Forms.ToolStripTextBox+ToolStripTextBoxControl",
				"System.Windows.Forms.ListView",
				"System.Windows.Forms.DataGridViewTextBoxEditingControl",
				"Paratext.Base.ScrTextComboBox",
				"Paratext.Base.ScriptureEditor.ScrComboBox",
				"Paratext.Base.CommonForms.TextInputBoxForm.ScrTextBox",
				"System.Windows.Forms.Button",
				"Paratext.Terms.RenderingDifferences.TermRenderingDifferencesGridControl",
				// PLuginsUpdate dialog
				"PtxUtils.UI.AeroTextBox",
			};

		private bool _applicationActive = true;

		private GtkFocusFixerSingleton()
		{
			// If we have any message filters they will get invoked on Windows. Since we
			// need an IMessageFilter even if we are on Windows just don't use it - they
			// won't have the focus problem anyway.
			if (Xpcom.IsWindows)
				return;
			// The filter is registered only off Windows. PreFilterMessage therefore never runs on
			// Windows, which is why it throws there.
			Application.AddMessageFilter(this);
		}

		public static GtkFocusFixerSingleton Get()
		{
			return _singletonInstance;
		}

		/// <summary>
		/// Remove the WinForms HTML editor whose focus we are watching. Nothing to do
		/// is htmlEdit is not that HTML editor.
		/// </summary>
		public void Remove(FirefoxHtmlEditor htmlEditor)
		{
			if (Xpcom.IsWindows)
				return;
			if (_focusedEditor == htmlEditor)
				_focusedEditor = null;
		}

		/// <summary>
		/// This HTML editor wants to be notified when it loses the Gtk focus. So we need
		/// this class to get involved.
		///
		/// Sets focus for the editor since that is the case for most of the callers already.
		/// </summary>
		public void RecordInputFocus(FirefoxHtmlEditor htmlEditor)
		{
			if (Xpcom.IsWindows)
				return;
			_focusedEditor = htmlEditor;
			// The editor is recorded before focus is set. A null argument would fail here after
			// the field has already been overwritten.
			_focusedEditor.SetInputFocus();
		}

		/// <summary>
		/// If the focused HTML Editor doesn't have focus. Sees if it can get focus and
		/// then reestablishes the input focus on the HTML editor.
		/// </summary>
		private void IdleCheckFocus()
		{
			if (Xpcom.IsWindows)
				return;

			// Nothing focused
			if (_focusedEditor == null)
				return;

			// This is sampled once, so both checks below test the same managed focus state even if
			// Focus() changes it in between.
			var hasFocusInManaged = _focusedEditor.Focused;

			// If I do have the input focus and the form using the WinForms HTML editor
			// is the forground window and can get focus then focus it.
			if (!hasFocusInManaged && _focusedEditor.HasInputFocus())
			{
				var form = _focusedEditor.FindForm();
				var activeForm = Form.ActiveForm;
				if (form != null)
				{
					// The form may be the active form itself or the active MDI child of it.
					// Otherwise focusing would steal focus from another window.
					if (activeForm == form || activeForm != null && activeForm.ActiveMdiChild == form)
						if (_focusedEditor.CanFocus)
							_focusedEditor.Focus();
				}
			}

			// If I don't have Gtk focus when I should have then ask for it, but make sure
			// there is a currently active window.
			if (hasFocusInManaged && !_focusedEditor.HasInputFocus())
			{
				NativeX11Methods.RevertTo revertTo = default;
				nint focusedNativeWindowHandle = default;
				NativeX11Methods.XGetInputFocus(NativeReplacements.MonoGetDisplayHandle(), ref focusedNativeWindowHandle, ref revertTo);
				// X11 can report a focus window that Mono does not map to a managed handle.
				// Re-recording focus at that moment would target a window that is appearing or
				// disappearing.
				if (NativeReplacements.MonoGetHandleFromWindowHandle(focusedNativeWindowHandle) == IntPtr.Zero)
				{
					// There is no native window so don't do anything. This happens when
					// a dialog is transitioning between showing and hiding while it is
					// processing the ShowDialog.
					Trace.WriteLine("Can't focus: " + DateTimeOffset.Now);
					return;
				}

				// This calls SetInputFocus again on the same editor to reassert Gtk focus.
				RecordInputFocus(_focusedEditor);
			}
		}

		public static bool HasInputFocus(FirefoxHtmlEditor htmlEditor)
		{
			return htmlEditor.HasInputFocus();
		}

		/// <summary>
		/// It is really important that we do this when the user moves focus away from the
		/// edit window. The HTML editor messes up the focus. This prevents that.
		/// </summary>
		private void RemoveInputFocus()
		{
			if (_focusedEditor == null)
				return;

			// With no current control the handle is zero, so X11 focus goes to the window Mono
			// maps zero to. RevertTo.PointerRoot decides where focus goes if that window vanishes.
			nint handle = (_currentControl != null) ? _currentControl.Handle : IntPtr.Zero;
			var display = NativeReplacements.MonoGetDisplayHandle();
			var newFocusWindow = NativeReplacements.MonoGetX11Window(handle);
			NativeX11Methods.XSetInputFocus(display, newFocusWindow, NativeX11Methods.RevertTo.PointerRoot, IntPtr.Zero);

			// Forget the current HTML editor
			_focusedEditor = null;
		}

		/// <summary>
		/// Trap form deactivate and move Gtk focus before the window actually
		/// deactivates.
		/// </summary>
		bool IMessageFilter.PreFilterMessage(ref Message m)
		{
			// Mono NotSupport exceptions caught at the call site in HtmlEditorAdaptor.
			if (Xpcom.IsWindows)
				throw new ApplicationException("Programmer error this code should not be used on Windows");

			switch (m.Msg)
			{
				case WM_ACTIVATE:
					// A nonzero WParam means activation. Zero means deactivation.
					_applicationActive = (m.WParam != IntPtr.Zero);
					bool shouldBreakHere = _applicationActive && _controlClickedOnWhenFormInactive != null;
					_controlClickedOnWhenFormInactive = null;
					// Returning true swallows the activate message when the form is reactivated by
					// a click that landed while it was inactive.
					return shouldBreakHere;

				case WM_LBUTTONDOWN:
					if (_applicationActive)
						_controlClickedOnWhenFormInactive = null;
					else
						_controlClickedOnWhenFormInactive = Control.FromHandle(m.HWnd);
					break;
			}

			// If this is an expected message and we have an Html editor, and it is a
			// message that can change the focus then we do some checks.
			if (_focusedEditor == null)
				return false;

			Control currentControl = null;
			currentControl = Control.FromHandle(NativeReplacements.GetFocus());

			switch (m.Msg)
			{
				case WM_WINDOWPOSCHANGED:
					_lastPosChanged = DateTimeOffset.Now;
					break;
				case WM_SETFOCUS:
				case WM_ENTERIDLE:
					if (currentControl == null)
						break;
					// Don't check focus if we just processed a posnory changed message - as often the focus gets switched back and forth with minimal user interaction (10ms)
					if ((DateTimeOffset.Now - _lastPosChanged).TotalMilliseconds < MinTimeToIgnoreIdleProcessingAfterWmWindowPosChangedEventMS)
						break;
					// Don't check focus often; may be switching between lines of an edit window, and we should still have focus for processing purposes.
					// This eliminates certain attempts to regain focus later in the processing, when we're not actually editing, but simply switching to the next heading.
					if ((DateTimeOffset.Now - _lastIdleCheck).TotalMilliseconds < MinTimeBetweenIdleMS)
						break;
					// The timestamp is updated before the comparison, so even repeated
					// same-control checks are limited to one every 200 ms.
					_lastIdleCheck = DateTimeOffset.Now;

					// Only process if the control has actually changed; no need to check over and over.
					// Layered Form clicks generate many messages with the same resolved control which is causing issue when NOT DockedHomeView is focused
					if (_currentControl == currentControl)
					{
						// But once in a while, do anyway. Some conditions require repeated checking.
						ErrorUtils.IgnoreErrors("minor focus problem on error", IdleCheckFocus);
						break;
					}

					_currentControl = currentControl;

					// Remove the input focus if we are transferring to a control that
					// needs Gtk focus.
					if (controlsThatRemoveFocus.Contains(_currentControl.GetType().ToString()))
					{
						// Managed focus flags are cleared from the editor up through every
						// ancestor. That way Focused and ContainsFocus stop reporting the editor
						// once Gtk focus moves to the native control.
						for (Control parentControl = _focusedEditor; parentControl != null; parentControl = parentControl.Parent)
							hasFocusField.SetValue(parentControl, false);
						RemoveInputFocus();
					}

					break;
			}

			return false; // We never "handle" the message, other filters should get their chance <shrug>
		}
	}
}
