namespace HelpSystem
{
	partial class GuideStepControl
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Label uiLabel;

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

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.uiLabel = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// uiLabel
			// 
			this.uiLabel.AutoSize = true;
			this.uiLabel.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.uiLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.uiLabel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.uiLabel.ForeColor = System.Drawing.Color.White;
			this.uiLabel.Location = new System.Drawing.Point(0, 0);
			this.uiLabel.Name = "uiLabel";
			this.uiLabel.Size = new System.Drawing.Size(19, 20);
			this.uiLabel.TabIndex = 0;
			this.uiLabel.Text = "1";
			// 
			// GuideStepControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.AutoSize = true;
			this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.Controls.Add(this.uiLabel);
			this.Name = "GuideStepControl";
			this.Size = new System.Drawing.Size(19, 20);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
