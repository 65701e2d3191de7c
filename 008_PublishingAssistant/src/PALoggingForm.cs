/*
 * Dialog with Write and Compare check boxes, each with a file-name box. These are public fields,
 * so a caller can preset them, show the form modally, and read the choices back after Close.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;

namespace PublishingAssistant
{
	public class PALoggingForm : Form
	{
		private System.ComponentModel.IContainer components;
		private Button cmdClose;
		public CheckBox cbWrite;
		public CheckBox cbCompare;
		public TextBox tbWriteName;
		public TextBox tbCompareName;

		public PALoggingForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}

		private void cmdClose_Click(object sender, EventArgs e)
		{
			Close();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			cbWrite = new CheckBox();
			cbCompare = new CheckBox();
			tbWriteName = new TextBox();
			tbCompareName = new TextBox();
			cmdClose = new Button();
			SuspendLayout();
			// 
			// cbWrite
			// 
			cbWrite.AutoSize = true;
			cbWrite.Location = new Point(22, 40);
			cbWrite.Name = "cbWrite";
			cbWrite.Size = new Size(51, 17);
			cbWrite.TabIndex = 0;
			cbWrite.Text = "Write";
			cbWrite.UseVisualStyleBackColor = true;
			// 
			// cbCompare
			// 
			cbCompare.AutoSize = true;
			cbCompare.Location = new Point(20, 71);
			cbCompare.Name = "cbCompare";
			cbCompare.Size = new Size(68, 17);
			cbCompare.TabIndex = 1;
			cbCompare.Text = "Compare";
			cbCompare.UseVisualStyleBackColor = true;
			// 
			// tbWriteName
			// 
			tbWriteName.Location = new Point(103, 39);
			tbWriteName.Name = "tbWriteName";
			tbWriteName.Size = new Size(366, 20);
			tbWriteName.TabIndex = 2;
			// 
			// tbCompareName
			// 
			tbCompareName.Location = new Point(101, 72);
			tbCompareName.Name = "tbCompareName";
			tbCompareName.Size = new Size(367, 20);
			tbCompareName.TabIndex = 3;
			// 
			// cmdClose
			// 
			cmdClose.Location = new Point(372, 140);
			cmdClose.Name = "cmdClose";
			cmdClose.Size = new Size(95, 33);
			cmdClose.TabIndex = 4;
			cmdClose.Text = "Close";
			cmdClose.UseVisualStyleBackColor = true;
			cmdClose.Click += new EventHandler(cmdClose_Click);
			// 
			// PALoggingForm
			// 
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			ClientSize = new Size(513, 215);
			Controls.Add(cmdClose);
			Controls.Add(tbCompareName);
			Controls.Add(tbWriteName);
			Controls.Add(cbCompare);
			Controls.Add(cbWrite);
			Name = "PALoggingForm";
			Text = "PALoggingForm";
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
