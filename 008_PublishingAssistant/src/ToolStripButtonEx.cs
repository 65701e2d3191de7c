using System;
using System.Windows.Forms;

namespace PublishingAssistant
{
	/// <summary>A tool strip button that does not show the focus highlight</summary>
	public class ToolStripButtonEx : ToolStripButton
	{
		/// <summary>
		/// Removes the focus highlight
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseHover(EventArgs e)
		{
			// Moving focus to the parent strip keeps this button from drawing the focus highlight.
			Parent?.Focus();
			base.OnMouseHover(e);
		}

		/// <summary>Returns the name of the button</summary>
		public override string ToString()
		{
			return Name;
		}
	}
}
