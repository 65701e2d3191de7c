/*
 * Lets the user change the e-mail address of their registration. The box starts with the current
 * address, and OK checks the text before handing it to
 * ParatextUtilities.UpdateRegistrationEmailIfChanged. Cancel closes through its own DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data.Users;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>Changes the e-mail address of the user's registration (Help menu, Update E-mail Address).</summary>
	public class UpdateEmailForm : Form
	{
		private readonly TextBox uiEmailTextBox = new TextBox { Location = new Point(12, 32), Size = new Size(360, 22) };

		public UpdateEmailForm()
		{
			Text = "Update E-mail Address";
			ClientSize = new Size(384, 100);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			var label = new Label { Location = new Point(12, 10), AutoSize = true, Text = "E-mail address:" };
			var ok = new Button { Location = new Point(216, 64), Size = new Size(75, 26), Text = "OK" };
			var cancel = new Button { Location = new Point(297, 64), Size = new Size(75, 26), Text = "Cancel", DialogResult = DialogResult.Cancel };
			ok.Click += (s, e) =>
			{
				string email = uiEmailTextBox.Text.Trim();
				// An empty address passes, and so does any text with an "@" in it: "a@" passes,
				// "abc" is refused.
				if (email.Length > 0 && !email.Contains("@"))
				{
					UI.TestableMessageBox("Please enter a valid e-mail address.", Localizer.Str("Please enter a valid e-mail address."),
						Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
					// The OK button has no DialogResult of its own, so returning here keeps the
					// dialog open for another try.
					return;
				}
				ParatextUtilities.UpdateRegistrationEmailIfChanged(email);
				// Setting DialogResult on a modal form closes it.
				DialogResult = DialogResult.OK;
			};
			Controls.AddRange(new Control[] { label, uiEmailTextBox, ok, cancel });
			AcceptButton = ok;
			CancelButton = cancel;
			ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource(ResourceUtilities.ICON_RESOURCE_NAME);
			// With no default user, or no address, the box starts empty.
			uiEmailTextBox.Text = RegistrationInfo.DefaultUser?.EmailAddress ?? "";
		}
	}
}
