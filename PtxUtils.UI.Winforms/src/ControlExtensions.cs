using System.Windows.Forms;

namespace PtxUtils.UI.Winforms
{
	public static class ControlExtensions
	{
		/// <summary>
		/// The modifier keys (Shift, Ctrl, Alt) held down now, on Windows and on Mono alike.
		/// </summary>
		public static Keys PortableModifierKeys => Control.ModifierKeys;
	}
}
