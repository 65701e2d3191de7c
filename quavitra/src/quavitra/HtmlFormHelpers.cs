using System.Windows.Forms;

namespace quavitra
{
	/// <summary>
	/// Makes the Alt shortcuts (accelerators) of a form work while its HTML editor has the focus: the editor
	/// takes the keys first, so the form looks at them before its controls do.
	/// </summary>
	public static class FormAcceleratorFixer
	{
		public static void Register(Form form)
		{
			form.KeyPreview = true;
			form.KeyDown += (s, e) =>
			{
				if (!e.Alt || e.Control || !(form.ActiveControl is HtmlEditorAdaptor))
					return;
				var target = FindMnemonicControl(form, (char)e.KeyCode);
				if (target == null)
					return;
				if (target is IButtonControl button)
					button.PerformClick();
				else
					target.Select();
				e.Handled = true;
			};
		}

		private static Control FindMnemonicControl(Control parent, char key)
		{
			foreach (Control control in parent.Controls)
			{
				if (control.Visible && control.Enabled && Control.IsMnemonic(key, control.Text))
					return control;
				var found = FindMnemonicControl(control, key);
				if (found != null)
					return found;
			}
			return null;
		}
	}

	/// <summary>Ctrl with the mouse wheel or with + and - zooms an HTML editor.</summary>
	public static class HtmlZoomHelper
	{
		private const double step = 0.1;

		public static void Setup(HtmlEditorAdaptor editor)
		{
			editor.HtmlEvent += (s, e) =>
			{
				if (!e.Event.CtrlKey)
					return;
				if (e.Event.EventType == "mousewheel" && e.Event is Adaptor.AdaptorHtmlEventObj4 wheel)
					Zoom(editor, wheel.wheelDelta > 0 ? step : -step);
				else if (e.Event.EventType == "keydown" && (e.Event.keyCode == (int)Keys.Oemplus || e.Event.keyCode == (int)Keys.Add))
					Zoom(editor, step);
				else if (e.Event.EventType == "keydown" && (e.Event.keyCode == (int)Keys.OemMinus || e.Event.keyCode == (int)Keys.Subtract))
					Zoom(editor, -step);
			};
		}

		private static void Zoom(HtmlEditorAdaptor editor, double change)
		{
			editor.Zoom = System.Math.Max(0.5, System.Math.Min(4, editor.Zoom + change));
		}
	}
}

namespace quavitra
{
	/// <summary>Gives the focus to an HTML editor when the control that hosts it gets it (the browser does not take it by itself).</summary>
	public static class HtmlEditorFocusFixer
	{
		public static void Fix(HtmlEditorAdaptor editor, System.Windows.Forms.Control host)
		{
			host.GotFocus += (s, e) =>
			{
				if (editor.CanFocus)
					editor.Focus();
			};
		}
	}
}
