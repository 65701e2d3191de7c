namespace PublishingAssistant.PAForms
{
	partial class SharingForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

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
			this.tableLayoutPanelSendRecieve = new System.Windows.Forms.TableLayoutPanel();
			this.tableLayoutPanelFilter = new System.Windows.Forms.TableLayoutPanel();
			this.uiFilterComboBox = new System.Windows.Forms.ComboBox();
			this.labelFilter = new System.Windows.Forms.Label();
			this.htmlVirtualListControlSendReceive = new Paratext.Base.HtmlVirtualListControl();
			this.tableLayoutPanelSendReceiveButtons = new System.Windows.Forms.TableLayoutPanel();
			this.buttonPermissions = new System.Windows.Forms.Button();
			this.flowLayoutPanelContinueClose = new System.Windows.Forms.FlowLayoutPanel();
			this.buttonClose = new System.Windows.Forms.Button();
			this.uiContinueButton = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.tableLayoutPanelSendRecieve.SuspendLayout();
			this.tableLayoutPanelFilter.SuspendLayout();
			this.tableLayoutPanelSendReceiveButtons.SuspendLayout();
			this.flowLayoutPanelContinueClose.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanelSendRecieve
			// 
			this.tableLayoutPanelSendRecieve.ColumnCount = 1;
			this.tableLayoutPanelSendRecieve.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelSendRecieve.Controls.Add(this.tableLayoutPanelFilter, 0, 0);
			this.tableLayoutPanelSendRecieve.Controls.Add(this.htmlVirtualListControlSendReceive, 0, 1);
			this.tableLayoutPanelSendRecieve.Controls.Add(this.tableLayoutPanelSendReceiveButtons, 0, 2);
			this.tableLayoutPanelSendRecieve.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelSendRecieve.Location = new System.Drawing.Point(10, 10);
			this.tableLayoutPanelSendRecieve.Name = "tableLayoutPanelSendRecieve";
			this.tableLayoutPanelSendRecieve.RowCount = 3;
			this.tableLayoutPanelSendRecieve.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
			this.tableLayoutPanelSendRecieve.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 90F));
			this.tableLayoutPanelSendRecieve.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10F));
			this.tableLayoutPanelSendRecieve.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelSendRecieve.Size = new System.Drawing.Size(780, 440);
			this.tableLayoutPanelSendRecieve.TabIndex = 0;
			// 
			// tableLayoutPanelFilter
			// 
			this.tableLayoutPanelFilter.ColumnCount = 2;
			this.tableLayoutPanelFilter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFilter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 175F));
			this.tableLayoutPanelFilter.Controls.Add(this.uiFilterComboBox, 1, 0);
			this.tableLayoutPanelFilter.Controls.Add(this.labelFilter, 0, 0);
			this.tableLayoutPanelFilter.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelFilter.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanelFilter.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelFilter.Name = "tableLayoutPanelFilter";
			this.tableLayoutPanelFilter.RowCount = 1;
			this.tableLayoutPanelFilter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFilter.Size = new System.Drawing.Size(780, 35);
			this.tableLayoutPanelFilter.TabIndex = 3;
			// 
			// uiFilterComboBox
			// 
			this.uiFilterComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.uiFilterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.uiFilterComboBox.FormattingEnabled = true;
			this.uiFilterComboBox.Location = new System.Drawing.Point(608, 7);
			this.uiFilterComboBox.Name = "uiFilterComboBox";
			this.uiFilterComboBox.Size = new System.Drawing.Size(169, 21);
			this.uiFilterComboBox.TabIndex = 0;
			this.uiFilterComboBox.SelectedIndexChanged += new System.EventHandler(this.comboBoxFilter_SelectedIndexChanged);
			// 
			// labelFilter
			// 
			this.labelFilter.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.labelFilter.AutoSize = true;
			this.labelFilter.Location = new System.Drawing.Point(565, 11);
			this.labelFilter.Name = "labelFilter";
			this.labelFilter.Size = new System.Drawing.Size(37, 13);
			this.labelFilter.TabIndex = 1;
			this.labelFilter.Text = "Show:";
			// 
			// htmlVirtualListControlSendReceive
			// 
			this.htmlVirtualListControlSendReceive.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.htmlVirtualListControlSendReceive.BackColor = System.Drawing.Color.White;
			this.htmlVirtualListControlSendReceive.FollowHtml = null;
			this.htmlVirtualListControlSendReceive.FooterHtml = "";
			this.htmlVirtualListControlSendReceive.HeaderHtml = "";
			this.htmlVirtualListControlSendReceive.Location = new System.Drawing.Point(2, 37);
			this.htmlVirtualListControlSendReceive.Margin = new System.Windows.Forms.Padding(2);
			this.htmlVirtualListControlSendReceive.Name = "htmlVirtualListControlSendReceive";
			this.htmlVirtualListControlSendReceive.Size = new System.Drawing.Size(776, 360);
			this.htmlVirtualListControlSendReceive.SmallChange = 0;
			this.htmlVirtualListControlSendReceive.TabIndex = 0;
			this.htmlVirtualListControlSendReceive.SelectedIndexChanged += new System.EventHandler<Paratext.Base.SelectedIndexChangedEventArgs>(this.htmlVirtualListControlSendReceive_SelectedIndexChanged);
			this.htmlVirtualListControlSendReceive.RenderItem += new System.EventHandler<Paratext.Base.HtmlVirtualListItemRenderEventArgs>(this.RenderSendReceiveList);
			// 
			// tableLayoutPanelSendReceiveButtons
			// 
			this.tableLayoutPanelSendReceiveButtons.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tableLayoutPanelSendReceiveButtons.ColumnCount = 2;
			this.tableLayoutPanelSendReceiveButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelSendReceiveButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelSendReceiveButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelSendReceiveButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelSendReceiveButtons.Controls.Add(this.buttonPermissions, 0, 0);
			this.tableLayoutPanelSendReceiveButtons.Controls.Add(this.flowLayoutPanelContinueClose, 1, 0);
			this.tableLayoutPanelSendReceiveButtons.Location = new System.Drawing.Point(0, 399);
			this.tableLayoutPanelSendReceiveButtons.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelSendReceiveButtons.Name = "tableLayoutPanelSendReceiveButtons";
			this.tableLayoutPanelSendReceiveButtons.RowCount = 1;
			this.tableLayoutPanelSendReceiveButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelSendReceiveButtons.Size = new System.Drawing.Size(780, 41);
			this.tableLayoutPanelSendReceiveButtons.TabIndex = 1;
			// 
			// buttonPermissions
			// 
			this.buttonPermissions.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.buttonPermissions.Location = new System.Drawing.Point(3, 9);
			this.buttonPermissions.Name = "buttonPermissions";
			this.buttonPermissions.Size = new System.Drawing.Size(189, 23);
			this.buttonPermissions.TabIndex = 4;
			this.buttonPermissions.Text = "Manage Permissions...";
			this.buttonPermissions.UseVisualStyleBackColor = true;
			this.buttonPermissions.Click += new System.EventHandler(this.buttonPermissions_Click);
			// 
			// flowLayoutPanelContinueClose
			// 
			this.flowLayoutPanelContinueClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.flowLayoutPanelContinueClose.AutoSize = true;
			this.flowLayoutPanelContinueClose.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.flowLayoutPanelContinueClose.Controls.Add(this.buttonClose);
			this.flowLayoutPanelContinueClose.Controls.Add(this.uiContinueButton);
			this.flowLayoutPanelContinueClose.Controls.Add(this.label1);
			this.flowLayoutPanelContinueClose.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
			this.flowLayoutPanelContinueClose.Location = new System.Drawing.Point(390, 6);
			this.flowLayoutPanelContinueClose.Margin = new System.Windows.Forms.Padding(0);
			this.flowLayoutPanelContinueClose.Name = "flowLayoutPanelContinueClose";
			this.flowLayoutPanelContinueClose.Size = new System.Drawing.Size(390, 29);
			this.flowLayoutPanelContinueClose.TabIndex = 5;
			// 
			// buttonClose
			// 
			this.buttonClose.Location = new System.Drawing.Point(312, 3);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Size = new System.Drawing.Size(75, 23);
			this.buttonClose.TabIndex = 0;
			this.buttonClose.Text = "Close";
			this.buttonClose.UseVisualStyleBackColor = true;
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// uiContinueButton
			// 
			this.uiContinueButton.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.uiContinueButton.AutoSize = true;
			this.uiContinueButton.Location = new System.Drawing.Point(219, 3);
			this.uiContinueButton.Name = "uiContinueButton";
			this.uiContinueButton.Size = new System.Drawing.Size(87, 23);
			this.uiContinueButton.TabIndex = 0;
			this.uiContinueButton.Text = "Continue";
			this.uiContinueButton.UseVisualStyleBackColor = true;
			this.uiContinueButton.Click += new System.EventHandler(this.uiContinueButton_Click);
			// 
			// label1
			// 
			this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)));
			this.label1.AutoSize = true;
			this.label1.ForeColor = System.Drawing.SystemColors.ButtonShadow;
			this.label1.Location = new System.Drawing.Point(69, 0);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(144, 29);
			this.label1.TabIndex = 3;
			this.label1.Text = "Hold CTRL to Overwrite this job from the cloud repository.";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// SharingForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(800, 450);
			this.Controls.Add(this.tableLayoutPanelSendRecieve);
			this.Name = "SharingForm";
			this.Padding = new System.Windows.Forms.Padding(10, 10, 10, 0);
			this.Text = "Publishing Assistant Send/Receive";
			this.Activated += new System.EventHandler(this.SharingForm_Activated);
			this.Load += new System.EventHandler(this.SharingForm_Load);
			this.tableLayoutPanelSendRecieve.ResumeLayout(false);
			this.tableLayoutPanelFilter.ResumeLayout(false);
			this.tableLayoutPanelFilter.PerformLayout();
			this.tableLayoutPanelSendReceiveButtons.ResumeLayout(false);
			this.tableLayoutPanelSendReceiveButtons.PerformLayout();
			this.flowLayoutPanelContinueClose.ResumeLayout(false);
			this.flowLayoutPanelContinueClose.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelSendRecieve;
		private Paratext.Base.HtmlVirtualListControl htmlVirtualListControlSendReceive;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelSendReceiveButtons;
		private System.Windows.Forms.Button uiContinueButton;
		private System.Windows.Forms.Button buttonPermissions;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelFilter;
		private System.Windows.Forms.ComboBox uiFilterComboBox;
		private System.Windows.Forms.Label labelFilter;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelContinueClose;
		private System.Windows.Forms.Button buttonClose;
		private System.Windows.Forms.Label label1;
	}
}
