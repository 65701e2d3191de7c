using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// A question with Yes/No (and Cancel) buttons and a "do not tell me again" box. ShowWarning
	/// remembers a job's answer to a warning whose box was ticked (JobSettings.WarningResponses2)
	/// and gives it back without asking again.
	/// </summary>
	public class WarningForm : Form
	{
		/// <summary>The warnings whose answer can be remembered.</summary>
		public enum WarningKey
		{
			ArabicScript2024,
			BodyFrameStyleColumnWidth,
			BodyFrameStyleFirstBaseLine,
			MigrateNonIDDocuments,
			NotPAApproved,
			OverwriteTemplateBundleFiles,
			TablesInDiglots
		}

		private readonly Label headingLabel = new Label { Dock = DockStyle.Top, AutoSize = false, Height = 24 };
		private readonly TextBox messageBox = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical };
		private readonly CheckBox doNotTellAgainCheckBox = new CheckBox { Dock = DockStyle.Bottom, AutoSize = false, Height = 24 };
		private readonly FlowLayoutPanel buttonPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
		private string englishText = "";

		public DialogResult UserResponse { get; private set; } = DialogResult.Cancel;
		public bool DoNotTellAgain => doNotTellAgainCheckBox.Checked;

		public WarningForm()
		{
			StartPosition = FormStartPosition.CenterScreen;
			ClientSize = new System.Drawing.Size(460, 220);
			Padding = new Padding(8);
			MinimizeBox = false;
			MaximizeBox = false;
			ShowInTaskbar = false;
			Controls.Add(messageBox);
			Controls.Add(headingLabel);
			Controls.Add(doNotTellAgainCheckBox);
			Controls.Add(buttonPanel);
			SetButtons(MessageBoxButtons.YesNo);
		}

		/// <summary>
		/// Sets the texts. The heading stands above the message; an empty "do not tell" text hides
		/// that box; withCancel adds a Cancel button to Yes and No.
		/// </summary>
		public void SetStrings(string englishText, string localizedText, string heading, bool withCancel, string doNotTellAgainText, string title = "")
		{
			this.englishText = englishText;
			messageBox.Text = localizedText;
			headingLabel.Text = heading;
			headingLabel.Visible = !string.IsNullOrEmpty(heading);
			doNotTellAgainCheckBox.Text = doNotTellAgainText;
			doNotTellAgainCheckBox.Visible = !string.IsNullOrEmpty(doNotTellAgainText);
			Text = string.IsNullOrEmpty(title) ? Localizer.Str("Publishing Assistant") : title;
			SetButtons(withCancel ? MessageBoxButtons.YesNoCancel : MessageBoxButtons.YesNo);
		}

		/// <summary>Shows the form, or in the program's test mode takes the scripted answers.</summary>
		public DialogResult TestableShowDialog()
		{
			if (UI.TestMode)
			{
				UI.TestableWarningShowDialog(englishText, out var response, out var doNotTellAgain);
				UserResponse = response;
				doNotTellAgainCheckBox.Checked = doNotTellAgain;
				return response;
			}
			return this.PAShowDialog();
		}

		/// <summary>
		/// Asks the question unless the job remembers an answer to this warning; a ticked "do not
		/// tell me again" box makes the job remember the answer.
		/// </summary>
		public static DialogResult ShowWarning(string englishText, string localizedText, string caption, MessageBoxButtons buttons,
			Job job = null, WarningKey warningKey = WarningKey.NotPAApproved)
		{
			var settings = job?.JobSettings;
			if (settings?.WarningResponses2 != null && settings.WarningResponses2.TryGetValue(warningKey.ToString(), out var remembered)
				&& System.Enum.TryParse(remembered, out DialogResult rememberedResult))
				return rememberedResult;

			using (var form = new WarningForm())
			{
				form.SetStrings(englishText, localizedText, "", false, job == null ? "" : Localizer.Str("Do not tell me again"), caption);
				form.SetButtons(buttons);
				var result = form.TestableShowDialog();
				if (form.DoNotTellAgain && settings?.WarningResponses2 != null && result != DialogResult.Cancel)
				{
					settings.WarningResponses2[warningKey.ToString()] = result.ToString();
					settings.Save();
				}
				return result;
			}
		}

		private void SetButtons(MessageBoxButtons buttons)
		{
			buttonPanel.Controls.Clear();
			switch (buttons)
			{
				case MessageBoxButtons.OK: AddButtons(DialogResult.OK); break;
				case MessageBoxButtons.OKCancel: AddButtons(DialogResult.Cancel, DialogResult.OK); break;
				case MessageBoxButtons.YesNoCancel: AddButtons(DialogResult.Cancel, DialogResult.No, DialogResult.Yes); break;
				default: AddButtons(DialogResult.No, DialogResult.Yes); break;
			}
		}

		private void AddButtons(params DialogResult[] results)
		{
			foreach (var result in results)
			{
				var button = new Button { Text = Localizer.Str(result.ToString()), DialogResult = result };
				button.Click += (sender, e) => { UserResponse = result; Close(); };
				buttonPanel.Controls.Add(button);
			}
		}
	}
}
