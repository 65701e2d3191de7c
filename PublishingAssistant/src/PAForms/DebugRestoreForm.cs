/*
 * Shows the options for restoring a debug backup as check boxes under one OK and one Cancel
 * button, each of which closes the dialog through its DialogResult. The check boxes are internal,
 * so code in the same assembly can read their state once the dialog returns.
 */
using System;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	public class DebugRestoreForm : Form
	{
		#region Windows Form Designer generated code

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Gendarme.Rules.Correctness", "EnsureLocalDisposalRule",
			Justification = "components is managed by Control base class.")]
		private System.ComponentModel.IContainer components;

		internal CheckBox cbOpenOldFonts;

		internal Button btnOk;

		internal Button btnCancel;

		internal CheckBox cbRestorePAIni;

		internal CheckBox cbConvertToCS6;

		internal CheckBox cbShowJobSpecs;

		internal CheckBox uiRestoreJustInTimeDocumentsCheckBox;

		internal CheckBox uiRestoreJustInTimeFilesCheckBox;

		internal CheckBox cbRemoveDocuments;

		internal CheckBox cbOpenID;

		internal CheckBox cbOpenNewFonts;

		internal CheckBox cbShowFileList;

		protected override void Dispose(bool disposing)
		{
			// Only managed components are released here; the base class still has to run on both
			// paths.
			if (disposing)	{
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Layout is suspended while all twelve controls are created and placed, then resumed only
		/// after they have been added to the form.
		/// </summary>
		private void InitializeComponent()
		{
			cbOpenOldFonts = new CheckBox();
			btnOk = new Button();
			btnCancel = new Button();
			cbRestorePAIni = new CheckBox();
			cbConvertToCS6 = new CheckBox();
			cbShowJobSpecs = new CheckBox();
			uiRestoreJustInTimeDocumentsCheckBox = new CheckBox();
			uiRestoreJustInTimeFilesCheckBox = new CheckBox();
			cbRemoveDocuments = new CheckBox();
			cbOpenID = new CheckBox();
			cbOpenNewFonts = new CheckBox();
			cbShowFileList = new CheckBox();
			SuspendLayout();
			cbOpenOldFonts.AutoSize = true;
			cbOpenOldFonts.Location = new System.Drawing.Point(22, 67);
			cbOpenOldFonts.Name = "cbOpenOldFonts";
			cbOpenOldFonts.Size = new System.Drawing.Size(156, 17);
			cbOpenOldFonts.TabIndex = 21;
			cbOpenOldFonts.Text = "Open already installed fonts";
			cbOpenOldFonts.UseVisualStyleBackColor = true;
			btnOk.DialogResult = DialogResult.OK;
			btnOk.Location = new System.Drawing.Point(69, 295);
			btnOk.Name = "btnOk";
			btnOk.Size = new System.Drawing.Size(75, 23);
			btnOk.TabIndex = 20;
			btnOk.Text = "Make it so";
			btnOk.UseVisualStyleBackColor = true;
			btnCancel.DialogResult = DialogResult.Cancel;
			btnCancel.Location = new System.Drawing.Point(188, 295);
			btnCancel.Name = "btnCancel";
			btnCancel.Size = new System.Drawing.Size(104, 23);
			btnCancel.TabIndex = 19;
			btnCancel.Text = "Belay that order";
			btnCancel.UseVisualStyleBackColor = true;
			cbRestorePAIni.AutoSize = true;
			cbRestorePAIni.Location = new System.Drawing.Point(22, 182);
			cbRestorePAIni.Name = "cbRestorePAIni";
			cbRestorePAIni.Size = new System.Drawing.Size(169, 17);
			cbRestorePAIni.TabIndex = 18;
			cbRestorePAIni.Text = "Restore PublishingAssistant.ini";
			cbRestorePAIni.UseVisualStyleBackColor = true;
			cbConvertToCS6.AutoSize = true;
			cbConvertToCS6.Location = new System.Drawing.Point(22, 228);
			cbConvertToCS6.Name = "cbConvertToCS6";
			cbConvertToCS6.Size = new System.Drawing.Size(291, 17);
			cbConvertToCS6.TabIndex = 17;
			cbConvertToCS6.Text = "Convert older documents to ID 2020 (requires InDesign)";
			cbConvertToCS6.UseVisualStyleBackColor = true;
			cbShowJobSpecs.AutoSize = true;
			cbShowJobSpecs.Location = new System.Drawing.Point(22, 159);
			cbShowJobSpecs.Name = "cbShowJobSpecs";
			cbShowJobSpecs.Size = new System.Drawing.Size(122, 17);
			cbShowJobSpecs.TabIndex = 16;
			cbShowJobSpecs.Text = "Show JobSpecs.ini";
			cbShowJobSpecs.UseVisualStyleBackColor = true;
			uiRestoreJustInTimeDocumentsCheckBox.AutoSize = true;
			uiRestoreJustInTimeDocumentsCheckBox.Location = new System.Drawing.Point(22, 90);
			uiRestoreJustInTimeDocumentsCheckBox.Name = "uiRestoreJustInTimeDocumentsCheckBox";
			uiRestoreJustInTimeDocumentsCheckBox.Size = new System.Drawing.Size(159, 17);
			uiRestoreJustInTimeDocumentsCheckBox.TabIndex = 15;
			uiRestoreJustInTimeDocumentsCheckBox.Text = "Restore just-in-time documents";
			uiRestoreJustInTimeDocumentsCheckBox.UseVisualStyleBackColor = true;
			uiRestoreJustInTimeFilesCheckBox.AutoSize = true;
			uiRestoreJustInTimeFilesCheckBox.Location = new System.Drawing.Point(22, 113);
			uiRestoreJustInTimeFilesCheckBox.Name = "uiRestoreJustInTimeFilesCheckBox";
			uiRestoreJustInTimeFilesCheckBox.Size = new System.Drawing.Size(159, 17);
			uiRestoreJustInTimeFilesCheckBox.TabIndex = 15;
			uiRestoreJustInTimeFilesCheckBox.Text = "Restore just-in-time files";
			uiRestoreJustInTimeFilesCheckBox.UseVisualStyleBackColor = true;
			cbRemoveDocuments.AutoSize = true;
			cbRemoveDocuments.Location = new System.Drawing.Point(22, 251);
			cbRemoveDocuments.Name = "cbRemoveDocuments";
			cbRemoveDocuments.Size = new System.Drawing.Size(299, 17);
			cbRemoveDocuments.TabIndex = 14;
			cbRemoveDocuments.Text = "Remove missing documents from book (requires InDesign)";
			cbRemoveDocuments.UseVisualStyleBackColor = true;
			cbOpenID.AutoSize = true;
			cbOpenID.Location = new System.Drawing.Point(22, 205);
			cbOpenID.Name = "cbOpenID";
			cbOpenID.Size = new System.Drawing.Size(125, 17);
			cbOpenID.TabIndex = 13;
			cbOpenID.Text = "Open job in InDesign";
			cbOpenID.UseVisualStyleBackColor = true;
			cbOpenNewFonts.AutoSize = true;
			cbOpenNewFonts.Location = new System.Drawing.Point(22, 44);
			cbOpenNewFonts.Name = "cbOpenNewFonts";
			cbOpenNewFonts.Size = new System.Drawing.Size(131, 17);
			cbOpenNewFonts.TabIndex = 12;
			cbOpenNewFonts.Text = "Open uninstalled fonts";
			cbOpenNewFonts.UseVisualStyleBackColor = true;
			cbShowFileList.AutoSize = true;
			cbShowFileList.Location = new System.Drawing.Point(22, 21);
			cbShowFileList.Name = "cbShowFileList";
			cbShowFileList.Size = new System.Drawing.Size(101, 17);
			cbShowFileList.TabIndex = 11;
			cbShowFileList.Text = "Show list of files";
			cbShowFileList.UseVisualStyleBackColor = true;
			AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			ClientSize = new System.Drawing.Size(342, 338);
            Controls.Add(cbOpenOldFonts);
			Controls.Add(btnOk);
			Controls.Add(btnCancel);
			Controls.Add(cbRestorePAIni);
			Controls.Add(cbConvertToCS6);
			Controls.Add(cbShowJobSpecs);
			Controls.Add(uiRestoreJustInTimeDocumentsCheckBox);
			Controls.Add(uiRestoreJustInTimeFilesCheckBox);
			Controls.Add(cbRemoveDocuments);
			Controls.Add(cbOpenID);
			Controls.Add(cbOpenNewFonts);
			Controls.Add(cbShowFileList);
			Name = "DebugRestoreForm";
			Text = "Restore Debug Backup";
			ResumeLayout(false);
			PerformLayout();
		}

		#endregion

		public DebugRestoreForm()
		{
			InitializeComponent();
			// Localizing after InitializeComponent lets it replace the designer texts of controls
			// that already exist.
			NetLoc.ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource("PA7");
		}
	}
}
