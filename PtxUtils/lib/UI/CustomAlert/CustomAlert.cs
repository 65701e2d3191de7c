using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace PtxUtils.UI.CustomAlert
{
	/// <summary>
	/// Alerts shown in the program's own window (localized buttons, right-to-left when the user
	/// interface language is, copyable text) instead of the system message box.
	/// </summary>
	public class CustomAlert : IAlert
	{
		public AlertResult ShowAlert(IWin32Window owner, string text, string caption, AlertButtons buttons, AlertLevel level,
			AlertDefaultButton defaultButton)
		{
			string[] names = buttons == AlertButtons.OKCancel ? new[] { "OK", "Cancel" } :
				buttons == AlertButtons.YesNo ? new[] { "Yes", "No" } :
				buttons == AlertButtons.YesNoCancel ? new[] { "Yes", "No", "Cancel" } : new[] { "OK" };
			using (var form = new AlertForm(text, caption, names.Select(n => NetLoc.Localizer.Str(n)).ToArray(), level, (int)defaultButton))
				return (AlertResult)(int)(owner == null ? form.ShowDialog() : form.ShowDialog(owner));
		}
	}

	/// <summary>
	/// The program's own message window: the level's icon, the text (copyable) and a row of
	/// buttons of the given texts; the n-th button (from 1) closes it with DialogResult n, the
	/// last one also with Escape. Right to left when the user interface language is.
	/// </summary>
	internal class AlertForm : Form
	{
		public AlertForm(string text, string caption, string[] buttonTexts, AlertLevel level, int defaultButton)
		{
			Text = caption;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MinimizeBox = MaximizeBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			Padding = new Padding(12);
			if (NetLoc.Localizer.RightToLeft)
			{
				RightToLeft = RightToLeft.Yes;
				RightToLeftLayout = true;
			}
			var icon = level == AlertLevel.Warning ? SystemIcons.Warning :
				level == AlertLevel.Error || level == AlertLevel.Critical ? SystemIcons.Error : SystemIcons.Information;
			var layout = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Dock = DockStyle.Fill };
			layout.Controls.Add(new PictureBox { Image = icon.ToBitmap(), Size = new Size(40, 40), SizeMode = PictureBoxSizeMode.CenterImage }, 0, 0);
			layout.Controls.Add(new TextBox
			{
				Text = text, ReadOnly = true, Multiline = true, BorderStyle = BorderStyle.None, BackColor = BackColor,
				Width = 380, Height = 20 * System.Math.Max(2, System.Math.Min(20, (text ?? "").Length / 50 + (text ?? "").Split('\n').Length)),
				TabStop = false
			}, 1, 0);
			var buttonPanel = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Fill };
			layout.Controls.Add(buttonPanel, 0, 1);
			layout.SetColumnSpan(buttonPanel, 2);
			Controls.Add(layout);

			for (int i = buttonTexts.Length - 1; i >= 0; i--)
			{
				var button = new Button { Text = buttonTexts[i], DialogResult = (DialogResult)(i + 1), AutoSize = true };
				buttonPanel.Controls.Add(button);
				if (i == defaultButton)
					AcceptButton = button;
				if (i == buttonTexts.Length - 1)
					CancelButton = button;
			}
		}
	}
}
