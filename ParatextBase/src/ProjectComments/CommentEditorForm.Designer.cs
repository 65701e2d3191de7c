using System.Windows.Forms;
using Paratext.Base.Themes;
using Paratext.Base.UsfmDiff;
using PtxUtils.UI;

namespace Paratext.Base.ProjectComments
{
	partial class CommentEditorForm
	{
		private System.ComponentModel.IContainer components;

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CommentEditorForm));
			this.uiOK = new System.Windows.Forms.Button();
			this.uiCancel = new System.Windows.Forms.Button();
			this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.uiHide = new System.Windows.Forms.Button();
			this.splitContainer = new System.Windows.Forms.SplitContainer();
			this.uiVerseDifferences = new Paratext.Base.UsfmDiff.ScrDiffControl();
			this.lblStatus = new System.Windows.Forms.Label();
			this.uiGlobalRepositoryStatus = new System.Windows.Forms.ComboBox();
			this.uiAssignToCbx = new System.Windows.Forms.ComboBox();
			this.uiAssignToLabel = new System.Windows.Forms.Label();
			this.toolStrip1 = new System.Windows.Forms.ToolStrip();
			this.uiTodo = new System.Windows.Forms.ToolStripDropDownButton();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.uiUndo = new System.Windows.Forms.ToolStripButton();
			this.uiRedo = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.uiBold = new System.Windows.Forms.ToolStripButton();
			this.uiItalic = new System.Windows.Forms.ToolStripButton();
			this.uiLanguage = new System.Windows.Forms.ToolStripComboBox();
			this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
			this.uiMulti = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
			this.changeStyleDropdown = new ToolStripSplitButtonCheckable();
			this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
			this.uiReattachNote = new System.Windows.Forms.ToolStripButton();
			this.uiNoteScrTextSelector = new System.Windows.Forms.ToolStripComboBox();
			this.uiShareNote = new System.Windows.Forms.ToolStripButton();
			this.uiToolTip = new System.Windows.Forms.ToolTip(this.components);
			this.storeUndoStateTimer = new System.Windows.Forms.Timer(this.components);
			this.theme = new Paratext.Base.Themes.ThemeExtender();
			this.toolStripContainer1.ContentPanel.SuspendLayout();
			this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
			this.toolStripContainer1.SuspendLayout();
			this.tableLayoutPanel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
			this.splitContainer.Panel2.SuspendLayout();
			this.splitContainer.SuspendLayout();
			this.toolStrip1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.theme)).BeginInit();
			this.SuspendLayout();
			// 
			// uiOK
			// 
			this.uiOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.uiOK.AutoSize = true;
			this.uiOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.uiOK.Location = new System.Drawing.Point(493, 332);
			this.uiOK.Margin = new System.Windows.Forms.Padding(2);
			this.uiOK.Name = "uiOK";
			this.uiOK.Size = new System.Drawing.Size(112, 27);
			this.uiOK.TabIndex = 6;
			this.uiOK.Text = "&OK";
			this.theme.SetThemeForeColor(this.uiOK, "text_normal");
			this.uiToolTip.SetToolTip(this.uiOK, "Ctrl+Enter will also save and close");
			this.uiOK.UseVisualStyleBackColor = true;
			this.uiOK.Click += new System.EventHandler(this.uiOK_Click);
			// 
			// uiCancel
			// 
			this.uiCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.uiCancel.AutoSize = true;
			this.uiCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.uiCancel.Location = new System.Drawing.Point(609, 332);
			this.uiCancel.Margin = new System.Windows.Forms.Padding(2);
			this.uiCancel.Name = "uiCancel";
			this.uiCancel.Size = new System.Drawing.Size(112, 27);
			this.uiCancel.TabIndex = 7;
			this.uiCancel.Text = "Cancel";
			this.theme.SetThemeForeColor(this.uiCancel, "text_normal");
			this.uiCancel.UseVisualStyleBackColor = true;
			this.uiCancel.Click += new System.EventHandler(this.uiCancel_Click);
			// 
			// toolStripContainer1
			// 
			// 
			// toolStripContainer1.ContentPanel
			// 
			this.toolStripContainer1.ContentPanel.Controls.Add(this.tableLayoutPanel1);
			this.toolStripContainer1.ContentPanel.Margin = new System.Windows.Forms.Padding(2);
			this.toolStripContainer1.ContentPanel.Size = new System.Drawing.Size(723, 361);
			this.theme.SetThemeForeColor(this.toolStripContainer1.ContentPanel, "text_normal");
			this.toolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.toolStripContainer1.Location = new System.Drawing.Point(0, 0);
			this.toolStripContainer1.Margin = new System.Windows.Forms.Padding(2);
			this.toolStripContainer1.Name = "toolStripContainer1";
			this.toolStripContainer1.Size = new System.Drawing.Size(723, 386);
			this.toolStripContainer1.TabIndex = 1;
			this.toolStripContainer1.Text = "toolStripContainer1";
			// 
			// toolStripContainer1.TopToolStripPanel
			// 
			this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.toolStrip1);
			// 
			// tableLayoutPanel1
			// 
			this.tableLayoutPanel1.ColumnCount = 7;
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanel1.Controls.Add(this.uiOK, 5, 1);
			this.tableLayoutPanel1.Controls.Add(this.uiCancel, 6, 1);
			this.tableLayoutPanel1.Controls.Add(this.uiHide, 0, 1);
			this.tableLayoutPanel1.Controls.Add(this.splitContainer, 0, 0);
			this.tableLayoutPanel1.Controls.Add(this.lblStatus, 1, 1);
			this.tableLayoutPanel1.Controls.Add(this.uiGlobalRepositoryStatus, 2, 1);
			this.tableLayoutPanel1.Controls.Add(this.uiAssignToCbx, 4, 1);
			this.tableLayoutPanel1.Controls.Add(this.uiAssignToLabel, 3, 1);
			this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(2);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.tableLayoutPanel1.RowCount = 2;
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanel1.Size = new System.Drawing.Size(723, 361);
			this.tableLayoutPanel1.TabIndex = 0;
			this.theme.SetThemeForeColor(this.tableLayoutPanel1, "text_normal");
			// 
			// uiHide
			// 
			this.uiHide.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.uiHide.AutoSize = true;
			this.uiHide.Image = ((System.Drawing.Image)(resources.GetObject("uiHide.Image")));
			this.uiHide.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.uiHide.Location = new System.Drawing.Point(2, 333);
			this.uiHide.Margin = new System.Windows.Forms.Padding(2);
			this.uiHide.Name = "uiHide";
			this.uiHide.Size = new System.Drawing.Size(98, 25);
			this.uiHide.TabIndex = 1;
			this.uiHide.Text = "&Resolve";
			this.uiHide.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.theme.SetThemeForeColor(this.uiHide, "text_normal");
			this.uiHide.UseVisualStyleBackColor = true;
			this.uiHide.Click += new System.EventHandler(this.uiHide_Click);
			// 
			// splitContainer
			// 
			this.splitContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
			| System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.tableLayoutPanel1.SetColumnSpan(this.splitContainer, 7);
			this.splitContainer.Location = new System.Drawing.Point(3, 3);
			this.splitContainer.Name = "splitContainer";
			this.splitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal;
			// 
			// splitContainer.Panel1
			// 
			this.theme.SetThemeForeColor(this.splitContainer.Panel1, "text_normal");
			// 
			// splitContainer.Panel2
			// 
			this.splitContainer.Panel2.Controls.Add(this.uiVerseDifferences);
			this.theme.SetThemeForeColor(this.splitContainer.Panel2, "text_normal");
			this.splitContainer.Size = new System.Drawing.Size(717, 324);
			this.splitContainer.SplitterDistance = 161;
			this.splitContainer.TabIndex = 0;
			this.theme.SetThemeForeColor(this.splitContainer, "text_normal");
			// 
			// uiVerseDifferences
			// 
			this.uiVerseDifferences.AutoSaveChanges = false;
			this.uiVerseDifferences.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiVerseDifferences.Location = new System.Drawing.Point(0, 0);
			this.uiVerseDifferences.Margin = new System.Windows.Forms.Padding(2);
			this.uiVerseDifferences.Name = "uiVerseDifferences";
			this.uiVerseDifferences.Size = new System.Drawing.Size(717, 159);
			this.uiVerseDifferences.SplitterProportion = 0.500697350069735D;
			this.uiVerseDifferences.TabIndex = 0;
			this.uiVerseDifferences.Zoom = 1D;
			// 
			// lblStatus
			// 
			this.lblStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.lblStatus.AutoSize = true;
			this.lblStatus.Location = new System.Drawing.Point(105, 339);
			this.lblStatus.Name = "lblStatus";
			this.lblStatus.Size = new System.Drawing.Size(40, 13);
			this.lblStatus.TabIndex = 2;
			this.lblStatus.Text = "Status:";
			this.theme.SetThemeForeColor(this.lblStatus, "text_normal");
			// 
			// uiGlobalRepositoryStatus
			// 
			this.uiGlobalRepositoryStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.uiGlobalRepositoryStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.uiGlobalRepositoryStatus.FormattingEnabled = true;
			this.uiGlobalRepositoryStatus.Items.AddRange(new object[] {
			"Unreviewed",
			"Accepted",
			"Declined"});
			this.uiGlobalRepositoryStatus.Location = new System.Drawing.Point(151, 335);
			this.uiGlobalRepositoryStatus.Name = "uiGlobalRepositoryStatus";
			this.uiGlobalRepositoryStatus.Size = new System.Drawing.Size(121, 21);
			this.uiGlobalRepositoryStatus.TabIndex = 3;
			this.theme.SetThemeForeColor(this.uiGlobalRepositoryStatus, "text_normal");
			// 
			// uiAssignToCbx
			// 
			this.uiAssignToCbx.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.uiAssignToCbx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.uiAssignToCbx.FormattingEnabled = true;
			this.uiAssignToCbx.Location = new System.Drawing.Point(367, 335);
			this.uiAssignToCbx.Name = "uiAssignToCbx";
			this.uiAssignToCbx.Size = new System.Drawing.Size(121, 21);
			this.uiAssignToCbx.TabIndex = 5;
			this.theme.SetThemeForeColor(this.uiAssignToCbx, "text_normal");
			this.uiToolTip.SetToolTip(this.uiAssignToCbx, "Assign this note to a user");
			this.uiAssignToCbx.SelectedIndexChanged += new System.EventHandler(this.uiAssignedTo_SelectedIndexChanged);
			// 
			// uiAssignToLabel
			// 
			this.uiAssignToLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.uiAssignToLabel.AutoSize = true;
			this.uiAssignToLabel.Location = new System.Drawing.Point(304, 339);
			this.uiAssignToLabel.MinimumSize = new System.Drawing.Size(57, 0);
			this.uiAssignToLabel.Name = "uiAssignToLabel";
			this.uiAssignToLabel.Size = new System.Drawing.Size(57, 13);
			this.uiAssignToLabel.TabIndex = 4;
			this.uiAssignToLabel.Text = "&Assign To:";
			this.theme.SetThemeForeColor(this.uiAssignToLabel, "text_normal");
			// 
			// toolStrip1
			// 
			this.toolStrip1.Dock = System.Windows.Forms.DockStyle.None;
			this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.uiTodo,
			this.toolStripSeparator1,
			this.uiUndo,
			this.uiRedo,
			this.toolStripSeparator2,
			this.uiBold,
			this.uiItalic,
			this.uiLanguage,
			this.toolStripSeparator3,
			this.uiMulti,
			this.toolStripSeparator4,
			this.changeStyleDropdown,
			this.toolStripSeparator5,
			this.uiReattachNote,
			this.uiNoteScrTextSelector,
			this.uiShareNote});
			this.toolStrip1.Location = new System.Drawing.Point(3, 0);
			this.toolStrip1.Name = "toolStrip1";
			this.toolStrip1.Size = new System.Drawing.Size(574, 25);
			this.toolStrip1.TabIndex = 0;
			this.theme.SetThemeForeColor(this.toolStrip1, "text_normal");
			// 
			// uiTodo
			// 
			this.uiTodo.Image = ((System.Drawing.Image)(resources.GetObject("uiTodo.Image")));
			this.uiTodo.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiTodo.Name = "uiTodo";
			this.uiTodo.Size = new System.Drawing.Size(57, 22);
			this.uiTodo.Text = "Tag:";
			this.uiTodo.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage;
			this.theme.SetThemeForeColor(this.uiTodo, "text_normal");
			this.uiTodo.ToolTipText = "Change note tag";
			this.uiTodo.DropDownOpening += new System.EventHandler(this.uiTodo_DropDownOpening);
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
			// 
			// uiUndo
			// 
			this.uiUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.uiUndo.Image = ((System.Drawing.Image)(resources.GetObject("uiUndo.Image")));
			this.uiUndo.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiUndo.Name = "uiUndo";
			this.uiUndo.Size = new System.Drawing.Size(23, 22);
			this.uiUndo.Text = "Undo";
			this.theme.SetThemeForeColor(this.uiUndo, "text_normal");
			this.uiUndo.ToolTipText = "Undo";
			this.uiUndo.Click += new System.EventHandler(this.uiUndo_Click);
			// 
			// uiRedo
			// 
			this.uiRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.uiRedo.Image = ((System.Drawing.Image)(resources.GetObject("uiRedo.Image")));
			this.uiRedo.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiRedo.Name = "uiRedo";
			this.uiRedo.Size = new System.Drawing.Size(23, 22);
			this.uiRedo.Text = "Redo";
			this.theme.SetThemeForeColor(this.uiRedo, "text_normal");
			this.uiRedo.ToolTipText = "Redo";
			this.uiRedo.Click += new System.EventHandler(this.uiRedo_Click);
			// 
			// toolStripSeparator2
			// 
			this.toolStripSeparator2.Name = "toolStripSeparator2";
			this.toolStripSeparator2.Size = new System.Drawing.Size(6, 25);
			// 
			// uiBold
			// 
			this.uiBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.uiBold.Font = new System.Drawing.Font("Tahoma", 7.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.uiBold.Image = ((System.Drawing.Image)(resources.GetObject("uiBold.Image")));
			this.uiBold.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiBold.Name = "uiBold";
			this.uiBold.Size = new System.Drawing.Size(23, 22);
			this.uiBold.Text = "B";
			this.theme.SetThemeForeColor(this.uiBold, "text_normal");
			this.uiBold.ToolTipText = "Bold (Ctrl+B)";
			this.uiBold.Click += new System.EventHandler(this.uiBold_Click);
			// 
			// uiItalic
			// 
			this.uiItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.uiItalic.Font = new System.Drawing.Font("Tahoma", 7.8F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.uiItalic.Image = ((System.Drawing.Image)(resources.GetObject("uiItalic.Image")));
			this.uiItalic.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiItalic.Name = "uiItalic";
			this.uiItalic.Size = new System.Drawing.Size(23, 22);
			this.uiItalic.Text = "I";
			this.theme.SetThemeForeColor(this.uiItalic, "text_normal");
			this.uiItalic.ToolTipText = "Italic (Ctrl+I)";
			this.uiItalic.Click += new System.EventHandler(this.uiItalic_Click);
			// 
			// uiLanguage
			// 
			this.uiLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.uiLanguage.DropDownWidth = 250;
			this.uiLanguage.Items.AddRange(new object[] {
			"(none)"});
			this.uiLanguage.Name = "uiLanguage";
			this.uiLanguage.Size = new System.Drawing.Size(180, 25);
			this.uiLanguage.Sorted = true;
			this.uiLanguage.SelectedIndexChanged += new System.EventHandler(this.uiLanguage_SelectedIndexChanged);
			// 
			// toolStripSeparator3
			// 
			this.toolStripSeparator3.Name = "toolStripSeparator3";
			this.toolStripSeparator3.Size = new System.Drawing.Size(6, 25);
			// 
			// uiMulti
			// 
			this.uiMulti.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.uiMulti.Image = ((System.Drawing.Image)(resources.GetObject("uiMulti.Image")));
			this.uiMulti.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiMulti.Name = "uiMulti";
			this.uiMulti.Size = new System.Drawing.Size(39, 22);
			this.uiMulti.Text = "Multi";
			this.theme.SetThemeForeColor(this.uiMulti, "text_normal");
			this.uiMulti.ToolTipText = "Applies note to multiple texts";
			this.uiMulti.Click += new System.EventHandler(this.uiMulti_Click);
			// 
			// toolStripSeparator4
			// 
			this.toolStripSeparator4.Name = "toolStripSeparator4";
			this.toolStripSeparator4.Size = new System.Drawing.Size(6, 25);
			// 
			// changeStyleDropdown
			// 
			this.changeStyleDropdown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.changeStyleDropdown.Image = ((System.Drawing.Image)(resources.GetObject("changeStyleDropdown.Image")));
			this.changeStyleDropdown.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.changeStyleDropdown.Name = "changeStyleDropdown";
			this.changeStyleDropdown.Size = new System.Drawing.Size(29, 22);
			this.changeStyleDropdown.ToolTipTextUnchecked = "Show changes since this note was created";
			this.changeStyleDropdown.ToolTipTextChecked = "Hide changes since this note was created";
			this.theme.SetThemeForeColor(this.changeStyleDropdown, "text_normal");
			this.changeStyleDropdown.CheckedChanged += new System.EventHandler(this.changeStyleDropdown_CheckedChanged);
			// 
			// toolStripSeparator5
			// 
			this.toolStripSeparator5.Name = "toolStripSeparator5";
			this.toolStripSeparator5.Size = new System.Drawing.Size(6, 25);
			// 
			// uiReattachNote
			// 
			this.uiReattachNote.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.uiReattachNote.Image = ((System.Drawing.Image)(resources.GetObject("uiReattachNote.Image")));
			this.uiReattachNote.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiReattachNote.Name = "uiReattachNote";
			this.uiReattachNote.Size = new System.Drawing.Size(23, 22);
			this.uiReattachNote.Text = "Reattach Note";
			this.theme.SetThemeForeColor(this.uiReattachNote, "text_normal");
			this.uiReattachNote.Click += new System.EventHandler(this.uiReattachNote_Click);
			// 
			// uiNoteScrTextSelector
			// 
			this.uiNoteScrTextSelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.uiNoteScrTextSelector.Name = "uiNoteScrTextSelector";
			this.uiNoteScrTextSelector.Size = new System.Drawing.Size(121, 25);
			this.uiNoteScrTextSelector.ToolTipText = "Change the consultant notes project to hold this note";
			this.uiNoteScrTextSelector.SelectedIndexChanged += new System.EventHandler(this.uiNoteScrTextSelector_SelectedIndexChanged);
			// 
			// uiShareNote
			// 
			this.uiShareNote.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.uiShareNote.Image = ((System.Drawing.Image)(resources.GetObject("uiShareNote.Image")));
			this.uiShareNote.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.uiShareNote.Name = "uiShareNote";
			this.uiShareNote.Size = new System.Drawing.Size(23, 22);
			this.theme.SetThemeForeColor(this.uiShareNote, "text_normal");
			this.uiShareNote.ToolTipText = "Select this note to be considered for Global Consultant Notes";
			this.uiShareNote.Click += new System.EventHandler(this.uiShareNote_Click);
			// 
			// storeUndoStateTimer
			// 
			this.storeUndoStateTimer.Interval = 500;
			this.storeUndoStateTimer.Tick += new System.EventHandler(this.storeUndoStateTimer_Tick);
			// 
			// CommentEditorForm
			// 
			this.AcceptButton = this.uiOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.uiCancel;
			this.ClientSize = new System.Drawing.Size(723, 386);
			this.Controls.Add(this.toolStripContainer1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Location = new System.Drawing.Point(20, 20);
			this.Margin = new System.Windows.Forms.Padding(2);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(350, 223);
			this.Name = "CommentEditorForm";
			this.Text = "Note";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CommentEditorForm_FormClosing);
			this.toolStripContainer1.ContentPanel.ResumeLayout(false);
			this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
			this.toolStripContainer1.TopToolStripPanel.PerformLayout();
			this.toolStripContainer1.ResumeLayout(false);
			this.toolStripContainer1.PerformLayout();
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			this.splitContainer.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
			this.splitContainer.ResumeLayout(false);
			this.toolStrip1.ResumeLayout(false);
			this.toolStrip1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.theme)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.ToolStripContainer toolStripContainer1;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private System.Windows.Forms.Button uiOK;
		private System.Windows.Forms.Button uiCancel;
		private System.Windows.Forms.ToolStrip toolStrip1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripButton uiBold;
		private System.Windows.Forms.ToolStripButton uiItalic;
		private System.Windows.Forms.ToolStripComboBox uiLanguage;
		private System.Windows.Forms.ToolStripButton uiMulti;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
		private System.Windows.Forms.ToolTip uiToolTip;
		private System.Windows.Forms.Button uiHide;
		private System.Windows.Forms.ToolStripButton uiUndo;
		private System.Windows.Forms.ToolStripButton uiRedo;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
		private Paratext.Base.UsfmDiff.ScrDiffControl uiVerseDifferences;
		private System.Windows.Forms.SplitContainer splitContainer;
		private System.Windows.Forms.ToolStripComboBox uiNoteScrTextSelector;
		private System.Windows.Forms.ToolStripButton uiShareNote;
		private System.Windows.Forms.Label lblStatus;
		private System.Windows.Forms.ComboBox uiGlobalRepositoryStatus;
		private System.Windows.Forms.ToolStripDropDownButton uiTodo;
		private System.Windows.Forms.ComboBox uiAssignToCbx;
		private System.Windows.Forms.Label uiAssignToLabel;
		private System.Windows.Forms.Timer storeUndoStateTimer;
		private System.Windows.Forms.ToolStripButton uiReattachNote;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
		private Paratext.Base.Themes.ThemeExtender theme;
	}
}
