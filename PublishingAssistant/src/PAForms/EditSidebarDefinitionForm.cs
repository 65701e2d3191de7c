/*
 * Edits an SBFrameProperties object in place. The constructor reads its bounds, columns, gutter
 * and flags into the controls, and the OK handler writes them back before closing with OK. The
 * object handed in is the one exposed as SbarDef, so the caller's object sees every change. This
 * includes the indent normalization the constructor does, which stays even if the user cancels.
 * Labels and controls sit in a two-column table, with the buttons spanning both columns below
 * them.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Edits the sidebar frame of a custom study-bible layout: width, columns, gutter, balanced
	/// columns and rule above (as the VB FrmEditSidebarDefinition).
	/// </summary>
	public class EditSidebarDefinitionForm : Form
	{
		private readonly TextBox TextBoxFrameWidth = new TextBox { Width = 120 };
		private readonly ComboBox ComboBoxColumns = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 60 };
		private readonly TextBox TextBoxGutter = new TextBox { Width = 120 };
		private readonly ComboBox ComboBoxBalanceColumns = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 80 };
		private readonly ComboBox ComboBoxRuleAbove = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 80 };
		/// <summary>
		/// The SFM box shows the one fixed marker and cannot be edited.
		/// </summary>
		private readonly TextBox TextBoxSfms = new TextBox { Width = 120, Text = "esb", ReadOnly = true };
		private readonly Button OK_Button = new Button { Text = "OK" };
		/// <summary>
		/// OK_Button has no DialogResult: its click handler sets one after saving. Cancel closes
		/// the form directly.
		/// </summary>
		private readonly Button Cancel_Button = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };

		public SBFrameProperties SbarDef { get; }

		public EditSidebarDefinitionForm(SBFrameProperties sbDefinition)
		{
			Text = "Edit Sidebar Definition";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			ComboBoxColumns.Items.AddRange(new object[] { "1", "2" });
			// Index 0 is "True", which the OK handler relies on when turning the selections back
			// into booleans.
			ComboBoxBalanceColumns.Items.AddRange(new object[] { "True", "False" });
			ComboBoxRuleAbove.Items.AddRange(new object[] { "True", "False" });
			var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
			void Row(string label, Control control)
			{
				table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
				table.Controls.Add(control);
			}
			Row("SFMs =", TextBoxSfms);
			Row("Frame Width =", TextBoxFrameWidth);
			Row("Columns =", ComboBoxColumns);
			Row("Gutter =", TextBoxGutter);
			Row("Balance Columns =", ComboBoxBalanceColumns);
			Row("Rule Above =", ComboBoxRuleAbove);
			var buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Fill };
			buttons.Controls.Add(Cancel_Button);
			buttons.Controls.Add(OK_Button);
			table.Controls.Add(buttons);
			// The button panel spans both columns as the last row.
			table.SetColumnSpan(buttons, 2);
			Controls.Add(table);
			AcceptButton = OK_Button;
			CancelButton = Cancel_Button;
			OK_Button.Click += OK_Button_Click;
			NetLoc.ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource(ResourceUtilities.ICON_RESOURCE_NAME);

			SbarDef = sbDefinition;
			// A sidebar with an indent is turned into one of the same width starting at the left edge.
			string width = SbarDef.SbfGeometricBounds[3].AddDefaultUnitIfNecessary(MeasuringUnits.MuPercent);
			string indent = SbarDef.SbfGeometricBounds[1].AddDefaultUnitIfNecessary(MeasuringUnits.MuPercent);
			// A near-zero indent counts as none and leaves the bounds untouched. Otherwise a width
			// of "80 mm" with an indent of "10 mm" becomes "70 mm" starting at "0 %".
			if (!MathUtilities.PrettyDarnClose(UnitUtilities.ConvertStringValueToUnits(indent, MeasuringUnits.MuMillimeters, 100), 0))
			{
				double newWidth = UnitUtilities.ConvertStringValueToUnits(width, MeasuringUnits.MuMillimeters, 100) -
					UnitUtilities.ConvertStringValueToUnits(indent, MeasuringUnits.MuMillimeters, 100);
				SbarDef.SbfGeometricBounds[1] = "0 %";
				// InvariantCulture writes a '.' decimal point regardless of the user's locale.
				SbarDef.SbfGeometricBounds[3] = newWidth.ToString(CultureInfo.InvariantCulture) + " mm";
			}
			TextBoxFrameWidth.Text = SbarDef.SbfGeometricBounds[3];
			ComboBoxColumns.Text = SbarDef.SbfCols.ToString();
			TextBoxGutter.Text = SbarDef.Gutter;
			ComboBoxBalanceColumns.Text = SbarDef.SbfBalanceColumns.ToString();
			ComboBoxRuleAbove.Text = SbarDef.SbfRuleAbove.ToString();
		}

		private void OK_Button_Click(object sender, EventArgs e)
		{
			SbarDef.SbfGeometricBounds[3] = TextBoxFrameWidth.Text;
			// The columns list holds only "1" and "2".
			SbarDef.SbfCols = Convert.ToInt32(ComboBoxColumns.Text);
			SbarDef.Gutter = TextBoxGutter.Text;
			// Since index 0 is "True", any other selection saves false, as does no selection
			// (index -1).
			SbarDef.SbfBalanceColumns = ComboBoxBalanceColumns.SelectedIndex == 0;
			SbarDef.SbfRuleAbove = ComboBoxRuleAbove.SelectedIndex == 0;
			DialogResult = DialogResult.OK;
		}
	}
}
