/*
 * A dialog that collects the name, type and options for a new styles template for a job; the
 * caller reads the public fields once the form hides. The constructor fills the list with the
 * job's existing stylesheets and registers the form in UI.CreateTemplateHook, which FormClosing
 * clears. Picking a list entry copies it into the name box. Each name edit or change of template
 * type rewrites the name's extension to .isty or .tb. Continue copies the option states and name
 * into fields and hides the form rather than closing it.
 */
using System;
using System.Windows.Forms;
using PtxUtils;
using NetLoc;
using PublishingAssistant.Utilities;
// ReSharper disable LocalizableElement

namespace PublishingAssistant.PAForms
{
	public partial class CreateTemplateForm
	{
		// ReSharper disable MemberCanBePrivate.Global
		public string TemplateName = "";
		/// <summary>
		/// Set only by Browse when the file dialog returns OK; otherwise it stays empty.
		/// </summary>
		public string TemplateSampleImageFileName = "";
		public bool UseCurrentFiles;
		public bool IncludeAllPeripherals;
		private bool isReady;
		/// <summary>
		/// True while SetTemplateNameFileExtension rewrites the name, so the TextChanged raised by
		/// that rewrite returns early instead of recursing.
		/// </summary>
		private bool ignoreChange;
		private readonly Job job;

		private CreateTemplateForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}
		public CreateTemplateForm(Job job) : this()
		{
			Icon = ResourceUtilities.GetIconResource("PA7");
			this.job = job;
			FormUtilities.PopulateStylesheetsControl(ListBoxTemplateFiles, job);
			EnableDisableContinueButton();
			// The form stays registered until CreateTemplateForm_FormClosing sets the hook back to
			// null.
			UI.CreateTemplateHook = this;
		}

		private void CreateTemplateForm_Load(object sender,  EventArgs e)
		{
			// If the wrapped call reports failure, the form is closed during load instead of being
			// shown.
			if (!DebugUtilities.CatchEventExceptions(EnableDisableContinueButton))
				Close();
		}

		private void ListBoxTemplateFiles_SelectedIndexChanged(object sender, EventArgs e)
		{
			DebugUtilities.CatchEventExceptions(
				() =>
				{
					// Setting Text raises TextChanged, which appends the extension for the current
					// template type and rechecks Continue.
					if (ListBoxTemplateFiles.SelectedItem == null)
						TextBoxTemplateName.Text = "";
					else 
						TextBoxTemplateName.Text = ListBoxTemplateFiles.SelectedItem.ToString();
					EnableDisableContinueButton();
				});
		}

		private void Browse_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(
				() =>
				{
					using (var dlg = new OpenFileDialog())
					{
						dlg.CheckFileExists = true;
						dlg.CheckPathExists = true;
						dlg.DefaultExt = "jpg";
						dlg.InitialDirectory = job.ScrText.Directory;
						dlg.Multiselect = false;
						dlg.RestoreDirectory = true;
						dlg.Title = Localizer.Str("Browse Template Sample Image File");
						dlg.Filter = "Image Files(*.bmp;*.jpg;*.gif;*.tif;*.png)|*.bmp;*.jpg;*.gif;*.tif;*.png";
						dlg.FilterIndex = 1;

						if (dlg.PAShowDialog() == DialogResult.OK)
							TemplateSampleImageFileName = dlg.FileName;
					}

					// A cancelled dialog leaves the field unchanged, so the box keeps showing the
					// previous choice.
					TextBoxTemplateSampleImageFile.Text = TemplateSampleImageFileName;
				});
		}

		private void ButtonCancel_Click(object sender, EventArgs e)
		{
			// Hides rather than closes, so the public fields keep their earlier values for the
			// caller.
			DebugUtilities.CatchClickExceptions(Hide);
		}

		private void ButtonContinue_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(
				() =>
				{
					ErrorUtils.LogParameters("TextBoxTemplateName.Text", TextBoxTemplateName.Text,
						"CheckBoxUseCurrent.Checked", CheckBoxUseCurrent.Checked,
						"RadioButtonTemplate.Checked", RadioButtonTemplate.Checked);

					UseCurrentFiles = CheckBoxUseCurrent.Checked;
					IncludeAllPeripherals = uiAllPeripheralsCheckBox.Checked;
					TemplateName = TextBoxTemplateName.Text;
					Hide();
				});
		}

		private void EnableDisableContinueButton()
		{
			var text = TextBoxTemplateName.Text.Trim();
			// For example "  .tb" trims to ".tb" and disables Continue, while "x" enables it.
			ButtonContinue.Enabled = ( (text != "") && !text.StartsWith(".", StringComparison.Ordinal));
		}

		private void TextBoxTemplateName_TextChanged(object sender, EventArgs e)
		{
			DebugUtilities.CatchEventExceptions(
				() =>
				{
					if (ignoreChange)
						return;
					ignoreChange = true;
					SetTemplateNameFileExtension();
					ignoreChange = false;
					EnableDisableContinueButton();
				});
		}

		private void CreateTemplateForm_Shown(object sender, EventArgs e)
		{
			DebugUtilities.CatchEventExceptions(
				() =>
				{
					if (PAGlobal.UiIsRTL)
						WindowUtilities.SetControlsToRTL(this);
					isReady = true;
					PAUtilities.UseVariable(isReady);
				});
		}

		private void RadioButtonTemplate_CheckedChanged(object sender, EventArgs e)
		{
			DebugUtilities.CatchEventExceptions(SetTemplateNameFileExtension);
		}

		private void SetTemplateNameFileExtension()
		{
			if (TextBoxTemplateName.Text == "")
				return;
			var isItShort = TextBoxTemplateName.Text.Length == 1;
			// The last dot marks the extension, so with the simple template selected "my.notes.tb"
			// becomes "my.notes.isty", and "a", having no dot, becomes "a.isty".
			var fileNameExtensionStart = TextBoxTemplateName.Text.LastIndexOf(".", StringComparison.Ordinal);
			if (fileNameExtensionStart == -1)
				fileNameExtensionStart = TextBoxTemplateName.Text.Length;
			TextBoxTemplateName.Text = (RadioButtonTemplate.Checked)
				? TextBoxTemplateName.Text.Substring(0, fileNameExtensionStart) + ".isty"
				: TextBoxTemplateName.Text.Substring(0, fileNameExtensionStart) + ".tb";
			if (isItShort) // by default, file extension is highlighted when a name of length 1 is replaced, and that isn't wanted.
				TextBoxTemplateName.Select(1, 0);
		}

		private void CreateTemplateForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			DebugUtilities.CatchEventExceptions(
				() => { UI.CreateTemplateHook = null; });
		}
	}
}
