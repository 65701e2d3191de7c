using NetLoc;

using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
	/// <summary>
	/// A button whose properties are set to avoid button-specific behaviors in Paratext.
	/// </summary>
	/// <remarks>This class strips focus cues off Buttons in PA's view of Paratext.</remarks>
	public class NoFocusCuesButton : Button
	{
		/// <summary>
		/// Always hides focus cues.
		/// </summary>
		protected override bool ShowFocusCues
		{
			get
			{
				// Focus rectangles are never drawn on this button, whether focus comes from the
				// keyboard or the mouse.
				return false;
			}
		}

		public NoFocusCuesButton() { }
	}
}
