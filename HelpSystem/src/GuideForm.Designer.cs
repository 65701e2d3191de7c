namespace HelpSystem
{
	partial class GuideForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private quavitra.HtmlEditorAdaptorWithoutWsPreWrap uiHtmlEditor;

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
			this.uiHtmlEditor = new quavitra.HtmlEditorAdaptorWithoutWsPreWrap();
			this.SuspendLayout();
			// 
			// uiHtmlEditor
			// 
			this.uiHtmlEditor.DefaultComposeSettings.BackColor = System.Drawing.Color.White;
			this.uiHtmlEditor.DefaultComposeSettings.DefaultFont = new System.Drawing.Font("Arial", 10F);
			this.uiHtmlEditor.DefaultComposeSettings.Enabled = false;
			this.uiHtmlEditor.DefaultComposeSettings.ForeColor = System.Drawing.Color.Black;
			this.uiHtmlEditor.DefaultPreamble = quavitra.EncodingType.UTF8;
			this.uiHtmlEditor.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiHtmlEditor.DocumentEncoding = quavitra.EncodingType.WindowsCurrent;
			this.uiHtmlEditor.IsActivationEnabled = false;
			this.uiHtmlEditor.Location = new System.Drawing.Point(0, 0);
			this.uiHtmlEditor.Margin = new System.Windows.Forms.Padding(2);
			this.uiHtmlEditor.Name = "uiHtmlEditor";
			this.uiHtmlEditor.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Left;
			this.uiHtmlEditor.SelectionBackColor = System.Drawing.Color.Empty;
			this.uiHtmlEditor.SelectionBullets = false;
			this.uiHtmlEditor.SelectionFont = null;
			this.uiHtmlEditor.SelectionForeColor = System.Drawing.Color.Empty;
			this.uiHtmlEditor.SelectionNumbering = false;
			this.uiHtmlEditor.Size = new System.Drawing.Size(264, 277);
			this.uiHtmlEditor.TabIndex = 0;
			this.uiHtmlEditor.Text = "#Replace at runtime (do not localize)";
			this.uiHtmlEditor.BeforeNavigate += new quavitra.BeforeNavigateEventHandler(this.uiHtmlEditor_BeforeNavigate);
			// 
			// GuideForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(264, 277);
			this.Controls.Add(this.uiHtmlEditor);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.Margin = new System.Windows.Forms.Padding(2);
			this.Name = "GuideForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "Guide";
			this.Shown += new System.EventHandler(this.GuideForm_Shown);
			this.ResumeLayout(false);
		}

		#endregion
	}
}
