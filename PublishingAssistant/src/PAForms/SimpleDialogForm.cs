using System;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// The plain layout of the dialogs written from their callers: rows of a label and a control
	/// above an OK (or other accepting) button and a Cancel button. OK closes the dialog unless
	/// Accept returns false.
	/// </summary>
	public class SimpleDialogForm : Form
	{
		protected readonly TableLayoutPanel Rows = new TableLayoutPanel
		{
			Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true, Padding = new Padding(8)
		};
		protected readonly Button OkButton = new Button { Text = "OK", AutoSize = true };
		protected readonly Button CloseButton = new Button { Text = "Cancel", AutoSize = true, DialogResult = DialogResult.Cancel };
		protected readonly FlowLayoutPanel Buttons = new FlowLayoutPanel
		{
			Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Padding = new Padding(6)
		};

		protected SimpleDialogForm(string title, Size clientSize)
		{
			Text = title;
			ClientSize = clientSize;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = false;
			ShowInTaskbar = false;
			Rows.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
			Rows.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
			Buttons.Controls.Add(CloseButton);
			Buttons.Controls.Add(OkButton);
			Controls.Add(Rows);
			Controls.Add(Buttons);
			AcceptButton = OkButton;
			CancelButton = CloseButton;
			OkButton.Click += (sender, e) => DebugUtilities.CatchClickExceptions(() =>
			{
				if (!Accept())
					return;
				DialogResult = DialogResult.OK;
				Close();
			});
			Icon = ResourceUtilities.GetIconResource(ResourceUtilities.ICON_RESOURCE_NAME);
		}

		/// <summary>Adds a row: the label (none when null) and the control, which fills the row (a null label lets it take both columns).</summary>
		protected T AddRow<T>(string label, T control) where T : Control
		{
			control.Dock = DockStyle.Fill;
			if (label == null)
			{
				Rows.Controls.Add(control);
				Rows.SetColumnSpan(control, 2);
			}
			else
			{
				Rows.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left | AnchorStyles.Top, Margin = new Padding(3, 6, 3, 3) });
				Rows.Controls.Add(control);
			}
			return control;
		}

		/// <summary>What OK does before the dialog closes; false keeps it open.</summary>
		protected virtual bool Accept() => true;

		/// <summary>Tells the user a value is not right (and keeps the dialog open).</summary>
		protected bool Refuse(string englishMessage, string localizedMessage)
		{
			UI.TestableMessageBox(englishMessage, localizedMessage, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			return false;
		}

		protected override void OnLoad(EventArgs e)
		{
			ParatextLocalizer.Ctrl(this);
			if (PAGlobal.UiIsRTL)
				WindowUtilities.SetControlsToRTL(this);
			base.OnLoad(e);
		}
	}
}
