using System.Windows.Forms;

namespace Paratext.Base
{
	/// <summary>
	/// Base of the library's dialogs.
	/// </summary>
	public class ParatextForm : Form
	{
		/// <summary>
		/// Adds OK and Cancel buttons in a row at the bottom right, as the form's accept and cancel buttons
		/// (called after the other controls are added, so that the row keeps the whole width).
		/// </summary>
		protected void AddOkCancelButtons()
		{
			var ok = new Button { Text = NetLoc.Localizer.Str("OK"), DialogResult = DialogResult.OK };
			var cancel = new Button { Text = NetLoc.Localizer.Str("Cancel"), DialogResult = DialogResult.Cancel };
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			buttons.Controls.Add(cancel);
			buttons.Controls.Add(ok);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}
	}

	/// <summary>
	/// A form that snaps to the edges of the screen and of the program's other windows when it
	/// is moved or resized near them.
	/// </summary>
	public class ParatextSnappingForm : ParatextForm
	{
		private readonly PtxUtils.UI.Winforms.SnappingFormHelper snappingHelper;

		public ParatextSnappingForm()
		{
			snappingHelper = new PtxUtils.UI.Winforms.SnappingFormHelper(this);
		}

		protected override void WndProc(ref Message m)
		{
			snappingHelper.HandleWndProc(ref m);
			base.WndProc(ref m);
		}
	}
}
