using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>Shows what a restore of a job backup did (BackupRestorer writes errors in red into rtbResults).</summary>
	public class RestoreResultsForm : Form
	{
		public readonly RichTextBox rtbResults = new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, BackColor = SystemColors.Window, WordWrap = true };
		public readonly Button btnClose = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right, Width = 90 };
		private readonly Button btnOpenFolder = new Button { Text = "Open Folder", Dock = DockStyle.Left, Width = 110, Visible = false };
		private string miscellaneousFolder;

		/// <summary>The folder the backup's other files were put into (a button opens it).</summary>
		public string miscellaneousDirectory
		{
			get => miscellaneousFolder;
			set { miscellaneousFolder = value; btnOpenFolder.Visible = Directory.Exists(value ?? ""); }
		}

		public RestoreResultsForm()
		{
			Text = "Restore Results";
			ClientSize = new Size(600, 400);
			StartPosition = FormStartPosition.CenterParent;
			var bottom = new Panel { Dock = DockStyle.Bottom, Height = 36, Padding = new Padding(6) };
			bottom.Controls.Add(btnClose);
			bottom.Controls.Add(btnOpenFolder);
			btnOpenFolder.Click += (sender, e) => Process.Start(miscellaneousFolder);
			Controls.Add(rtbResults);
			Controls.Add(bottom);
			AcceptButton = btnClose;
			NetLoc.ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource(ResourceUtilities.ICON_RESOURCE_NAME);
		}

		/// <summary>Shows the results; the program's test mode shows nothing.</summary>
		public DialogResult TestableShowDialog() => UI.TestMode ? DialogResult.OK : this.PAShowDialog();

		/// <summary>The window is made tall enough for the text, within the screen's working area.</summary>
		public void FitText()
		{
			int lines = Math.Max(1, rtbResults.GetLineFromCharIndex(rtbResults.TextLength) + 1);
			int wanted = lines * rtbResults.Font.Height + 80;
			Height = Math.Min(Math.Max(200, wanted), Screen.FromControl(this).WorkingArea.Height);
		}
	}
}
