using System;
using System.Windows.Forms;

namespace PublishingAssistant
	{
	/// <summary>
	/// Create a custom toolstrip to workaround the focus bug
	/// </summary>
	/// <see href="http://stackoverflow.com/q/10933986"/>
	public class ToolStripEx : ToolStrip
		{
		protected override void WndProc(ref Message m)
			{
			// The result is changed only after base processing has set it; all other messages pass
			// through unchanged.
			base.WndProc(ref m);

			// Suppress hittest - Windows needs to think the mouse button was released outside the window
			if (m.Msg == 0x21 && m.Result == (IntPtr)0x2)
				{
				m.Result = (IntPtr)0x1;
				}
			}

		/// <summary>
		/// Debugging aid
		/// </summary>
		/// <returns></returns>
		public override string ToString()
			{
			return this.Name;
			}
		}
	}
