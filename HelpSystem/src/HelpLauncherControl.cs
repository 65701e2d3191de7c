using System.Drawing;
using System.Windows.Forms;
using NetLoc;

namespace HelpSystem
{
	/// <summary>
	/// A search box for a tool strip (hosted by ToolStripHelpLauncherControl): Enter opens the help
	/// browser on the words typed.
	/// </summary>
	public class HelpLauncherControl : UserControl
	{
		private readonly TextBox uiSearch = new TextBox { Dock = DockStyle.Fill };

		public HelpLauncherControl()
		{
			Size = new Size(150, 21);
			Controls.Add(uiSearch);
			var toolTip = new ToolTip();
			toolTip.SetToolTip(uiSearch, Localizer.Str("Search help"));
			uiSearch.KeyDown += (s, e) =>
			{
				if (e.KeyCode != Keys.Enter)
					return;
				e.SuppressKeyPress = true;
				HelpBrowserForm.ShowHelp(FindForm(), "", uiSearch.Text);
			};
		}
	}

	/// <summary>An entry a window adds to the window menu.</summary>
	public class WindowMenuItem
	{
		public WindowMenuItem(string text, System.EventHandler click)
		{
			Text = text;
			Click = click;
		}

		public string Text { get; }

		public System.EventHandler Click { get; }
	}
}
