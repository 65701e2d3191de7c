using System;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
	/// <summary>
	/// A group box whose caption is a check box: the controls inside are enabled only while it is
	/// checked.
	/// </summary>
	public class CheckedGroupBox : GroupBox
	{
		private readonly CheckBox checkBox = new CheckBox { AutoSize = true, Location = new System.Drawing.Point(8, 0) };

		public event EventHandler<EventArgs> CheckedChanged;

		public CheckedGroupBox()
		{
			Controls.Add(checkBox);
			checkBox.CheckedChanged += (sender, e) =>
			{
				EnableContents();
				CheckedChanged?.Invoke(this, e);
			};
			EnableContents();
		}

		public bool Checked
		{
			get => checkBox.Checked;
			set => checkBox.Checked = value;
		}

		public override string Text
		{
			get => checkBox?.Text ?? base.Text;
			set
			{
				if (checkBox != null)
					checkBox.Text = value;
				else
					base.Text = value;
			}
		}

		/// <summary>The tip shows on the caption's check box.</summary>
		public void SetToolTip(ToolTip toolTip, string text) => toolTip.SetToolTip(checkBox, text);

		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded(e);
			if (e.Control != checkBox)
				e.Control.Enabled = Checked;
		}

		private void EnableContents()
		{
			foreach (Control control in Controls)
				if (control != checkBox)
					control.Enabled = Checked;
		}
	}
}
