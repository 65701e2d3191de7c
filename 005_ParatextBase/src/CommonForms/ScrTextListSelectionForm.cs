using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;

namespace Paratext.Base.CommonForms
{
	/// <summary>Lets the user choose some of the projects offered.</summary>
	public class ScrTextListSelectionForm : ParatextForm
	{
		private readonly CheckedListBox list = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };

		public ScrTextListSelectionForm(string title, IEnumerable<ScrText> scrTexts, List<ScrText> defaultSelection = null)
		{
			Text = string.IsNullOrEmpty(title) ? Localizer.Str("Select Projects") : title;
			ClientSize = new Size(320, 360);
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			foreach (var scrText in scrTexts)
				list.Items.Add(scrText, defaultSelection?.Contains(scrText) == true);
			var ok = new Button { Text = Localizer.Str("OK"), DialogResult = DialogResult.OK };
			var cancel = new Button { Text = Localizer.Str("Cancel"), DialogResult = DialogResult.Cancel };
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			buttons.Controls.Add(cancel);
			buttons.Controls.Add(ok);
			Controls.Add(list);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		/// <summary>The projects checked.</summary>
		public List<ScrText> Selections => list.CheckedItems.Cast<ScrText>().ToList();
	}
}
