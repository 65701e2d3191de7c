using System;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>Shows what a restore of a job backup did (BackupRestorer writes errors in red into rtbResults).</summary>
	public class RestoreResultsForm : Form
	{
		public readonly RichTextBox rtbResults = new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, BackColor = SystemColors.Window, WordWrap = true };

		public RestoreResultsForm()
		{
			Text = "Restore Results";
			ClientSize = new Size(600, 400);
			StartPosition = FormStartPosition.CenterParent;
			var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right, Width = 90 };
			var bottom = new Panel { Dock = DockStyle.Bottom, Height = 36, Padding = new Padding(6) };
			bottom.Controls.Add(ok);
			Controls.Add(rtbResults);
			Controls.Add(bottom);
			AcceptButton = ok;
			NetLoc.ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource(ResourceUtilities.ICON_RESOURCE_NAME);
		}

		/// <summary>The window is made tall enough for the text, within the screen's working area.</summary>
		public void FitText()
		{
			int lines = Math.Max(1, rtbResults.GetLineFromCharIndex(rtbResults.TextLength) + 1);
			int wanted = lines * rtbResults.Font.Height + 80;
			Height = Math.Min(Math.Max(200, wanted), Screen.FromControl(this).WorkingArea.Height);
		}
	}
}
