namespace PublishingAssistant.PAForms
{
    partial class DebugRestoreForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        internal System.Windows.Forms.CheckBox cbOpenOldFonts;
        internal System.Windows.Forms.Button btnOk;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.CheckBox cbRestorePAIni;
        internal System.Windows.Forms.CheckBox cbConvertToCS6;
        internal System.Windows.Forms.CheckBox cbShowJobSpecs;
        internal System.Windows.Forms.CheckBox cbRestoreJustInTimeBackups;
        internal System.Windows.Forms.CheckBox cbRemoveDocuments;
        internal System.Windows.Forms.CheckBox cbOpenID;
        internal System.Windows.Forms.CheckBox cbOpenNewFonts;
        internal System.Windows.Forms.CheckBox cbShowFileList;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.cbOpenOldFonts = new System.Windows.Forms.CheckBox();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.cbRestorePAIni = new System.Windows.Forms.CheckBox();
            this.cbConvertToCS6 = new System.Windows.Forms.CheckBox();
            this.cbShowJobSpecs = new System.Windows.Forms.CheckBox();
            this.cbRestoreJustInTimeBackups = new System.Windows.Forms.CheckBox();
            this.cbRemoveDocuments = new System.Windows.Forms.CheckBox();
            this.cbOpenID = new System.Windows.Forms.CheckBox();
            this.cbOpenNewFonts = new System.Windows.Forms.CheckBox();
            this.cbShowFileList = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // cbOpenOldFonts
            // 
            this.cbOpenOldFonts.AutoSize = true;
            this.cbOpenOldFonts.Location = new System.Drawing.Point(22, 67);
            this.cbOpenOldFonts.Name = "cbOpenOldFonts";
            this.cbOpenOldFonts.Size = new System.Drawing.Size(156, 17);
            this.cbOpenOldFonts.TabIndex = 21;
            this.cbOpenOldFonts.Text = "Open already installed fonts";
            this.cbOpenOldFonts.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOk.Location = new System.Drawing.Point(69, 249);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 20;
            this.btnOk.Text = "Make it so";
            this.btnOk.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(188, 249);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(104, 23);
            this.btnCancel.TabIndex = 19;
            this.btnCancel.Text = "Belay that order";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // cbRestorePAIni
            // 
            this.cbRestorePAIni.AutoSize = true;
            this.cbRestorePAIni.Location = new System.Drawing.Point(22, 136);
            this.cbRestorePAIni.Name = "cbRestorePAIni";
            this.cbRestorePAIni.Size = new System.Drawing.Size(169, 17);
            this.cbRestorePAIni.TabIndex = 18;
            this.cbRestorePAIni.Text = "Restore PublishingAssistant.ini";
            this.cbRestorePAIni.UseVisualStyleBackColor = true;
            // 
            // cbConvertToCS6
            // 
            this.cbConvertToCS6.AutoSize = true;
            this.cbConvertToCS6.Location = new System.Drawing.Point(22, 182);
            this.cbConvertToCS6.Name = "cbConvertToCS6";
            this.cbConvertToCS6.Size = new System.Drawing.Size(291, 17);
            this.cbConvertToCS6.TabIndex = 17;
            this.cbConvertToCS6.Text = "Convert older documents to ID 2020 (requires InDesign)";
            this.cbConvertToCS6.UseVisualStyleBackColor = true;
            // 
            // cbShowJobSpecs
            // 
            this.cbShowJobSpecs.AutoSize = true;
            this.cbShowJobSpecs.Location = new System.Drawing.Point(22, 113);
            this.cbShowJobSpecs.Name = "cbShowJobSpecs";
            this.cbShowJobSpecs.Size = new System.Drawing.Size(122, 17);
            this.cbShowJobSpecs.TabIndex = 16;
            this.cbShowJobSpecs.Text = "Show JobSpecs5.ini";
            this.cbShowJobSpecs.UseVisualStyleBackColor = true;
            // 
            // cbRestoreJustInTimeBackups
            // 
            this.cbRestoreJustInTimeBackups.AutoSize = true;
            this.cbRestoreJustInTimeBackups.Location = new System.Drawing.Point(22, 90);
            this.cbRestoreJustInTimeBackups.Name = "cbRestoreJustInTimeBackups";
            this.cbRestoreJustInTimeBackups.Size = new System.Drawing.Size(159, 17);
            this.cbRestoreJustInTimeBackups.TabIndex = 15;
            this.cbRestoreJustInTimeBackups.Text = "Restore just-in-time backups";
            this.cbRestoreJustInTimeBackups.UseVisualStyleBackColor = true;
            // 
            // cbRemoveDocuments
            // 
            this.cbRemoveDocuments.AutoSize = true;
            this.cbRemoveDocuments.Location = new System.Drawing.Point(22, 205);
            this.cbRemoveDocuments.Name = "cbRemoveDocuments";
            this.cbRemoveDocuments.Size = new System.Drawing.Size(299, 17);
            this.cbRemoveDocuments.TabIndex = 14;
            this.cbRemoveDocuments.Text = "Remove missing documents from book (requires InDesign)";
            this.cbRemoveDocuments.UseVisualStyleBackColor = true;
            // 
            // cbOpenID
            // 
            this.cbOpenID.AutoSize = true;
            this.cbOpenID.Location = new System.Drawing.Point(22, 159);
            this.cbOpenID.Name = "cbOpenID";
            this.cbOpenID.Size = new System.Drawing.Size(125, 17);
            this.cbOpenID.TabIndex = 13;
            this.cbOpenID.Text = "Open job in InDesign";
            this.cbOpenID.UseVisualStyleBackColor = true;
            // 
            // cbOpenNewFonts
            // 
            this.cbOpenNewFonts.AutoSize = true;
            this.cbOpenNewFonts.Location = new System.Drawing.Point(22, 44);
            this.cbOpenNewFonts.Name = "cbOpenNewFonts";
            this.cbOpenNewFonts.Size = new System.Drawing.Size(131, 17);
            this.cbOpenNewFonts.TabIndex = 12;
            this.cbOpenNewFonts.Text = "Open uninstalled fonts";
            this.cbOpenNewFonts.UseVisualStyleBackColor = true;
            // 
            // cbShowFileList
            // 
            this.cbShowFileList.AutoSize = true;
            this.cbShowFileList.Location = new System.Drawing.Point(22, 21);
            this.cbShowFileList.Name = "cbShowFileList";
            this.cbShowFileList.Size = new System.Drawing.Size(101, 17);
            this.cbShowFileList.TabIndex = 11;
            this.cbShowFileList.Text = "Show list of files";
            this.cbShowFileList.UseVisualStyleBackColor = true;
            // 
            // DebugRestoreForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(342, 292);
            this.Controls.Add(this.cbOpenOldFonts);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.cbRestorePAIni);
            this.Controls.Add(this.cbConvertToCS6);
            this.Controls.Add(this.cbShowJobSpecs);
            this.Controls.Add(this.cbRestoreJustInTimeBackups);
            this.Controls.Add(this.cbRemoveDocuments);
            this.Controls.Add(this.cbOpenID);
            this.Controls.Add(this.cbOpenNewFonts);
            this.Controls.Add(this.cbShowFileList);
            this.Name = "DebugRestoreForm";
            this.Text = "Restore Debug Backup";
            this.TopMost = true;
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
