using System.Drawing;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms
{
	partial class JobBookPermissionsForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Label labelBook;
		private System.Windows.Forms.Label labelUser1;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelPermissions;
		private System.Windows.Forms.FlowLayoutPanel uiCheckBoxesFlowLayoutPanel;
		private Controls.ScrTextSelectorBox scrTextSelectorBoxOriginal;
		private System.Windows.Forms.Button uiSaveButton;
		private System.Windows.Forms.Button uiCloseButton;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelNames;
		private System.Windows.Forms.FlowLayoutPanel uiButtonsLayoutPanel;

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
			labelBook = new Label();
			labelUser1 = new Label();
			tableLayoutPanelPermissions = new TableLayoutPanel();
			uiCheckBoxesFlowLayoutPanel = new FlowLayoutPanel();
			scrTextSelectorBoxOriginal = new Controls.ScrTextSelectorBox();
			tableLayoutPanelNames = new TableLayoutPanel();
			uiButtonsLayoutPanel = new FlowLayoutPanel();
			uiCloseButton = new Button();
			uiSaveButton = new Button();
			tableLayoutPanelPermissions.SuspendLayout();
			uiCheckBoxesFlowLayoutPanel.SuspendLayout();
			tableLayoutPanelNames.SuspendLayout();
			uiButtonsLayoutPanel.SuspendLayout();
			SuspendLayout();
			// 
			// labelBook
			// 
			labelBook.Anchor = AnchorStyles.Right;
			labelBook.AutoSize = true;
			labelBook.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
			labelBook.Location = new Point(2, 3);
			labelBook.Margin = new Padding(0);
			labelBook.Name = "labelBook";
			labelBook.Size = new Size(36, 13);
			labelBook.TabIndex = 0;
			labelBook.Text = "Book";
			labelBook.TextAlign = ContentAlignment.MiddleRight;
			// 
			// labelUser1
			// 
			labelUser1.Anchor = AnchorStyles.Right;
			labelUser1.AutoSize = true;
			labelUser1.Location = new Point(0, 23);
			labelUser1.Margin = new Padding(0);
			labelUser1.Name = "labelUser1";
			labelUser1.Size = new Size(38, 13);
			labelUser1.TabIndex = 1;
			labelUser1.Text = "User 1";
			labelUser1.TextAlign = ContentAlignment.MiddleRight;
			// 
			// tableLayoutPanelPermissions
			// 
			tableLayoutPanelPermissions.AutoSize = true;
			tableLayoutPanelPermissions.ColumnCount = 2;
			tableLayoutPanelPermissions.ColumnStyles.Add(new ColumnStyle());
			tableLayoutPanelPermissions.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanelPermissions.Controls.Add(uiCheckBoxesFlowLayoutPanel, 1, 0);
			tableLayoutPanelPermissions.Controls.Add(tableLayoutPanelNames, 0, 0);
			tableLayoutPanelPermissions.Controls.Add(uiButtonsLayoutPanel, 1, 1);
			tableLayoutPanelPermissions.Dock = DockStyle.Fill;
			tableLayoutPanelPermissions.Location = new Point(15, 15);
			tableLayoutPanelPermissions.Name = "tableLayoutPanelPermissions";
			tableLayoutPanelPermissions.RowCount = 2;
			tableLayoutPanelPermissions.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanelPermissions.RowStyles.Add(new RowStyle());
			tableLayoutPanelPermissions.Size = new Size(719, 145);
			tableLayoutPanelPermissions.TabIndex = 1;
			// 
			// uiCheckBoxesFlowLayoutPanel
			// 
			uiCheckBoxesFlowLayoutPanel.AutoScroll = true;
			uiCheckBoxesFlowLayoutPanel.AutoScrollMargin = new Size(0, ROW_HEIGHT);
			uiCheckBoxesFlowLayoutPanel.Controls.Add(scrTextSelectorBoxOriginal);
			uiCheckBoxesFlowLayoutPanel.Dock = DockStyle.Top;
			uiCheckBoxesFlowLayoutPanel.Location = new Point(38, 0);
			uiCheckBoxesFlowLayoutPanel.Margin = new Padding(0);
			uiCheckBoxesFlowLayoutPanel.Name = "uiCheckBoxesFlowLayoutPanel";
			uiCheckBoxesFlowLayoutPanel.Size = new Size(681, 39);
			uiCheckBoxesFlowLayoutPanel.TabIndex = 1;
			uiCheckBoxesFlowLayoutPanel.WrapContents = false;
			// 
			// scrTextSelectorBoxOriginal
			// 
			scrTextSelectorBoxOriginal.Location = new Point(0, 0);
			scrTextSelectorBoxOriginal.Margin = new Padding(0);
			scrTextSelectorBoxOriginal.Name = "scrTextSelectorBoxOriginal";
			scrTextSelectorBoxOriginal.Size = new Size(31, 43);
			scrTextSelectorBoxOriginal.TabIndex = 0;
			// 
			// tableLayoutPanelNames
			// 
			tableLayoutPanelNames.AutoSize = true;
			tableLayoutPanelNames.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			tableLayoutPanelNames.ColumnCount = 1;
			tableLayoutPanelNames.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanelNames.Controls.Add(labelBook, 0, 0);
			tableLayoutPanelNames.Controls.Add(labelUser1, 0, 1);
			tableLayoutPanelNames.Dock = DockStyle.Top;
			tableLayoutPanelNames.Location = new Point(0, 0);
			tableLayoutPanelNames.Margin = new Padding(0);
			tableLayoutPanelNames.Name = "tableLayoutPanelNames";
			tableLayoutPanelNames.RowCount = 2;
			tableLayoutPanelNames.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
			tableLayoutPanelNames.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
			tableLayoutPanelNames.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
			tableLayoutPanelNames.Size = new Size(38, 40);
			tableLayoutPanelNames.TabIndex = 4;
			// 
			// uiButtonsLayoutPanel
			// 
			uiButtonsLayoutPanel.AutoSize = true;
			uiButtonsLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			uiButtonsLayoutPanel.Controls.Add(uiCloseButton);
			uiButtonsLayoutPanel.Controls.Add(uiSaveButton);
			uiButtonsLayoutPanel.Dock = DockStyle.Fill;
			uiButtonsLayoutPanel.FlowDirection = FlowDirection.RightToLeft;
			uiButtonsLayoutPanel.Location = new Point(41, 101);
			uiButtonsLayoutPanel.Margin = new Padding(3, 3, 3, 15);
			uiButtonsLayoutPanel.Name = "uiButtonsLayoutPanel";
			uiButtonsLayoutPanel.Size = new Size(675, 29);
			uiButtonsLayoutPanel.TabIndex = 5;
			// 
			// uiCloseButton
			// 
			uiCloseButton.Anchor = AnchorStyles.Left;
			uiCloseButton.DialogResult = DialogResult.Cancel;
			uiCloseButton.Location = new Point(597, 3);
			uiCloseButton.Name = "uiCloseButton";
			uiCloseButton.Size = new Size(75, 23);
			uiCloseButton.TabIndex = 3;
			uiCloseButton.Text = "Close";
			uiCloseButton.UseVisualStyleBackColor = true;
			// 
			// uiSaveButton
			// 
			uiSaveButton.Anchor = AnchorStyles.Right;
			uiSaveButton.DialogResult = DialogResult.OK;
			uiSaveButton.Location = new Point(516, 3);
			uiSaveButton.Name = "uiSaveButton";
			uiSaveButton.Size = new Size(75, 23);
			uiSaveButton.TabIndex = 2;
			uiSaveButton.Text = "Save";
			uiSaveButton.UseVisualStyleBackColor = true;
			uiSaveButton.Click += buttonOk_Click;
			// 
			// JobBookPermissionsForm
			// 
			AcceptButton = uiSaveButton;
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			CancelButton = uiCloseButton;
			ClientSize = new Size(749, 160);
			Controls.Add(tableLayoutPanelPermissions);
			Name = "JobBookPermissionsForm";
			Padding = new Padding(15, 15, 15, 0);
			Text = "Book Permissions";
			Load += JobBookPermissionsForm_Load;
			tableLayoutPanelPermissions.ResumeLayout(false);
			tableLayoutPanelPermissions.PerformLayout();
			uiCheckBoxesFlowLayoutPanel.ResumeLayout(false);
			tableLayoutPanelNames.ResumeLayout(false);
			tableLayoutPanelNames.PerformLayout();
			uiButtonsLayoutPanel.ResumeLayout(false);
			ResumeLayout(false);
			PerformLayout();
		}

		#endregion
	}
}
