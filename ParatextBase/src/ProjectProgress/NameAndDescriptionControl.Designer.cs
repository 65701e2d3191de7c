namespace Paratext.Base.ProjectProgress {
	partial class NameAndDescriptionControl {
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			this.lblName = new System.Windows.Forms.Label();
			this.txtName = new System.Windows.Forms.TextBox();
			this.cmbLanguage = new System.Windows.Forms.ComboBox();
			this.lblDescription = new System.Windows.Forms.Label();
			this.txtDescription = new System.Windows.Forms.TextBox();
			this.btnMarkdownHelp = new System.Windows.Forms.Button();
			this.lblPreview = new System.Windows.Forms.LinkLabel();
			this.tblBasicLayout = new System.Windows.Forms.TableLayoutPanel();
			this.previewTimer = new System.Windows.Forms.Timer(this.components);
			this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
			this.theme = new Paratext.Base.Themes.ThemeExtender();
			this.tblBasicLayout.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.theme)).BeginInit();
			this.SuspendLayout();
			// 
			// lblName
			// 
			this.lblName.AutoSize = true;
			this.lblName.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblName.Location = new System.Drawing.Point(0, 0);
			this.lblName.Margin = new System.Windows.Forms.Padding(0);
			this.lblName.Name = "lblName";
			this.lblName.Size = new System.Drawing.Size(60, 27);
			this.lblName.TabIndex = 0;
			this.lblName.Text = "Name";
			this.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.theme.SetThemeForeColor(this.lblName, "text_normal");
			// 
			// txtName
			// 
			this.txtName.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(252)))), ((int)(((byte)(252)))), ((int)(((byte)(252)))));
			this.txtName.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtName.Location = new System.Drawing.Point(73, 3);
			this.txtName.MaxLength = 60;
			this.txtName.Name = "txtName";
			this.txtName.Size = new System.Drawing.Size(162, 20);
			this.txtName.TabIndex = 2;
			this.theme.SetThemeBackColor(this.txtName, "background_window");
			this.theme.SetThemeForeColor(this.txtName, "text_normal");
			this.txtName.TextChanged += new System.EventHandler(this.txtName_TextChanged);
			this.txtName.Validating += new System.ComponentModel.CancelEventHandler(this.txtName_Validating);
			// 
			// cmbLanguage
			// 
			this.tblBasicLayout.SetColumnSpan(this.cmbLanguage, 2);
			this.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbLanguage.FormattingEnabled = true;
			this.cmbLanguage.Location = new System.Drawing.Point(241, 3);
			this.cmbLanguage.Name = "cmbLanguage";
			this.cmbLanguage.Size = new System.Drawing.Size(121, 21);
			this.cmbLanguage.TabIndex = 3;
			this.theme.SetThemeForeColor(this.cmbLanguage, "text_normal");
			this.cmbLanguage.SelectedIndexChanged += new System.EventHandler(this.cmbLanguage_SelectedIndexChanged);
			// 
			// lblDescription
			// 
			this.lblDescription.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lblDescription.AutoSize = true;
			this.lblDescription.Location = new System.Drawing.Point(0, 32);
			this.lblDescription.Margin = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.lblDescription.Name = "lblDescription";
			this.lblDescription.Size = new System.Drawing.Size(60, 13);
			this.lblDescription.TabIndex = 4;
			this.lblDescription.Text = "Description";
			this.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.theme.SetThemeForeColor(this.lblDescription, "text_normal");
			// 
			// txtDescription
			// 
			this.txtDescription.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(252)))), ((int)(((byte)(252)))), ((int)(((byte)(252)))));
			this.tblBasicLayout.SetColumnSpan(this.txtDescription, 3);
			this.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtDescription.HideSelection = false;
			this.txtDescription.Location = new System.Drawing.Point(73, 30);
			this.txtDescription.Multiline = true;
			this.txtDescription.Name = "txtDescription";
			this.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.txtDescription.Size = new System.Drawing.Size(289, 122);
			this.txtDescription.TabIndex = 5;
			this.theme.SetThemeBackColor(this.txtDescription, "background_window");
			this.theme.SetThemeForeColor(this.txtDescription, "text_normal");
			this.txtDescription.TextChanged += new System.EventHandler(this.txtDescription_TextChanged);
			// 
			// btnMarkdownHelp
			// 
			this.btnMarkdownHelp.AutoSize = true;
			this.btnMarkdownHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.btnMarkdownHelp.FlatAppearance.BorderSize = 0;
			this.btnMarkdownHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnMarkdownHelp.Location = new System.Drawing.Point(345, 157);
			this.btnMarkdownHelp.Margin = new System.Windows.Forms.Padding(2);
			this.btnMarkdownHelp.Name = "btnMarkdownHelp";
			this.btnMarkdownHelp.Size = new System.Drawing.Size(17, 18);
			this.btnMarkdownHelp.TabIndex = 13;
			this.theme.SetThemeForeColor(this.btnMarkdownHelp, "text_normal");
			this.theme.SetThemeImage(this.btnMarkdownHelp, "help");
			this.btnMarkdownHelp.UseVisualStyleBackColor = false;
			this.btnMarkdownHelp.Click += new System.EventHandler(this.btnHelpMarkdown_Click);
			// 
			// lblPreview
			// 
			this.lblPreview.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.lblPreview.AutoSize = true;
			this.lblPreview.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
			this.lblPreview.Location = new System.Drawing.Point(296, 159);
			this.lblPreview.Margin = new System.Windows.Forms.Padding(2);
			this.lblPreview.Name = "lblPreview";
			this.lblPreview.Size = new System.Drawing.Size(45, 13);
			this.lblPreview.TabIndex = 12;
			this.lblPreview.TabStop = true;
			this.lblPreview.Text = "Preview";
			this.theme.SetThemeForeColor(this.lblPreview, "text_normal");
			this.lblPreview.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lblPreview_LinkClicked);
			// 
			// tblBasicLayout
			// 
			this.tblBasicLayout.ColumnCount = 5;
			this.tblBasicLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tblBasicLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.tblBasicLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tblBasicLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tblBasicLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			this.tblBasicLayout.Controls.Add(this.lblName, 0, 0);
			this.tblBasicLayout.Controls.Add(this.txtName, 2, 0);
			this.tblBasicLayout.Controls.Add(this.cmbLanguage, 3, 0);
			this.tblBasicLayout.Controls.Add(this.lblDescription, 0, 1);
			this.tblBasicLayout.Controls.Add(this.txtDescription, 2, 1);
			this.tblBasicLayout.Controls.Add(this.btnMarkdownHelp, 4, 2);
			this.tblBasicLayout.Controls.Add(this.lblPreview, 3, 2);
			this.tblBasicLayout.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tblBasicLayout.Location = new System.Drawing.Point(0, 0);
			this.tblBasicLayout.Name = "tblBasicLayout";
			this.tblBasicLayout.RowCount = 3;
			this.tblBasicLayout.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tblBasicLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tblBasicLayout.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tblBasicLayout.Size = new System.Drawing.Size(365, 177);
			this.tblBasicLayout.TabIndex = 1;
			this.theme.SetThemeForeColor(this.tblBasicLayout, "text_normal");
			// 
			// previewTimer
			// 
			this.previewTimer.Interval = 500;
			this.previewTimer.Tick += new System.EventHandler(this.previewTimer_Tick);
			// 
			// errorProvider
			// 
			this.errorProvider.ContainerControl = this;
			// 
			// NameAndDescriptionControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tblBasicLayout);
			this.Margin = new System.Windows.Forms.Padding(2);
			this.Name = "NameAndDescriptionControl";
			this.Size = new System.Drawing.Size(365, 177);
			this.tblBasicLayout.ResumeLayout(false);
			this.tblBasicLayout.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.theme)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.Label lblName;
		private System.Windows.Forms.TextBox txtName;
		private System.Windows.Forms.ComboBox cmbLanguage;
		private System.Windows.Forms.TableLayoutPanel tblBasicLayout;
		private System.Windows.Forms.Label lblDescription;
		private System.Windows.Forms.TextBox txtDescription;
		private System.Windows.Forms.Button btnMarkdownHelp;
		private System.Windows.Forms.LinkLabel lblPreview;
		private System.Windows.Forms.Timer previewTimer;
		private System.Windows.Forms.ErrorProvider errorProvider;
		private Paratext.Base.Themes.ThemeExtender theme;
	}
}
