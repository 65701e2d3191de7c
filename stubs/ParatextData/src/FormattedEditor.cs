// Replacement of outside code: the control that shows formatted (HTML) text, written from its caller in this
// repo (011 JobSpecificationsForm: the template summary tab, which only places and sizes it).
using System.Windows.Forms;

namespace Paratext.FormattedEditor
{
	/// <summary>A read-only view of formatted text.</summary>
	public class HtmlDisplayControl : Control
	{
	}
}
