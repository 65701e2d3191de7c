using System;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;

namespace Paratext.Base.CommonForms
{
	/// <summary>
	/// Options of the input dialog.
	/// </summary>
	[Flags]
	public enum InputBoxOptions
	{
		None = 0,
	}

	/// <summary>
	/// A dialog that asks the user for one line of text.
	/// </summary>
	public class InputBoxForm : Form, IInputBoxForm
	{
		private readonly Label promptLabel = new Label { AutoSize = true, Dock = DockStyle.Top, Padding = new Padding(6) };
		private readonly TextBox inputField = new TextBox { Dock = DockStyle.Top };
		private readonly Label messageLabel = new Label { AutoSize = true, Dock = DockStyle.Top, ForeColor = Color.Firebrick };
		private Func<string, string> validator;

		public InputBoxForm()
		{
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MinimizeBox = MaximizeBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(360, 110);
			var ok = new Button { Text = Localizer.Str("OK") };
			var cancel = new Button { Text = Localizer.Str("Cancel"), DialogResult = DialogResult.Cancel };
			ok.Click += (s, e) => Accept();
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
			buttons.Controls.Add(cancel);
			buttons.Controls.Add(ok);
			Controls.Add(messageLabel);
			Controls.Add(inputField);
			Controls.Add(promptLabel);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		/// <summary>
		/// Checks the entered text when OK is clicked; a message it returns is shown and keeps
		/// the dialog open, null or empty lets it close.
		/// </summary>
		public Func<string, string> Validator { set => validator = value; }

		public string PromptText { set => promptLabel.Text = value; }

		public string FieldText
		{
			get => inputField.Text;
			set => inputField.Text = value;
		}

		public InputBoxOptions Options { set { } }

		/// <summary>
		/// The project whose language the inputField is typed in.
		/// </summary>
		public ScrText ScrText
		{
			set
			{
				if (value != null)
					inputField.RightToLeft = value.Language.RightToLeft ? RightToLeft.Yes : RightToLeft.No;
			}
		}

		private void Accept()
		{
			string message = validator?.Invoke(inputField.Text);
			if (!string.IsNullOrEmpty(message))
			{
				messageLabel.Text = message;
				return;
			}
			DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Asks for a line of text.
		/// </summary>
		/// <returns>the text entered, or null when the user cancels</returns>
		public static string Show(IWin32Window owner, string prompt)
		{
			using (var form = new InputBoxForm())
			{
				form.Text = Application.ProductName;
				form.PromptText = prompt;
				return form.ShowDialog(owner) == DialogResult.OK ? form.FieldText : null;
			}
		}
	}
}
