using System.Windows.Forms;

namespace Paratext.Base
{
	/// <summary>
	/// Base of the library's dialogs.
	/// </summary>
	public class ParatextForm : Form
	{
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
