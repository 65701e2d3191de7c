/*
 * Shows one category's settings as a single row and writes only its image file name back to the
 * SBCategory it was given. The constructor fills the row from the category, the Load handler
 * rescales it and stretches it to its parent's width, and the event handlers keep the enabled
 * states and the image button in step. Each edit sets Changed so the owner can tell the row was
 * touched. EnableDisableSettings and HandleCatImageButton both work out whether the image button
 * is enabled from the master checkbox and the placement index.
 */
using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms.Controls
{
	public partial class CategoryControl : UserControl
	{
		private readonly SBCategory cat;

		public CategoryControl(SBCategory cat, bool inManualSidebar)
		{
			InitializeComponent();

			if (cat != null)
			{
				this.cat = cat;
				uiCategoryNameTextBox.Text = cat.Name;
				// The list order matters because the selected index is read as the image type's
				// integer value: None, Above Note and Inline come first, then Frame and Page only
				// outside the manual sidebar.
				uiImagePlacementTypeComboBox.Items.Add(Localizer.Str("None"));
				uiImagePlacementTypeComboBox.Items.Add(Localizer.Str("Above Note"));
				uiImagePlacementTypeComboBox.Items.Add(Localizer.Str("Inline"));
				if (!inManualSidebar)
				{
					uiImagePlacementTypeComboBox.Items.Add(Localizer.Str("Frame"));
				}

				if (!inManualSidebar)
				{
					uiImagePlacementTypeComboBox.Items.Add(Localizer.Str("Page"));
				}

				// In the manual sidebar only indices 0 to 2 exist, so a stored type above 2 falls
				// back to None; otherwise the value is capped at 4, the last of the five entries.
				uiImagePlacementTypeComboBox.SelectedIndex = Math.Min(
					(int)(inManualSidebar ? (int)cat.CategoryImageType > 2 ? SBCategoryImageTypes.None : cat.CategoryImageType : cat.CategoryImageType), 4);
				uiCategorySpecificStylesCheckBox.Checked = this.cat.UseCatStyles;
				uiUseCategorySettingsCheckBox.Checked = this.cat.UseCategorySettings;
				EnableDisableSettings();
				HandleCatImageButton();
			}

			// Setting Checked and SelectedIndex above fires the change handlers, which set
			// Changed, so it is cleared last to start the row unedited.
			Changed = false;
		}

		public bool Changed { get; set; }

		private void ctlCategory_Load(object sender, EventArgs e)
		{
			// Layout is rebuilt only above 10% scaling. At a scale of 1.5 the height becomes 32,
			// the text box starts at 27 with width 273, the styles box starts at 306 with width
			// 277, the combo starts at 589 with width 181, and the button starts at 776.
			var scale = FormUtilities.DpiScalingFactor((Control)sender);
			if (scale > 1.1)
			{
				Height = (int)Math.Ceiling(21 * scale);
				var gWidth = (int)Math.Floor(14 * scale);
				uiUseCategorySettingsCheckBox.Size = new Size(gWidth, Height - 1);
				var location = gWidth + 6;
				uiCategoryNameTextBox.Location = new Point(location, 1);
				gWidth = (int)Math.Floor(182 * scale);
				uiCategoryNameTextBox.Size = new Size(gWidth, Height - 1);
				location += gWidth + 6;
				uiCategorySpecificStylesCheckBox.Location = new Point(location, 1);
				gWidth = (int)Math.Floor(185 * scale);
				uiCategorySpecificStylesCheckBox.Size = new Size(gWidth, Height - 1);
				location += gWidth + 6;
				uiImagePlacementTypeComboBox.Location = new Point(location, 0);
				gWidth = (int)Math.Floor(121 * scale);
				uiImagePlacementTypeComboBox.Size = new Size(gWidth, Height);
				location += gWidth + 6;
				uiSelectImageButton.Location = new Point(location, 0);
			}

			var newSize = uiSelectImageButton.Font.SizeInPoints;
			var newFont = new Font("Segoe UI", newSize);
			uiUseCategorySettingsCheckBox.Font = newFont;
			uiCategoryNameTextBox.Font = newFont;
			uiCategorySpecificStylesCheckBox.Font = newFont;
			uiImagePlacementTypeComboBox.Font = newFont;
			uiSelectImageButton.Font = newFont;

			// Parent must already be set when Load fires; the button fills the rest of the
			// parent's width, less 3 pixels.
			Width = Parent.ClientRectangle.Width;
			uiSelectImageButton.Size = new Size(Parent.ClientRectangle.Width - uiSelectImageButton.Left - 3, Height);
		}

		private void ButtonCatImageFile_Click(object sender, EventArgs e)
		{
			using (var dialog = new OpenFileDialog())
			{
				dialog.CheckFileExists = true;
				dialog.AutoUpgradeEnabled = true;
				dialog.CheckPathExists = true;
				// The start folder is read from the General settings under a key built from this
				// control's Name, and defaults to empty.
				dialog.InitialDirectory = PAGlobal.AppSettings.GetSetting("General", Name + ".InitialDirectory", "");
				dialog.Multiselect = false;
				dialog.Title = @"Browse for image file";
				dialog.Filter = @"Image Files (*.bmp;*.gif;*.jpg;*.jpeg;*.jpe;*.png;*.tif;*.tiff;*.tga;*.psd)|*.bmp;*.gif;*.jpg;*.jpeg;*.jpe;*.png;*.tif;*.tiff;*.tga;*.psd|All files (*.*)|*.*";
				if (FormUtilities.PAShowDialog(dialog) != DialogResult.Cancel)
				{
					cat.ImageFileName = dialog.FileName;
					// The button shows only the file name after the last folder separator, and the
					// tooltip holds the full path.
					uiSelectImageButton.Text = dialog.FileName.Substring(dialog.FileName.LastIndexOf(Path.DirectorySeparatorChar) + 1);
					ToolTipControl.SetToolTip(uiSelectImageButton, dialog.FileName);
				}
			}

			// Changed is set here even when the dialog is cancelled.
			Changed = true;
		}

		private void ComboCatType_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Choosing None drops the image, and so does a stored name without a folder separator,
			// meaning only a full path survives a placement change.
			if (uiImagePlacementTypeComboBox.SelectedIndex == 0 || !cat.ImageFileName.Contains(Path.DirectorySeparatorChar.ToString()))
			{
				cat.ImageFileName = "";
			}

			HandleCatImageButton();
			Changed = true;
		}

		private void HandleCatImageButton()
		{
			// Same enabled rule as EnableDisableSettings, repeated so that a placement change
			// alone updates the button.
			uiSelectImageButton.Enabled = uiUseCategorySettingsCheckBox.Checked && uiImagePlacementTypeComboBox.SelectedIndex != 0;
			if (cat.ImageFileName != "")
			{
				if (cat.ImageFileName.Contains(Path.DirectorySeparatorChar.ToString()))
				{
					uiSelectImageButton.Text = cat.ImageFileName.Substring(cat.ImageFileName.LastIndexOf(Path.DirectorySeparatorChar) + 1);
				}
				else
				{
					// A name without a folder separator is shown as it stands.
					uiSelectImageButton.Text = cat.ImageFileName;
				}

				ToolTipControl.SetToolTip(uiSelectImageButton, cat.ImageFileName);
			}
			else
			{
				uiSelectImageButton.Text = Localizer.Str("Click to Select Image");
			}
		}

		private void EnableDisableSettings()
		{
			// The master checkbox gates every other input in the row.
			uiCategoryNameTextBox.Enabled = uiUseCategorySettingsCheckBox.Checked;
			uiCategorySpecificStylesCheckBox.Enabled = uiUseCategorySettingsCheckBox.Checked;
			uiImagePlacementTypeComboBox.Enabled = uiUseCategorySettingsCheckBox.Checked;
			uiSelectImageButton.Enabled = uiUseCategorySettingsCheckBox.Checked && uiImagePlacementTypeComboBox.SelectedIndex != 0;
		}

		private void CheckBoxUseCatSettings_CheckedChanged(object sender, EventArgs e)
		{
			EnableDisableSettings();
			Changed = true;
		}

		private void CheckBoxCatStyles_CheckedChanged(object sender, EventArgs e)
		{
			Changed = true;
		}
	}
}
