/*
 * Dialog that edits a ScrText in a ScriptureEditorControl, starting at a verse or a given
 * selection. The constructors only store their arguments; the text is loaded in the Shown handler,
 * after a write lock has been checked. In auto-save mode the editor saves by itself and the dialog
 * offers only Close. Otherwise OK saves changes, if any, before closing.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Paratext.Base.Themes;
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using NetLoc;
using PtxUtils.UI;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	public class EditScrTextForm : ParatextForm
	{
		private readonly ScrText scrText;
		private readonly VerseRef verseRef;
		private readonly ScriptureSelection selection;
		private readonly bool autoSave;
		private readonly bool byChapter;

		private IContainer components;
		private ScriptureEditorControl scriptureEditor;
		private TableLayoutPanel tableLayoutPanel2;
		public Button cmdCancel;
		public Button cmdOK;
		private ThemeExtender theme;

		/// <summary>
		/// Shared setup for both public constructors: builds the controls and localizes them.
		/// </summary>
		private EditScrTextForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}

		public EditScrTextForm(ScrText scrText, VerseRef verseRef, bool byChapter, bool autoSave)
			: this()
		{
			DialogRestorer.Register(this);
			this.scrText = scrText;
			this.verseRef = verseRef;
			this.byChapter = byChapter;
			this.autoSave = autoSave;
			selection = null;
		}

		public EditScrTextForm(ScrText scrText, ScriptureSelection selection, bool byChapter, bool autoSave)
			: this()
		{
			DialogRestorer.Register(this);
			this.scrText = scrText;
			this.selection = selection;
			this.byChapter = byChapter;
			this.autoSave = autoSave;
			verseRef = selection.VerseRef;
		}

		private void EditScrTextForm_Shown(object sender, EventArgs e)
		{
			// OK stays disabled for texts that are not editable or are study Bible additions.
			cmdOK.Enabled = scrText.Settings.Editable && !scrText.Settings.IsStudyBibleAdditions;
			// The lock is taken only to test that the text can be edited, then released at once.
			// When not byChapter, 0 is passed in place of a chapter number. If no lock is
			// obtained, the dialog cancels and closes before anything loads.
			WriteLock writeLock = scrText.ObtainLock(verseRef.BookNum, (byChapter ? verseRef.ChapterNum : 0), null, false);
			if (writeLock == null)
			{
				DialogResult = DialogResult.Cancel;
				Close();
				return;
			}
			writeLock.Release();
			Text = String.Format(Localizer.Str("Edit: {0} {1}"), scrText.Name, VerseRefX.ToLocalizedString(verseRef));

			// Find the regular text view.
			var textView = ScriptureViewSource.Instance.GetViewByName("Unformatted");

			scriptureEditor.LoadText(scrText, scrText, scrText, textView, verseRef, byChapter);
			// With auto-save the editor saves changes itself, so Cancel is hidden and OK is
			// relabeled Close.
			if (autoSave)
			{
				scriptureEditor.AutoSaveChanges = true;
				cmdCancel.Visible = false;
				cmdOK.Text = Localizer.Str("Close");
			}
			scriptureEditor.Reference = verseRef;
			// Only the selection constructor sets a selection; the other leaves the editor at
			// verseRef.
			if (selection != null)
				scriptureEditor.Selection = selection;
			scriptureEditor.Focus();
		}

		private void cmdOK_Click(object sender, EventArgs e)
		{
			// Saves only when the editor reports changes; DialogResult is OK either way.
			if (scriptureEditor.Modified)
				scriptureEditor.Save();
			DialogResult = DialogResult.OK;
		}

		private void EditScrTextForm_FormClosed(object sender, FormClosedEventArgs e)
		{
			scriptureEditor.Dispose();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
				components.Dispose();
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(EditScrTextForm));
			tableLayoutPanel2 = new TableLayoutPanel();
			cmdCancel = new Button();
			cmdOK = new Button();
			scriptureEditor = new ScriptureEditorControl();
			theme = new ThemeExtender();
			tableLayoutPanel2.SuspendLayout();
			((ISupportInitialize)theme).BeginInit();
			SuspendLayout();
			// 
			// tableLayoutPanel2
			// 
			tableLayoutPanel2.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			tableLayoutPanel2.ColumnCount = 3;
			tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle());
			tableLayoutPanel2.ColumnStyles.Add(new ColumnStyle());
			tableLayoutPanel2.Controls.Add(cmdCancel, 2, 0);
			tableLayoutPanel2.Controls.Add(cmdOK, 1, 0);
			tableLayoutPanel2.Location = new Point(10, 328);
			tableLayoutPanel2.Margin = new Padding(2);
			tableLayoutPanel2.Name = "tableLayoutPanel2";
			tableLayoutPanel2.RowCount = 1;
			tableLayoutPanel2.RowStyles.Add(new RowStyle());
			tableLayoutPanel2.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
			tableLayoutPanel2.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
			tableLayoutPanel2.Size = new Size(411, 27);
			tableLayoutPanel2.TabIndex = 1;
			theme.SetThemeForeColor(tableLayoutPanel2, "text_normal");
			// 
			// cmdCancel
			// 
			cmdCancel.AutoSize = true;
			cmdCancel.BackColor = SystemColors.Control;
			cmdCancel.Cursor = Cursors.Default;
			cmdCancel.DialogResult = DialogResult.Cancel;
			cmdCancel.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			cmdCancel.ForeColor = SystemColors.ControlText;
			cmdCancel.Location = new Point(320, 2);
			cmdCancel.Margin = new Padding(2, 2, 0, 2);
			cmdCancel.Name = "cmdCancel";
			cmdCancel.RightToLeft = RightToLeft.No;
			cmdCancel.Size = new Size(91, 24);
			cmdCancel.TabIndex = 28;
			cmdCancel.Text = "&Cancel";
			theme.SetThemeForeColor(cmdCancel, "text_normal");
			cmdCancel.UseVisualStyleBackColor = false;
			// 
			// cmdOK
			// 
			cmdOK.AutoSize = true;
			cmdOK.BackColor = SystemColors.Control;
			cmdOK.Cursor = Cursors.Default;
			cmdOK.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			cmdOK.ForeColor = SystemColors.ControlText;
			cmdOK.Location = new Point(225, 2);
			cmdOK.Margin = new Padding(2);
			cmdOK.Name = "cmdOK";
			cmdOK.RightToLeft = RightToLeft.No;
			cmdOK.Size = new Size(91, 24);
			cmdOK.TabIndex = 27;
			cmdOK.Text = "&OK";
			theme.SetThemeForeColor(cmdOK, "text_normal");
			cmdOK.UseVisualStyleBackColor = false;
			cmdOK.Click += new EventHandler(cmdOK_Click);
			// 
			// scriptureEditor
			// 
			scriptureEditor.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			scriptureEditor.Location = new Point(10, 9);
			scriptureEditor.Name = "scriptureEditor";
			scriptureEditor.ShowNotes = ShowNotes.All;
			scriptureEditor.Size = new Size(410, 314);
			scriptureEditor.TabIndex = 0;
			theme.SetThemeForeColor(scriptureEditor, "text_normal");
			// 
			// EditScrTextForm
			// 
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			CancelButton = cmdCancel;
			ClientSize = new Size(431, 357);
			Controls.Add(tableLayoutPanel2);
			Controls.Add(scriptureEditor);
			Icon = ((Icon)(resources.GetObject("$this.Icon")));
			Margin = new Padding(2);
			Name = "EditScrTextForm";
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			Text = "#Replace at runtime (do not localize)";
			FormClosed += new FormClosedEventHandler(EditScrTextForm_FormClosed);
			Shown += new EventHandler(EditScrTextForm_Shown);
			tableLayoutPanel2.ResumeLayout(false);
			tableLayoutPanel2.PerformLayout();
			((ISupportInitialize)theme).EndInit();
			ResumeLayout(false);
		}
	}
}
