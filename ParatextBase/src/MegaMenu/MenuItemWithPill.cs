using System.Windows.Forms;

namespace Paratext.Base.MegaMenu
{
	/// <summary>
	/// A menu item that shows a short note (a "pill", e.g. a count) after its text; the mega
	/// menu draws it.
	/// </summary>
	public class MenuItemWithPill : ToolStripMenuItem
	{
		private string pillText;

		public string PillText
		{
			get => pillText;
			set
			{
				pillText = value;
				Invalidate();
			}
		}
	}
}
