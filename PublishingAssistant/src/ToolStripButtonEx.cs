using System;
using System.Windows.Forms;

namespace PublishingAssistant
	{
	/// <summary>
	/// Create a custom button to workaround the problem of ToolStripButton losing focus
	/// </summary>
	public class ToolStripButtonEx : ToolStripButton
		{
		/// <summary>
		/// Override this event to immediately put the focus the the button's Parent ToolStrip
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseHover(EventArgs e)
			{
			// Focus moves to the parent strip before the base hover handling runs. When there is
			// no parent, nothing is focused.
			this.Parent?.Focus();

			base.OnMouseHover(e);
			}

		/// <summary>
		/// Debugging aid
		/// </summary>
		/// <returns></returns>
		public override string ToString()
			{
			return Name;
			}
		}
	}
