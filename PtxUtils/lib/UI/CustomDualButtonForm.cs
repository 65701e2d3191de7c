using System.Windows.Forms;
using PtxUtils.UI.CustomAlert;

namespace PtxUtils.UI
{
	/// <summary>A message with two buttons of the caller's texts.</summary>
	public static class CustomDualButtonForm
	{
		/// <summary>DialogResult.Yes for the first button; No for the second or when the window is closed.</summary>
		public static DialogResult Show(string text, string caption, string button1Text, string button2Text, AlertLevel level)
		{
			using (var form = new AlertForm(text, caption, new[] { button1Text, button2Text }, level, 0))
				return form.ShowDialog(Form.ActiveForm) == DialogResult.OK ? DialogResult.Yes : DialogResult.No;
		}
	}
}
