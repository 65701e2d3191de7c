/*
 * Shows a read-only property name and an editable value in fixed-position controls, and exposes
 * the edited text through PropertyValue once the dialog closes with OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Asks for one value (the custom page layout's frame names): the property's name above, its
	/// value to edit below (as the VB FrmEditProperty, without its value list).
	/// </summary>
	public class EditPropertyForm : Form
	{
		/// <summary>
		/// ReadOnly, together with TabStop false, keeps the name out of editing and out of the tab
		/// order.
		/// </summary>
		private readonly TextBox TextBoxPropertyName = new TextBox { Location = new Point(171, 10), Size = new Size(332, 22), ReadOnly = true, TabStop = false };
		private readonly TextBox TextBoxPropertyValueText = new TextBox { Location = new Point(171, 42), Size = new Size(332, 22) };
		private readonly Label LabelPropertyName = new Label { Location = new Point(16, 14), Size = new Size(147, 21), Text = "Property Name" };
		private readonly Label LabelPropertyValue = new Label { Location = new Point(16, 46), Size = new Size(147, 21), Text = "Property Value" };
		private readonly Button ButtonOK = new Button { Location = new Point(284, 74), Size = new Size(107, 28), Text = "OK", DialogResult = DialogResult.OK };
		private readonly Button ButtonCancel = new Button { Location = new Point(399, 74), Size = new Size(107, 28), Text = "Cancel", DialogResult = DialogResult.Cancel };

		public EditPropertyForm(string propertyName, string propertyValue)
		{
			Text = "Edit Property";
			ClientSize = new Size(520, 112);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			Controls.AddRange(new Control[] { LabelPropertyName, TextBoxPropertyName, LabelPropertyValue, TextBoxPropertyValueText, ButtonOK, ButtonCancel });
			AcceptButton = ButtonOK;
			CancelButton = ButtonCancel;
			NetLoc.ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource(ResourceUtilities.ICON_RESOURCE_NAME);
			TextBoxPropertyName.Text = propertyName;
			// A null value shows as an empty box, so PropertyValue is never null.
			TextBoxPropertyValueText.Text = propertyValue ?? "";
			// The value box gets the initial focus, ready for typing.
			ActiveControl = TextBoxPropertyValueText;
		}

		/// <summary>The value as entered.</summary>
		public string PropertyValue => TextBoxPropertyValueText.Text;
	}
}
