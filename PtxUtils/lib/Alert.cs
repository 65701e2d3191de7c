using System.Windows.Forms;

namespace PtxUtils
{
	public enum AlertButtons
	{
		OK,
		OKCancel,
		YesNo,
		YesNoCancel
	}

	public enum AlertLevel
	{
		Info,
		Information = Info,
		Warning,
		Warn = Warning,
		Error,
		Critical
	}

	public enum AlertDefaultButton
	{
		Button1,
		Button2,
		Button3
	}

	/// <summary>
	/// The button the user chose, counted from the left: Yes and OK are the first button, No and
	/// Cancel (of OKCancel) the second.
	/// </summary>
	public enum AlertResult
	{
		Button1 = 1,
		Button2 = 2,
		Button3 = 3,
		OK = Button1,
		Ok = Button1,
		Yes = Button1,
		No = Button2,
		Cancel = Button2
	}

	/// <summary>Shows an alert to the user; Alert hands each message to one.</summary>
	public interface IAlert
	{
		AlertResult ShowAlert(IWin32Window owner, string text, string caption, AlertButtons buttons, AlertLevel level,
			AlertDefaultButton defaultButton);
	}

	/// <summary>
	/// Shows messages to the user through the installed implementation (a message box unless the
	/// program installs another, e.g. PtxUtils.UI.CustomAlert.CustomAlert).
	/// </summary>
	public static class Alert
	{
		public static IAlert Implementation { get; set; } = new MessageBoxAlert();

		public static AlertResult Show(string text, string caption = null, AlertButtons buttons = AlertButtons.OK,
			AlertLevel level = AlertLevel.Info, AlertDefaultButton defaultButton = AlertDefaultButton.Button1)
		{
			return Show(null, text, caption, buttons, level, defaultButton);
		}

		/// <summary>
		/// Shows the alert over the owner: a window, or a component of one (a menu item's
		/// window, a control's form); none when it is neither.
		/// </summary>
		public static AlertResult Show(object owner, string text, string caption = null, AlertButtons buttons = AlertButtons.OK,
			AlertLevel level = AlertLevel.Info, AlertDefaultButton defaultButton = AlertDefaultButton.Button1)
		{
			System.Diagnostics.Trace.WriteLine("Alert (" + level + "): " + text);
			var window = owner as IWin32Window ?? (owner as ToolStripItem)?.Owner?.FindForm();
			return Implementation.ShowAlert(window, text, caption ?? Application.ProductName, buttons, level, defaultButton);
		}

		/// <summary>
		/// Shows the alert with no owner window; when topMost, it stays above the other programs'
		/// windows (for alerts that come while the user works elsewhere, e.g. from a background download).
		/// </summary>
		public static AlertResult Show(string text, string caption, AlertButtons buttons, AlertLevel level,
			AlertDefaultButton defaultButton, bool topMost)
		{
			if (!topMost)
				return Show(null, text, caption, buttons, level, defaultButton);
			using (var owner = new Form { TopMost = true, ShowInTaskbar = false })
				return Show(owner, text, caption, buttons, level, defaultButton);
		}

		/// <summary>The first and second results that each button set gives.</summary>
		internal static AlertResult FromDialogResult(DialogResult result)
		{
			switch (result)
			{
				case DialogResult.OK:
				case DialogResult.Yes:
					return AlertResult.Button1;
				case DialogResult.No:
					return AlertResult.Button2;
				case DialogResult.Cancel:
					return AlertResult.Cancel;
				default:
					return AlertResult.Button3;
			}
		}
	}

	/// <summary>The plain implementation of alerts: a WinForms message box.</summary>
	public class MessageBoxAlert : IAlert
	{
		public AlertResult ShowAlert(IWin32Window owner, string text, string caption, AlertButtons buttons, AlertLevel level,
			AlertDefaultButton defaultButton)
		{
			var boxButtons = buttons == AlertButtons.OKCancel ? MessageBoxButtons.OKCancel :
				buttons == AlertButtons.YesNo ? MessageBoxButtons.YesNo :
				buttons == AlertButtons.YesNoCancel ? MessageBoxButtons.YesNoCancel : MessageBoxButtons.OK;
			var icon = level == AlertLevel.Warning ? MessageBoxIcon.Warning :
				level == AlertLevel.Error || level == AlertLevel.Critical ? MessageBoxIcon.Error : MessageBoxIcon.Information;
			var result = MessageBox.Show(owner, text, caption, boxButtons, icon, (MessageBoxDefaultButton)((int)defaultButton * 0x100));
			if (buttons == AlertButtons.YesNoCancel && result == DialogResult.Cancel)
				return AlertResult.Button3;
			return Alert.FromDialogResult(result);
		}
	}
}
