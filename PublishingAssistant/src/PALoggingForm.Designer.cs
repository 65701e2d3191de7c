namespace PublishingAssistant
{
	partial class PALoggingForm
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.cbWrite = new System.Windows.Forms.CheckBox();
			this.cbCompare = new System.Windows.Forms.CheckBox();
			this.tbWriteName = new System.Windows.Forms.TextBox();
			this.tbCompareName = new System.Windows.Forms.TextBox();
			this.cmdClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// cbWrite
			// 
			this.cbWrite.AutoSize = true;
			this.cbWrite.Location = new System.Drawing.Point(22, 40);
			this.cbWrite.Name = "cbWrite";
			this.cbWrite.Size = new System.Drawing.Size(51, 17);
			this.cbWrite.TabIndex = 0;
			this.cbWrite.Text = "Write";
			this.cbWrite.UseVisualStyleBackColor = true;
			// 
			// cbCompare
			// 
			this.cbCompare.AutoSize = true;
			this.cbCompare.Location = new System.Drawing.Point(20, 71);
			this.cbCompare.Name = "cbCompare";
			this.cbCompare.Size = new System.Drawing.Size(68, 17);
			this.cbCompare.TabIndex = 1;
			this.cbCompare.Text = "Compare";
			this.cbCompare.UseVisualStyleBackColor = true;
			// 
			// tbWriteName
			// 
			this.tbWriteName.Location = new System.Drawing.Point(103, 39);
			this.tbWriteName.Name = "tbWriteName";
			this.tbWriteName.Size = new System.Drawing.Size(366, 20);
			this.tbWriteName.TabIndex = 2;
			// 
			// tbCompareName
			// 
			this.tbCompareName.Location = new System.Drawing.Point(101, 72);
			this.tbCompareName.Name = "tbCompareName";
			this.tbCompareName.Size = new System.Drawing.Size(367, 20);
			this.tbCompareName.TabIndex = 3;
			// 
			// cmdClose
			// 
			this.cmdClose.Location = new System.Drawing.Point(372, 140);
			this.cmdClose.Name = "cmdClose";
			this.cmdClose.Size = new System.Drawing.Size(95, 33);
			this.cmdClose.TabIndex = 4;
			this.cmdClose.Text = "Close";
			this.cmdClose.UseVisualStyleBackColor = true;
			this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
			// 
			// PALoggingForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(513, 215);
			this.Controls.Add(this.cmdClose);
			this.Controls.Add(this.tbCompareName);
			this.Controls.Add(this.tbWriteName);
			this.Controls.Add(this.cbCompare);
			this.Controls.Add(this.cbWrite);
			this.Name = "PALoggingForm";
			this.Text = "PALoggingForm";
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private System.Windows.Forms.Button cmdClose;
		public System.Windows.Forms.CheckBox cbWrite;
		public System.Windows.Forms.CheckBox cbCompare;
		public System.Windows.Forms.TextBox tbWriteName;
		public System.Windows.Forms.TextBox tbCompareName;
	}
}
