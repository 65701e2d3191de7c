namespace Paratext.Base.CommonForms
{
	partial class BookChooserForm
	{
		private System.ComponentModel.IContainer components;
		private Paratext.Base.Help.HelpBoxControlProxy helpBoxControl;
		private Paratext.Base.Filters.BookChooserControl bookChooserCtrl;
		private System.Windows.Forms.ToolTip toolTip;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
		private ParatextTabControl tabControl1;
		private System.Windows.Forms.TabPage tabBooks;
		private System.Windows.Forms.TabPage tabPriorities;
		private PrioritySelectionControl pscPriorities;
		private System.Windows.Forms.Button btnPriorities;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.Button cmdOK;
		private Paratext.Base.Themes.ThemeExtender themeExtender1;

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BookChooserForm));
			this.cmdCancel = new System.Windows.Forms.Button();
			this.cmdOK = new System.Windows.Forms.Button();
			this.toolTip = new System.Windows.Forms.ToolTip(this.components);
			this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
			this.helpBoxControl = new Paratext.Base.Help.HelpBoxControlProxy();
			this.tabControl1 = new ParatextTabControl();
			this.tabBooks = new System.Windows.Forms.TabPage();
			this.bookChooserCtrl = new Paratext.Base.Filters.BookChooserControl();
			this.tabPriorities = new System.Windows.Forms.TabPage();
			this.pscPriorities = new PrioritySelectionControl();
			this.btnPriorities = new System.Windows.Forms.Button();
			this.themeExtender1 = new Paratext.Base.Themes.ThemeExtender();
			this.tableLayoutPanel2.SuspendLayout();
			this.tabControl1.SuspendLayout();
			this.tabBooks.SuspendLayout();
			this.tabPriorities.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.themeExtender1)).BeginInit();
			this.SuspendLayout();
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(616, 445);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(90, 23);
			this.cmdCancel.TabIndex = 18;
			this.cmdCancel.Text = "Cancel";
			this.themeExtender1.SetThemeForeColor(this.cmdCancel, "text_normal");
			this.cmdCancel.UseVisualStyleBackColor = false;
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.cmdOK.Location = new System.Drawing.Point(519, 445);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(91, 23);
			this.cmdOK.TabIndex = 17;
			this.cmdOK.Text = "OK";
			this.themeExtender1.SetThemeForeColor(this.cmdOK, "text_normal");
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// toolTip
			// 
			this.toolTip.AutoPopDelay = 15000;
			this.toolTip.InitialDelay = 500;
			this.toolTip.ReshowDelay = 100;
			// 
			// tableLayoutPanel2
			// 
			this.tableLayoutPanel2.ColumnCount = 3;
			this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel2.Controls.Add(this.cmdCancel, 2, 2);
			this.tableLayoutPanel2.Controls.Add(this.helpBoxControl, 0, 1);
			this.tableLayoutPanel2.Controls.Add(this.cmdOK, 1, 2);
			this.tableLayoutPanel2.Controls.Add(this.tabControl1, 0, 0);
			this.tableLayoutPanel2.Controls.Add(this.btnPriorities, 0, 2);
			this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanel2.Name = "tableLayoutPanel2";
			this.tableLayoutPanel2.RowCount = 3;
			this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanel2.Size = new System.Drawing.Size(709, 471);
			this.tableLayoutPanel2.TabIndex = 26;
			this.themeExtender1.SetThemeForeColor(this.tableLayoutPanel2, "text_normal");
			// 
			// helpBoxControl
			// 
			this.helpBoxControl.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.helpBoxControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.tableLayoutPanel2.SetColumnSpan(this.helpBoxControl, 3);
			this.helpBoxControl.Text = resources.GetString("helpBoxControl.HelpText");
			this.helpBoxControl.Hidden = false;
			this.helpBoxControl.Location = new System.Drawing.Point(2, 364);
			this.helpBoxControl.Margin = new System.Windows.Forms.Padding(2);
			this.helpBoxControl.Name = "helpBoxControl";
			this.helpBoxControl.Size = new System.Drawing.Size(705, 76);
			this.helpBoxControl.TabIndex = 25;
			// 
			// tabControl1
			// 
			this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
				| System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.tableLayoutPanel2.SetColumnSpan(this.tabControl1, 3);
			this.tabControl1.Controls.Add(this.tabBooks);
			this.tabControl1.Controls.Add(this.tabPriorities);
			this.tabControl1.Location = new System.Drawing.Point(3, 3);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(703, 356);
			this.tabControl1.TabIndex = 26;
			this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
			// 
			// tabBooks
			// 
			this.tabBooks.Controls.Add(this.bookChooserCtrl);
			this.tabBooks.Location = new System.Drawing.Point(4, 22);
			this.tabBooks.Name = "tabBooks";
			this.tabBooks.Padding = new System.Windows.Forms.Padding(3);
			this.tabBooks.Size = new System.Drawing.Size(695, 330);
			this.tabBooks.TabIndex = 0;
			this.tabBooks.Text = "Books";
			this.themeExtender1.SetThemeForeColor(this.tabBooks, "text_normal");
			this.tabBooks.UseVisualStyleBackColor = true;
			// 
			// bookChooserCtrl
			// 
			this.bookChooserCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.bookChooserCtrl.Location = new System.Drawing.Point(3, 3);
			this.bookChooserCtrl.Margin = new System.Windows.Forms.Padding(4);
			this.bookChooserCtrl.Name = "bookChooserCtrl";
			this.bookChooserCtrl.Size = new System.Drawing.Size(689, 324);
			this.bookChooserCtrl.TabIndex = 26;
			this.bookChooserCtrl.BooksChanged += new System.EventHandler<System.EventArgs>(this.bookChooserCtrl_BooksChanged);
			// 
			// tabPriorities
			// 
			this.tabPriorities.Controls.Add(this.pscPriorities);
			this.tabPriorities.Location = new System.Drawing.Point(4, 22);
			this.tabPriorities.Name = "tabPriorities";
			this.tabPriorities.Padding = new System.Windows.Forms.Padding(3);
			this.tabPriorities.Size = new System.Drawing.Size(695, 330);
			this.tabPriorities.TabIndex = 1;
			this.tabPriorities.Text = "Priority";
			this.themeExtender1.SetThemeForeColor(this.tabPriorities, "text_normal");
			this.tabPriorities.UseVisualStyleBackColor = true;
			// 
			// pscPriorities
			// 
			this.pscPriorities.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pscPriorities.Location = new System.Drawing.Point(3, 3);
			this.pscPriorities.Margin = new System.Windows.Forms.Padding(2);
			this.pscPriorities.Name = "pscPriorities";
			this.pscPriorities.Size = new System.Drawing.Size(689, 324);
			this.pscPriorities.TabIndex = 0;
			this.pscPriorities.PrioritiesChanged += new System.EventHandler(this.pscPriorities_PrioritiesChanged);
			// 
			// btnPriorities
			// 
			this.btnPriorities.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.btnPriorities.Location = new System.Drawing.Point(3, 445);
			this.btnPriorities.Name = "btnPriorities";
			this.btnPriorities.Size = new System.Drawing.Size(139, 23);
			this.btnPriorities.TabIndex = 27;
			this.btnPriorities.Text = "Define priorities";
			this.themeExtender1.SetThemeForeColor(this.btnPriorities, "text_normal");
			this.btnPriorities.UseVisualStyleBackColor = true;
			this.btnPriorities.Visible = false;
			this.btnPriorities.Click += new System.EventHandler(this.btnPriorities_Click);
			// 
			// BookChooserForm
			// 
			this.AcceptButton = this.cmdOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.AutoSize = true;
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(709, 471);
			this.Controls.Add(this.tableLayoutPanel2);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Margin = new System.Windows.Forms.Padding(2);
			this.MinimumSize = new System.Drawing.Size(313, 380);
			this.Name = "BookChooserForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "#Replace at runtime (do not localize)";
			this.tableLayoutPanel2.ResumeLayout(false);
			this.tabControl1.ResumeLayout(false);
			this.tabBooks.ResumeLayout(false);
			this.tabPriorities.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.themeExtender1)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
