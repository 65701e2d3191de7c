using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace HelpSystem
{
	[ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.ToolStrip |
		ToolStripItemDesignerAvailability.MenuStrip |
		ToolStripItemDesignerAvailability.StatusStrip)]
	public class ToolStripHelpLauncherControl : ToolStripControlHost
    {
      	public ToolStripHelpLauncherControl() : base(new HelpLauncherControl())
        {
        }

        public HelpLauncherControl HelpLauncher
        {
            get
            {
                return Control as HelpLauncherControl;
            }
        }
	}
}
