using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Dialog for entering a chapter and verse to go to
	/// </summary>
	public class ChapterVerseForm : Form
	{
		#region Fields

		private IContainer components;
		internal Button ButtonCancel;
		internal Button ButtonGoTo;
		public TextBox TextBoxVerse;
		public TextBox TextBoxChapter;
		internal Label LabelVerse;
		internal Label LabelChapter;

		#endregion

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="ChapterVerseForm"/> class.
		/// </summary>
		public ChapterVerseForm()
		{
			InitializeComponent();
			// This must follow InitializeComponent, because the form has no child controls or
			// designer text until that call creates them.
			NetLoc.ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource("PA7");
		}

		#endregion

		#region Event handlers

		/// <summary>
		/// Handles the KeyPress event of the TextBoxChapter control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
		private void TextBoxChapter_KeyPress(object sender, KeyPressEventArgs e)
		{
			// Catch exceptions and handle results
			DebugUtilities.CatchEventExceptions(() => {

				// Check for a barred character
				if ((e.KeyChar == ' ') || (e.KeyChar == '.') || (e.KeyChar == ':'))
				{
					// Absorb the character, and move to the next field
					e.Handled = true;
					// Marking the key handled keeps the separator out of the chapter box. Moving
					// focus lets input like "3:16" or "3 16" be typed straight through, with the
					// verse digits landing in the verse box.
					TextBoxVerse.Focus();
				}
			});
		}

		#endregion

		#region Designer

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

		/// <summary>
		/// Required method for Designer support.
		/// </summary>
		private void InitializeComponent()
		{
			ButtonCancel = new Button();
			ButtonGoTo = new Button();
			TextBoxVerse = new TextBox();
			TextBoxChapter = new TextBox();
			LabelVerse = new Label();
			LabelChapter = new Label();
			this.SuspendLayout();
			//
			// ButtonCancel
			//
			ButtonCancel.DialogResult = DialogResult.Cancel;
			ButtonCancel.Location = new Point(173, 41);
			ButtonCancel.Name = "ButtonCancel";
			ButtonCancel.Size = new Size(94, 23);
			ButtonCancel.TabIndex = 10;
			ButtonCancel.Text = "&Cancel";
			//
			// ButtonGoTo
			//
			ButtonGoTo.DialogResult = DialogResult.OK;
			ButtonGoTo.Location = new Point(173, 12);
			ButtonGoTo.Name = "ButtonGoTo";
			ButtonGoTo.Size = new Size(94, 23);
			ButtonGoTo.TabIndex = 9;
			ButtonGoTo.Text = "&Go To";
			//
			// TextBoxVerse
			//
			TextBoxVerse.Location = new Point(89, 32);
			TextBoxVerse.Name = "TextBoxVerse";
			TextBoxVerse.Size = new Size(66, 20);
			TextBoxVerse.TabIndex = 7;
			//
			// TextBoxChapter
			//
			TextBoxChapter.Location = new Point(11, 32);
			TextBoxChapter.Name = "TextBoxChapter";
			TextBoxChapter.Size = new Size(70, 20);
			TextBoxChapter.TabIndex = 6;
			TextBoxChapter.KeyPress += new KeyPressEventHandler(TextBoxChapter_KeyPress);
			//
			// LabelVerse
			//
			LabelVerse.Location = new Point(89, 12);
			LabelVerse.Name = "LabelVerse";
			LabelVerse.Size = new Size(64, 23);
			LabelVerse.TabIndex = 8;
			LabelVerse.Text = "&Verse";
			LabelVerse.TextAlign = ContentAlignment.MiddleLeft;
			//
			// LabelChapter
			//
			LabelChapter.Location = new Point(11, 12);
			LabelChapter.Name = "LabelChapter";
			LabelChapter.Size = new Size(68, 23);
			LabelChapter.TabIndex = 5;
			LabelChapter.Text = "&Chapter";
			LabelChapter.TextAlign = ContentAlignment.MiddleLeft;
			//
			// ChapterVerseForm
			//
			AcceptButton = ButtonGoTo;
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			CancelButton = ButtonCancel;
			ClientSize = new Size(279, 76);
			this.Controls.Add(ButtonCancel);
			this.Controls.Add(ButtonGoTo);
			this.Controls.Add(TextBoxVerse);
			this.Controls.Add(TextBoxChapter);
			this.Controls.Add(LabelVerse);
			this.Controls.Add(LabelChapter);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			this.Name = "ChapterVerseForm";
			SizeGripStyle = SizeGripStyle.Hide;
			StartPosition = FormStartPosition.CenterParent;
			this.Text = "Go To Chapter / Verse";
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
