using Microsoft.Win32;
using Newtonsoft.Json;
using PtxUtils;
using SIL.Scripture;
using System.Drawing;
using System.Linq;
using System.Xml.Serialization;
using Label = System.Windows.Forms.Label;

namespace PublishingAssistant.PAForms
{
	partial class JobSpecificationsForm
	{
		#region Windows Form Designer generated code

		private void InitializeComponentPart4()
		{
			this.ppDescenderPadding.Name = "ppDescenderPadding";
			this.ppDescenderPadding.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppDescenderPadding.Size = new System.Drawing.Size(50, 23);
			this.ppDescenderPadding.TabIndex = 73;
			this.ppDescenderPadding.Leave += this.ppControl_MarginUpdate;
			this.ppDescenderPadding.Validating += this.MeasurementTextBox_Validating;
			// 
			// ppNoteFrameBottomOffset
			// 
			this.ppNoteFrameBottomOffset.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppNoteFrameBottomOffset.BackColor = System.Drawing.Color.White;
			this.ppNoteFrameBottomOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppNoteFrameBottomOffset.ForeColor = System.Drawing.Color.Black;
			this.ppNoteFrameBottomOffset.Location = new System.Drawing.Point(483, 289);
			this.ppNoteFrameBottomOffset.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppNoteFrameBottomOffset.Name = "ppNoteFrameBottomOffset";
			this.ppNoteFrameBottomOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppNoteFrameBottomOffset.Size = new System.Drawing.Size(50, 23);
			this.ppNoteFrameBottomOffset.TabIndex = 77;
			this.ppNoteFrameBottomOffset.Text = "0";
			this.ppNoteFrameBottomOffset.Validating += this.MeasurementTextBox_Validating;
			// 
			// linkLabelppDescenderPadding
			// 
			this.linkLabelppDescenderPadding.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppDescenderPadding.AutoSize = true;
			this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppDescenderPadding, 2);
			this.linkLabelppDescenderPadding.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppDescenderPadding.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppDescenderPadding.Location = new System.Drawing.Point(368, 264);
			this.linkLabelppDescenderPadding.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppDescenderPadding.Name = "linkLabelppDescenderPadding";
			this.linkLabelppDescenderPadding.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppDescenderPadding.Size = new System.Drawing.Size(109, 15);
			this.linkLabelppDescenderPadding.TabIndex = 20;
			this.linkLabelppDescenderPadding.Text = "Descender Padding";
			// 
			// linkLabelppNoteFrameBottomOffset
			// 
			this.linkLabelppNoteFrameBottomOffset.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppNoteFrameBottomOffset.AutoSize = true;
			this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppNoteFrameBottomOffset, 2);
			this.linkLabelppNoteFrameBottomOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppNoteFrameBottomOffset.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppNoteFrameBottomOffset.Location = new System.Drawing.Point(342, 290);
			this.linkLabelppNoteFrameBottomOffset.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppNoteFrameBottomOffset.Name = "linkLabelppNoteFrameBottomOffset";
			this.linkLabelppNoteFrameBottomOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppNoteFrameBottomOffset.Size = new System.Drawing.Size(135, 15);
			this.linkLabelppNoteFrameBottomOffset.TabIndex = 76;
			this.linkLabelppNoteFrameBottomOffset.Text = "Note Text Bottom Offset";
			// 
			// linkLabelppLineAkiNotes
			// 
			this.linkLabelppLineAkiNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppLineAkiNotes.AutoSize = true;
			this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppLineAkiNotes, 2);
			this.linkLabelppLineAkiNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppLineAkiNotes.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppLineAkiNotes.Location = new System.Drawing.Point(308, 316);
			this.linkLabelppLineAkiNotes.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppLineAkiNotes.Name = "linkLabelppLineAkiNotes";
			this.linkLabelppLineAkiNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppLineAkiNotes.Size = new System.Drawing.Size(169, 15);
			this.linkLabelppLineAkiNotes.TabIndex = 85;
			this.linkLabelppLineAkiNotes.Text = "Space Between Lines (Line Aki)";
			// 
			// ppLineAkiNotes
			// 
			this.ppLineAkiNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppLineAkiNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppLineAkiNotes.ForeColor = System.Drawing.Color.Gray;
			this.ppLineAkiNotes.Location = new System.Drawing.Point(483, 315);
			this.ppLineAkiNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppLineAkiNotes.Name = "ppLineAkiNotes";
			this.ppLineAkiNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppLineAkiNotes.Size = new System.Drawing.Size(50, 23);
			this.ppLineAkiNotes.TabIndex = 86;
			this.ppLineAkiNotes.Validating += this.MeasurementTextBox_Validating;
			// 
			// linkLabelppCharacterAkiNotes
			// 
			this.linkLabelppCharacterAkiNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppCharacterAkiNotes.AutoSize = true;
			this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppCharacterAkiNotes, 3);
			this.linkLabelppCharacterAkiNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppCharacterAkiNotes.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppCharacterAkiNotes.Location = new System.Drawing.Point(250, 342);
			this.linkLabelppCharacterAkiNotes.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppCharacterAkiNotes.Name = "linkLabelppCharacterAkiNotes";
			this.linkLabelppCharacterAkiNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppCharacterAkiNotes.Size = new System.Drawing.Size(227, 15);
			this.linkLabelppCharacterAkiNotes.TabIndex = 106;
			this.linkLabelppCharacterAkiNotes.Text = "Space Between Characters (Character Aki)";
			// 
			// ppCharacterAkiNotes
			// 
			this.ppCharacterAkiNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppCharacterAkiNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppCharacterAkiNotes.ForeColor = System.Drawing.Color.Gray;
			this.ppCharacterAkiNotes.Location = new System.Drawing.Point(483, 341);
			this.ppCharacterAkiNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppCharacterAkiNotes.Name = "ppCharacterAkiNotes";
			this.ppCharacterAkiNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppCharacterAkiNotes.Size = new System.Drawing.Size(50, 23);
			this.ppCharacterAkiNotes.TabIndex = 108;
			this.ppCharacterAkiNotes.Validating += this.MeasurementTextBox_Validating;
			// 
			// uiHeaderLocationFlowLayoutPanel
			// 
			this.uiHeaderLocationFlowLayoutPanel.Controls.Add(this.ppHeaderLocation);
			this.uiHeaderLocationFlowLayoutPanel.Controls.Add(this.linkLabelppHeaderLocation);
			this.uiHeaderLocationFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiHeaderLocationFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
			this.uiHeaderLocationFlowLayoutPanel.Location = new System.Drawing.Point(51, 78);
			this.uiHeaderLocationFlowLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
			this.uiHeaderLocationFlowLayoutPanel.Name = "uiHeaderLocationFlowLayoutPanel";
			this.uiHeaderLocationFlowLayoutPanel.Size = new Size(215, 26);
			this.uiHeaderLocationFlowLayoutPanel.TabIndex = 110;
			// 
			// ppHeaderLocation
			// 
			this.ppHeaderLocation.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.ppHeaderLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppHeaderLocation.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppHeaderLocation.FormattingEnabled = true;
			this.ppHeaderLocation.Location = new System.Drawing.Point(112, 5);
			this.ppHeaderLocation.Margin = new System.Windows.Forms.Padding(3, 5, 3, 1);
			this.ppHeaderLocation.Name = "ppHeaderLocation";
			this.ppHeaderLocation.Size = new System.Drawing.Size(100, 23);
			this.ppHeaderLocation.TabIndex = 109;
			this.ppHeaderLocation.SelectedIndexChanged += this.ppControl_MarginUpdate;
			// 
			// linkLabelppHeaderLocation
			// 
			this.linkLabelppHeaderLocation.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppHeaderLocation.AutoSize = true;
			this.linkLabelppHeaderLocation.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHeaderLocation.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHeaderLocation.Location = new System.Drawing.Point(56, 7);
			this.linkLabelppHeaderLocation.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppHeaderLocation.Name = "linkLabelppHeaderLocation";
			this.linkLabelppHeaderLocation.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHeaderLocation.Size = new System.Drawing.Size(50, 15);
			this.linkLabelppHeaderLocation.TabIndex = 110;
			this.linkLabelppHeaderLocation.Text = "Position";
			// 
			// tableLayoutPanelOptimization
			// 
			this.tableLayoutPanelOptimization.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.tableLayoutPanelOptimization.ColumnCount = 2;
			this.tableLayoutPanelOptimization.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelOptimization.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelOptimization.Controls.Add(this.checkBoxOptimizeFit, 0, 0);
			this.tableLayoutPanelOptimization.Controls.Add(this.textBoxOptimizeResults, 0, 1);
			this.tableLayoutPanelOptimization.Controls.Add(this.tableLayoutPanelKeepFit, 0, 2);
			this.tableLayoutPanelOptimization.Controls.Add(this.uiAdjustResetFlowLayoutPanel, 1, 2);
			this.tableLayoutPanelOptimization.Location = new System.Drawing.Point(252, 397);
			this.tableLayoutPanelOptimization.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelOptimization.Name = "tableLayoutPanelOptimization";
			this.tableLayoutPanelOptimization.RowCount = 3;
			this.tableLayoutPanelOptimization.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
			this.tableLayoutPanelOptimization.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelOptimization.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60F));
			this.tableLayoutPanelOptimization.Size = new System.Drawing.Size(565, 170);
			this.tableLayoutPanelOptimization.TabIndex = 82;
			// 
			// checkBoxOptimizeFit
			// 
			this.checkBoxOptimizeFit.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.checkBoxOptimizeFit.AutoSize = true;
			this.tableLayoutPanelOptimization.SetColumnSpan(this.checkBoxOptimizeFit, 2);
			this.checkBoxOptimizeFit.Location = new System.Drawing.Point(3, 14);
			this.checkBoxOptimizeFit.Margin = new System.Windows.Forms.Padding(3, 3, 3, 1);
			this.checkBoxOptimizeFit.Name = "checkBoxOptimizeFit";
			this.checkBoxOptimizeFit.Size = new System.Drawing.Size(309, 19);
			this.checkBoxOptimizeFit.TabIndex = 74;
			this.checkBoxOptimizeFit.Text = "Optimize Fit - Select values to optimize. Click \'Adjust\'.";
			this.checkBoxOptimizeFit.UseVisualStyleBackColor = true;
			this.checkBoxOptimizeFit.CheckedChanged += this.checkBoxOptimizeFit_CheckedChanged;
			// 
			// textBoxOptimizeResults
			// 
			this.textBoxOptimizeResults.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.tableLayoutPanelOptimization.SetColumnSpan(this.textBoxOptimizeResults, 2);
			this.textBoxOptimizeResults.Enabled = false;
			this.textBoxOptimizeResults.Location = new System.Drawing.Point(3, 37);
			this.textBoxOptimizeResults.Multiline = true;
			this.textBoxOptimizeResults.Name = "textBoxOptimizeResults";
			this.textBoxOptimizeResults.Size = new Size(559, 70);
			this.textBoxOptimizeResults.TabIndex = 99;
			// 
			// tableLayoutPanelKeepFit
			// 
			this.tableLayoutPanelKeepFit.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.tableLayoutPanelKeepFit.ColumnCount = 1;
			this.tableLayoutPanelKeepFit.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelKeepFit.Controls.Add(this.radioButtonFitLines, 0, 1);
			this.tableLayoutPanelKeepFit.Controls.Add(this.radioButtonKeepLines, 0, 0);
			this.tableLayoutPanelKeepFit.Location = new System.Drawing.Point(0, 110);
			this.tableLayoutPanelKeepFit.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelKeepFit.Name = "tableLayoutPanelKeepFit";
			this.tableLayoutPanelKeepFit.RowCount = 3;
			this.tableLayoutPanelKeepFit.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
			this.tableLayoutPanelKeepFit.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			this.tableLayoutPanelKeepFit.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelKeepFit.Size = new Size(282, 60);
			this.tableLayoutPanelKeepFit.TabIndex = 102;
			// 
			// radioButtonFitLines
			// 
			this.radioButtonFitLines.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.radioButtonFitLines.AutoSize = true;
			this.radioButtonFitLines.Location = new System.Drawing.Point(3, 24);
			this.radioButtonFitLines.Margin = new System.Windows.Forms.Padding(3, 0, 3, 3);
			this.radioButtonFitLines.Name = "radioButtonFitLines";
			this.radioButtonFitLines.Size = new System.Drawing.Size(68, 18);
			this.radioButtonFitLines.TabIndex = 1;
			this.radioButtonFitLines.Text = "Fit Lines";
			this.radioButtonFitLines.UseVisualStyleBackColor = true;
			this.radioButtonFitLines.CheckedChanged += this.radioButtonFitLines_CheckedChanged;
			// 
			// radioButtonKeepLines
			// 
			this.radioButtonKeepLines.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.radioButtonKeepLines.AutoSize = true;
			this.radioButtonKeepLines.Checked = true;
			this.radioButtonKeepLines.Location = new System.Drawing.Point(3, 2);
			this.radioButtonKeepLines.Margin = new System.Windows.Forms.Padding(3, 0, 3, 3);
			this.radioButtonKeepLines.Name = "radioButtonKeepLines";
			this.radioButtonKeepLines.Size = new System.Drawing.Size(81, 19);
			this.radioButtonKeepLines.TabIndex = 0;
			this.radioButtonKeepLines.TabStop = true;
			this.radioButtonKeepLines.Text = "Keep Lines";
			this.radioButtonKeepLines.UseVisualStyleBackColor = true;
			// 
			// uiAdjustResetFlowLayoutPanel
			// 
			this.uiAdjustResetFlowLayoutPanel.Controls.Add(this.buttonResetFit);
			this.uiAdjustResetFlowLayoutPanel.Controls.Add(this.buttonAdjustFit);
			this.uiAdjustResetFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiAdjustResetFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
			this.uiAdjustResetFlowLayoutPanel.Location = new System.Drawing.Point(285, 113);
			this.uiAdjustResetFlowLayoutPanel.Name = "uiAdjustResetFlowLayoutPanel";
			this.uiAdjustResetFlowLayoutPanel.Size = new Size(277, 54);
			this.uiAdjustResetFlowLayoutPanel.TabIndex = 103;
			// 
			// buttonResetFit
			// 
			this.buttonResetFit.Dock = System.Windows.Forms.DockStyle.Fill;
			this.buttonResetFit.Location = new System.Drawing.Point(221, 3);
			this.buttonResetFit.Margin = new System.Windows.Forms.Padding(3, 3, 0, 31);
			this.buttonResetFit.Name = "buttonResetFit";
			this.buttonResetFit.Size = new System.Drawing.Size(56, 23);
			this.buttonResetFit.TabIndex = 1;
			this.buttonResetFit.Text = "Reset";
			this.buttonResetFit.UseVisualStyleBackColor = true;
			this.buttonResetFit.Click += this.buttonResetFit_Click;
			// 
			// buttonAdjustFit
			// 
			this.buttonAdjustFit.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.buttonAdjustFit.Location = new System.Drawing.Point(161, 3);
			this.buttonAdjustFit.Margin = new System.Windows.Forms.Padding(3, 3, 3, 31);
			this.buttonAdjustFit.Name = "buttonAdjustFit";
			this.buttonAdjustFit.Size = new System.Drawing.Size(54, 23);
			this.buttonAdjustFit.TabIndex = 0;
			this.buttonAdjustFit.Text = "Adjust";
			this.buttonAdjustFit.UseVisualStyleBackColor = true;
			this.buttonAdjustFit.Click += this.buttonAdjustFit_Click;
			// 
			// tabPageChapterVerse
			// 
			this.tabPageChapterVerse.BackColor = System.Drawing.Color.Transparent;
			this.tabPageChapterVerse.Controls.Add(this.tableLayoutPanelChapterVerseFormat);
			this.tabPageChapterVerse.Location = new System.Drawing.Point(124, 4);
			this.tabPageChapterVerse.Margin = new System.Windows.Forms.Padding(0);
			this.tabPageChapterVerse.Name = "tabPageChapterVerse";
			this.tabPageChapterVerse.Size = new Size(857, 582);
			this.tabPageChapterVerse.TabIndex = 13;
			this.tabPageChapterVerse.Text = "Chapter/Verse";
			this.tabPageChapterVerse.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelChapterVerseFormat
			// 
			this.tableLayoutPanelChapterVerseFormat.ColumnCount = 2;
			this.tableLayoutPanelChapterVerseFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
			this.tableLayoutPanelChapterVerseFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
			this.tableLayoutPanelChapterVerseFormat.Controls.Add(this.groupBoxVerseNumberFormat, 0, 0);
			this.tableLayoutPanelChapterVerseFormat.Controls.Add(this.groupBoxChapterNumFormat, 0, 0);
			this.tableLayoutPanelChapterVerseFormat.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelChapterVerseFormat.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanelChapterVerseFormat.Name = "tableLayoutPanelChapterVerseFormat";
			this.tableLayoutPanelChapterVerseFormat.RowCount = 2;
			this.tableLayoutPanelChapterVerseFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 409F));
			this.tableLayoutPanelChapterVerseFormat.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelChapterVerseFormat.Size = new Size(857, 582);
			this.tableLayoutPanelChapterVerseFormat.TabIndex = 0;
			// 
			// groupBoxVerseNumberFormat
			// 
			this.groupBoxVerseNumberFormat.Controls.Add(this.tableLayoutPanelVerseOptions);
			this.groupBoxVerseNumberFormat.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxVerseNumberFormat.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxVerseNumberFormat.Location = new System.Drawing.Point(522, 15);
			this.groupBoxVerseNumberFormat.Margin = new System.Windows.Forms.Padding(8, 15, 22, 21);
			this.groupBoxVerseNumberFormat.Name = "groupBoxVerseNumberFormat";
			this.groupBoxVerseNumberFormat.Size = new System.Drawing.Size(313, 373);
			this.groupBoxVerseNumberFormat.TabIndex = 3;
			this.groupBoxVerseNumberFormat.TabStop = false;
			this.groupBoxVerseNumberFormat.Text = "Verse Numbers";
			// 
			// tableLayoutPanelVerseOptions
			// 
			this.tableLayoutPanelVerseOptions.ColumnCount = 1;
			this.tableLayoutPanelVerseOptions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelVerseOptions.Controls.Add(this.tableLayoutPanelMarginalText, 0, 1);
			this.tableLayoutPanelVerseOptions.Controls.Add(this.tableLayoutPanelVerseNumberFormat, 0, 0);
			this.tableLayoutPanelVerseOptions.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelVerseOptions.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelVerseOptions.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelVerseOptions.Name = "tableLayoutPanelVerseOptions";
			this.tableLayoutPanelVerseOptions.RowCount = 2;
			this.tableLayoutPanelVerseOptions.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelVerseOptions.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelVerseOptions.Size = new Size(307, 351);
			this.tableLayoutPanelVerseOptions.TabIndex = 0;
			// 
			// tableLayoutPanelMarginalText
			// 
			this.tableLayoutPanelMarginalText.ColumnCount = 2;
			this.tableLayoutPanelMarginalText.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelMarginalText.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelMarginalText.Controls.Add(this.linkLabelppMarginalVersesPoetryMarkers, 0, 7);
			this.tableLayoutPanelMarginalText.Controls.Add(this.linkLabelppMarginalVersesLocation, 0, 2);
			this.tableLayoutPanelMarginalText.Controls.Add(this.linkLabelppMarginalVersesOffset, 0, 3);
			this.tableLayoutPanelMarginalText.Controls.Add(this.linkLabelppMarginalVersesToShow, 0, 4);
			this.tableLayoutPanelMarginalText.Controls.Add(this.ppMarginalVersesLocation, 1, 2);
			this.tableLayoutPanelMarginalText.Controls.Add(this.ppMarginalVersesToShow, 1, 4);
			this.tableLayoutPanelMarginalText.Controls.Add(this.ppMarginalVersesOffset, 1, 3);
			this.tableLayoutPanelMarginalText.Controls.Add(this.ppMarginalVerses, 0, 1);
			this.tableLayoutPanelMarginalText.Controls.Add(this.ppMarginalVersesPoetryMarkers, 1, 7);
			this.tableLayoutPanelMarginalText.Controls.Add(this.ppMarginalVersesTextMarker, 1, 6);
			this.tableLayoutPanelMarginalText.Controls.Add(this.linkLabelppMarginalVersesTextMarker, 0, 6);
			this.tableLayoutPanelMarginalText.Controls.Add(this.labelMarginalVerses, 0, 0);
			this.tableLayoutPanelMarginalText.Controls.Add(this.ppMarginalVersesHideInBody, 1, 5);
			this.tableLayoutPanelMarginalText.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelMarginalText.Location = new System.Drawing.Point(3, 71);
			this.tableLayoutPanelMarginalText.Name = "tableLayoutPanelMarginalText";
			this.tableLayoutPanelMarginalText.RowCount = 9;
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
			this.tableLayoutPanelMarginalText.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelMarginalText.Size = new Size(301, 277);
			this.tableLayoutPanelMarginalText.TabIndex = 2;
			// 
			// linkLabelppMarginalVersesPoetryMarkers
			// 
			this.linkLabelppMarginalVersesPoetryMarkers.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppMarginalVersesPoetryMarkers.AutoSize = true;
			this.linkLabelppMarginalVersesPoetryMarkers.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppMarginalVersesPoetryMarkers.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppMarginalVersesPoetryMarkers.Location = new System.Drawing.Point(28, 230);
			this.linkLabelppMarginalVersesPoetryMarkers.Margin = new System.Windows.Forms.Padding(0, 0, 0, 6);
			this.linkLabelppMarginalVersesPoetryMarkers.Name = "linkLabelppMarginalVersesPoetryMarkers";
			this.linkLabelppMarginalVersesPoetryMarkers.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppMarginalVersesPoetryMarkers.Size = new System.Drawing.Size(89, 15);
			this.linkLabelppMarginalVersesPoetryMarkers.TabIndex = 26;
			this.linkLabelppMarginalVersesPoetryMarkers.Text = "Marks in Poetry";
			// 
			// linkLabelppMarginalVersesLocation
			// 
			this.linkLabelppMarginalVersesLocation.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppMarginalVersesLocation.AutoSize = true;
			this.linkLabelppMarginalVersesLocation.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppMarginalVersesLocation.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppMarginalVersesLocation.Location = new System.Drawing.Point(30, 74);
			this.linkLabelppMarginalVersesLocation.Margin = new System.Windows.Forms.Padding(0, 0, 0, 6);
			this.linkLabelppMarginalVersesLocation.Name = "linkLabelppMarginalVersesLocation";
			this.linkLabelppMarginalVersesLocation.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppMarginalVersesLocation.Size = new System.Drawing.Size(87, 15);
			this.linkLabelppMarginalVersesLocation.TabIndex = 11;
			this.linkLabelppMarginalVersesLocation.Text = "Where to Show";
			// 
			// linkLabelppMarginalVersesOffset
			// 
			this.linkLabelppMarginalVersesOffset.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppMarginalVersesOffset.AutoSize = true;
			this.linkLabelppMarginalVersesOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppMarginalVersesOffset.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppMarginalVersesOffset.Location = new System.Drawing.Point(0, 105);
			this.linkLabelppMarginalVersesOffset.Margin = new System.Windows.Forms.Padding(0, 0, 0, 4);
			this.linkLabelppMarginalVersesOffset.Name = "linkLabelppMarginalVersesOffset";
			this.linkLabelppMarginalVersesOffset.Padding = new System.Windows.Forms.Padding(6, 0, 0, 0);
			this.linkLabelppMarginalVersesOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppMarginalVersesOffset.Size = new System.Drawing.Size(117, 15);
			this.linkLabelppMarginalVersesOffset.TabIndex = 12;
			this.linkLabelppMarginalVersesOffset.Text = "Distance from Body";
			// 
			// linkLabelppMarginalVersesToShow
			// 
			this.linkLabelppMarginalVersesToShow.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppMarginalVersesToShow.AutoSize = true;
			this.linkLabelppMarginalVersesToShow.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppMarginalVersesToShow.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppMarginalVersesToShow.Location = new System.Drawing.Point(41, 134);
			this.linkLabelppMarginalVersesToShow.Margin = new System.Windows.Forms.Padding(0, 0, 0, 6);
			this.linkLabelppMarginalVersesToShow.Name = "linkLabelppMarginalVersesToShow";
			this.linkLabelppMarginalVersesToShow.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppMarginalVersesToShow.Size = new System.Drawing.Size(76, 15);
			this.linkLabelppMarginalVersesToShow.TabIndex = 13;
			this.linkLabelppMarginalVersesToShow.Text = "Which Verses";
			// 
			// ppMarginalVersesLocation
			// 
			this.ppMarginalVersesLocation.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppMarginalVersesLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppMarginalVersesLocation.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppMarginalVersesLocation.FormattingEnabled = true;
			this.ppMarginalVersesLocation.Location = new System.Drawing.Point(120, 72);
			this.ppMarginalVersesLocation.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ppMarginalVersesLocation.Name = "ppMarginalVersesLocation";
			this.ppMarginalVersesLocation.Size = new System.Drawing.Size(178, 23);
			this.ppMarginalVersesLocation.TabIndex = 18;
			// 
			// ppMarginalVersesToShow
			// 
			this.ppMarginalVersesToShow.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppMarginalVersesToShow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppMarginalVersesToShow.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppMarginalVersesToShow.FormattingEnabled = true;
			this.ppMarginalVersesToShow.Location = new System.Drawing.Point(120, 132);
			this.ppMarginalVersesToShow.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ppMarginalVersesToShow.Name = "ppMarginalVersesToShow";
			this.ppMarginalVersesToShow.Size = new System.Drawing.Size(178, 23);
			this.ppMarginalVersesToShow.TabIndex = 19;
			// 
			// ppMarginalVersesOffset
			// 
			this.ppMarginalVersesOffset.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppMarginalVersesOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppMarginalVersesOffset.ForeColor = System.Drawing.Color.Gray;
			this.ppMarginalVersesOffset.Location = new System.Drawing.Point(120, 101);
			this.ppMarginalVersesOffset.Margin = new System.Windows.Forms.Padding(3, 0, 60, 0);
			this.ppMarginalVersesOffset.Name = "ppMarginalVersesOffset";
			this.ppMarginalVersesOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppMarginalVersesOffset.Size = new System.Drawing.Size(101, 23);
			this.ppMarginalVersesOffset.TabIndex = 22;
			this.ppMarginalVersesOffset.Validating += this.MeasurementTextBox_Validating;
			// 
			// ppMarginalVerses
			// 
			this.ppMarginalVerses.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppMarginalVerses.AutoSize = true;
			this.tableLayoutPanelMarginalText.SetColumnSpan(this.ppMarginalVerses, 2);
			this.ppMarginalVerses.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppMarginalVerses.Location = new System.Drawing.Point(3, 49);
			this.ppMarginalVerses.Margin = new System.Windows.Forms.Padding(3, 3, 3, 1);
			this.ppMarginalVerses.Name = "ppMarginalVerses";
			this.ppMarginalVerses.Padding = new System.Windows.Forms.Padding(6, 0, 0, 0);
			this.ppMarginalVerses.Size = new System.Drawing.Size(197, 19);
			this.ppMarginalVerses.TabIndex = 24;
			this.ppMarginalVerses.Text = "Show Verse Numbers in Margin";
			this.ppMarginalVerses.UseVisualStyleBackColor = true;
			this.ppMarginalVerses.CheckedChanged += this.ppControlEnableDisable;
			// 
			// ppMarginalVersesPoetryMarkers
			// 
			this.ppMarginalVersesPoetryMarkers.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppMarginalVersesPoetryMarkers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppMarginalVersesPoetryMarkers.DropDownWidth = 300;
			this.ppMarginalVersesPoetryMarkers.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppMarginalVersesPoetryMarkers.FormattingEnabled = true;
			this.ppMarginalVersesPoetryMarkers.Location = new System.Drawing.Point(120, 225);
			this.ppMarginalVersesPoetryMarkers.Name = "ppMarginalVersesPoetryMarkers";
			this.ppMarginalVersesPoetryMarkers.Size = new System.Drawing.Size(178, 23);
			this.ppMarginalVersesPoetryMarkers.TabIndex = 21;
			// 
			// ppMarginalVersesTextMarker
			// 
			this.ppMarginalVersesTextMarker.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppMarginalVersesTextMarker.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppMarginalVersesTextMarker.Location = new System.Drawing.Point(120, 195);
			this.ppMarginalVersesTextMarker.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ppMarginalVersesTextMarker.Name = "ppMarginalVersesTextMarker";
			this.ppMarginalVersesTextMarker.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppMarginalVersesTextMarker.Size = new System.Drawing.Size(30, 23);
			this.ppMarginalVersesTextMarker.TabIndex = 23;
			// 
			// linkLabelppMarginalVersesTextMarker
			// 
			this.linkLabelppMarginalVersesTextMarker.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppMarginalVersesTextMarker.AutoSize = true;
			this.linkLabelppMarginalVersesTextMarker.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppMarginalVersesTextMarker.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppMarginalVersesTextMarker.Location = new System.Drawing.Point(40, 198);
			this.linkLabelppMarginalVersesTextMarker.Margin = new System.Windows.Forms.Padding(0, 0, 0, 4);
			this.linkLabelppMarginalVersesTextMarker.Name = "linkLabelppMarginalVersesTextMarker";
			this.linkLabelppMarginalVersesTextMarker.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppMarginalVersesTextMarker.Size = new System.Drawing.Size(77, 15);
			this.linkLabelppMarginalVersesTextMarker.TabIndex = 16;
			this.linkLabelppMarginalVersesTextMarker.Text = "Mark in Body";
			// 
			// labelMarginalVerses
			// 
			this.labelMarginalVerses.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.labelMarginalVerses.AutoSize = true;
			this.labelMarginalVerses.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.labelMarginalVerses.Location = new System.Drawing.Point(3, 19);
			this.labelMarginalVerses.Name = "labelMarginalVerses";
			this.labelMarginalVerses.Size = new System.Drawing.Size(94, 15);
			this.labelMarginalVerses.TabIndex = 27;
			this.labelMarginalVerses.Text = "Marginal Verses";
			// 
			// ppMarginalVersesHideInBody
			// 
			this.ppMarginalVersesHideInBody.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppMarginalVersesHideInBody.AutoSize = true;
			this.ppMarginalVersesHideInBody.Checked = true;
			this.ppMarginalVersesHideInBody.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ppMarginalVersesHideInBody.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppMarginalVersesHideInBody.Location = new System.Drawing.Point(120, 173);
			this.ppMarginalVersesHideInBody.Name = "ppMarginalVersesHideInBody";
			this.ppMarginalVersesHideInBody.Size = new System.Drawing.Size(139, 19);
			this.ppMarginalVersesHideInBody.TabIndex = 25;
			this.ppMarginalVersesHideInBody.Text = "Hide Verse #s in Body";
			this.ppMarginalVersesHideInBody.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelVerseNumberFormat
			// 
			this.tableLayoutPanelVerseNumberFormat.ColumnCount = 3;
			this.tableLayoutPanelVerseNumberFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelVerseNumberFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 53.33333F));
			this.tableLayoutPanelVerseNumberFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.66667F));
			this.tableLayoutPanelVerseNumberFormat.Controls.Add(this.linkLabelppVerseFontStyle, 0, 0);
			this.tableLayoutPanelVerseNumberFormat.Controls.Add(this.ppVerseFontStyle, 1, 0);
			this.tableLayoutPanelVerseNumberFormat.Controls.Add(this.ppVerseFormatRaised, 2, 0);
			this.tableLayoutPanelVerseNumberFormat.Controls.Add(this.linkLabelppVerseNumberScriptName, 0, 1);
			this.tableLayoutPanelVerseNumberFormat.Controls.Add(this.ppVerseNumberScriptName, 1, 1);
			this.tableLayoutPanelVerseNumberFormat.Location = new System.Drawing.Point(0, 3);
			this.tableLayoutPanelVerseNumberFormat.Margin = new System.Windows.Forms.Padding(0, 3, 0, 0);
			this.tableLayoutPanelVerseNumberFormat.Name = "tableLayoutPanelVerseNumberFormat";
			this.tableLayoutPanelVerseNumberFormat.Padding = new System.Windows.Forms.Padding(15, 0, 0, 0);
			this.tableLayoutPanelVerseNumberFormat.RowCount = 2;
			this.tableLayoutPanelVerseNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
			this.tableLayoutPanelVerseNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelVerseNumberFormat.Size = new Size(304, 65);
			this.tableLayoutPanelVerseNumberFormat.TabIndex = 1;
			// 
			// linkLabelppVerseFontStyle
			// 
			this.linkLabelppVerseFontStyle.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppVerseFontStyle.AutoSize = true;
			this.linkLabelppVerseFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppVerseFontStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppVerseFontStyle.Location = new System.Drawing.Point(40, 12);
			this.linkLabelppVerseFontStyle.Margin = new System.Windows.Forms.Padding(0, 0, 0, 7);
			this.linkLabelppVerseFontStyle.Name = "linkLabelppVerseFontStyle";
			this.linkLabelppVerseFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppVerseFontStyle.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppVerseFontStyle.TabIndex = 9;
			this.linkLabelppVerseFontStyle.Text = "Font Style";
			// 
			// ppVerseFontStyle
			// 
			this.ppVerseFontStyle.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppVerseFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppVerseFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppVerseFontStyle.FormattingEnabled = true;
			this.ppVerseFontStyle.Location = new System.Drawing.Point(102, 8);
			this.ppVerseFontStyle.Name = "ppVerseFontStyle";
			this.ppVerseFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppVerseFontStyle.Size = new System.Drawing.Size(92, 23);
			this.ppVerseFontStyle.TabIndex = 12;
			// 
			// ppVerseFormatRaised
			// 
			this.ppVerseFormatRaised.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppVerseFormatRaised.AutoSize = true;
			this.ppVerseFormatRaised.Checked = true;
			this.ppVerseFormatRaised.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ppVerseFormatRaised.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppVerseFormatRaised.Location = new System.Drawing.Point(211, 12);
			this.ppVerseFormatRaised.Name = "ppVerseFormatRaised";
			this.ppVerseFormatRaised.Size = new System.Drawing.Size(60, 19);
			this.ppVerseFormatRaised.TabIndex = 15;
			this.ppVerseFormatRaised.Text = "Raised";
			this.ppVerseFormatRaised.UseVisualStyleBackColor = true;
			// 
			// linkLabelppVerseNumberScriptName
			// 
			this.linkLabelppVerseNumberScriptName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppVerseNumberScriptName.AutoSize = true;
			this.linkLabelppVerseNumberScriptName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppVerseNumberScriptName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppVerseNumberScriptName.Location = new System.Drawing.Point(15, 43);
			this.linkLabelppVerseNumberScriptName.Margin = new System.Windows.Forms.Padding(0, 0, 0, 7);
			this.linkLabelppVerseNumberScriptName.Name = "linkLabelppVerseNumberScriptName";
			this.linkLabelppVerseNumberScriptName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppVerseNumberScriptName.Size = new System.Drawing.Size(84, 15);
			this.linkLabelppVerseNumberScriptName.TabIndex = 10;
			this.linkLabelppVerseNumberScriptName.Text = "Number Script";
			this.linkLabelppVerseNumberScriptName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppVerseNumberScriptName
			// 
			this.ppVerseNumberScriptName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.tableLayoutPanelVerseNumberFormat.SetColumnSpan(this.ppVerseNumberScriptName, 2);
			this.ppVerseNumberScriptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppVerseNumberScriptName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppVerseNumberScriptName.FormattingEnabled = true;
			this.ppVerseNumberScriptName.Location = new System.Drawing.Point(102, 39);
			this.ppVerseNumberScriptName.Name = "ppVerseNumberScriptName";
			this.ppVerseNumberScriptName.Size = new System.Drawing.Size(199, 23);
			this.ppVerseNumberScriptName.TabIndex = 14;
			// 
			// groupBoxChapterNumFormat
			// 
			this.groupBoxChapterNumFormat.Controls.Add(this.tableLayoutPanelChapterNumbers);
			this.groupBoxChapterNumFormat.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxChapterNumFormat.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxChapterNumFormat.Location = new System.Drawing.Point(24, 15);
			this.groupBoxChapterNumFormat.Margin = new System.Windows.Forms.Padding(24, 15, 8, 21);
			this.groupBoxChapterNumFormat.Name = "groupBoxChapterNumFormat";
			this.groupBoxChapterNumFormat.Size = new System.Drawing.Size(482, 373);
			this.groupBoxChapterNumFormat.TabIndex = 1;
			this.groupBoxChapterNumFormat.TabStop = false;
			this.groupBoxChapterNumFormat.Text = "Chapter Numbers";
			// 
			// tableLayoutPanelChapterNumbers
			// 
			this.tableLayoutPanelChapterNumbers.ColumnCount = 1;
			this.tableLayoutPanelChapterNumbers.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelChapterNumbers.Controls.Add(this.tableLayoutPanelChapterNumberFormat, 0, 0);
			this.tableLayoutPanelChapterNumbers.Controls.Add(this.tableLayoutPanelHeadingFormat, 0, 1);
			this.tableLayoutPanelChapterNumbers.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelChapterNumbers.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelChapterNumbers.Name = "tableLayoutPanelChapterNumbers";
			this.tableLayoutPanelChapterNumbers.RowCount = 2;
			this.tableLayoutPanelChapterNumbers.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelChapterNumbers.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelChapterNumbers.Size = new Size(476, 351);
			this.tableLayoutPanelChapterNumbers.TabIndex = 0;
			// 
			// tableLayoutPanelChapterNumberFormat
			// 
			this.tableLayoutPanelChapterNumberFormat.ColumnCount = 4;
			this.tableLayoutPanelChapterNumberFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelChapterNumberFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelChapterNumberFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelChapterNumberFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppPsalmString, 3, 3);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.linkLabelppChapterString, 2, 0);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppChapterString, 3, 0);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppChapterNumberScriptName, 1, 5);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppPsalmsChapterNumber, 1, 3);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.linkLabelppChapterNumber, 0, 0);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppChapterNumber, 1, 0);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.linkLabelppPsalmsChapterNumber, 0, 3);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppPsalmsVerseFirstInChapterDisplay, 1, 4);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.linkLabelppChapterNumberScriptName, 0, 5);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.linkLabelppPsalmString, 2, 3);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppVerseFirstInChapterDisplay, 1, 2);
			this.tableLayoutPanelChapterNumberFormat.Controls.Add(this.ppSingleChapterBookHideChapterNum, 1, 1);
			this.tableLayoutPanelChapterNumberFormat.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanelChapterNumberFormat.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelChapterNumberFormat.Name = "tableLayoutPanelChapterNumberFormat";
			this.tableLayoutPanelChapterNumberFormat.RowCount = 6;
			this.tableLayoutPanelChapterNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37F));
			this.tableLayoutPanelChapterNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			this.tableLayoutPanelChapterNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			this.tableLayoutPanelChapterNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 42F));
			this.tableLayoutPanelChapterNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			this.tableLayoutPanelChapterNumberFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40F));
			this.tableLayoutPanelChapterNumberFormat.Size = new Size(465, 186);
			this.tableLayoutPanelChapterNumberFormat.TabIndex = 3;
			// 
			// ppPsalmString
			// 
			this.ppPsalmString.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppPsalmString.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppPsalmString.Location = new System.Drawing.Point(326, 96);
			this.ppPsalmString.Margin = new System.Windows.Forms.Padding(3, 3, 9, 3);
			this.ppPsalmString.Name = "ppPsalmString";
			this.ppPsalmString.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppPsalmString.Size = new System.Drawing.Size(128, 23);
			this.ppPsalmString.TabIndex = 23;
			// 
			// linkLabelppChapterString
			// 
			this.linkLabelppChapterString.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppChapterString.AutoSize = true;
			this.linkLabelppChapterString.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppChapterString.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppChapterString.Location = new System.Drawing.Point(240, 15);
			this.linkLabelppChapterString.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppChapterString.Name = "linkLabelppChapterString";
			this.linkLabelppChapterString.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppChapterString.Size = new System.Drawing.Size(80, 15);
			this.linkLabelppChapterString.TabIndex = 22;
			this.linkLabelppChapterString.Text = "Chapter Label";
			// 
			// ppChapterString
			// 
			this.ppChapterString.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppChapterString.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppChapterString.Location = new System.Drawing.Point(326, 11);
			this.ppChapterString.Margin = new System.Windows.Forms.Padding(3, 3, 9, 3);
			this.ppChapterString.Name = "ppChapterString";
			this.ppChapterString.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppChapterString.Size = new System.Drawing.Size(128, 23);
			this.ppChapterString.TabIndex = 21;
			// 
			// ppChapterNumberScriptName
			// 
			this.ppChapterNumberScriptName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.tableLayoutPanelChapterNumberFormat.SetColumnSpan(this.ppChapterNumberScriptName, 2);
			this.ppChapterNumberScriptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppChapterNumberScriptName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppChapterNumberScriptName.FormattingEnabled = true;
			this.ppChapterNumberScriptName.Location = new System.Drawing.Point(99, 160);
			this.ppChapterNumberScriptName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppChapterNumberScriptName.Name = "ppChapterNumberScriptName";
			this.ppChapterNumberScriptName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppChapterNumberScriptName.Size = new System.Drawing.Size(180, 23);
			this.ppChapterNumberScriptName.TabIndex = 18;
			this.ppChapterNumberScriptName.SelectedIndexChanged += this.ppChapterNumberScriptName_SelectedIndexChanged;
			// 
			// ppPsalmsChapterNumber
			// 
			this.ppPsalmsChapterNumber.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppPsalmsChapterNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppPsalmsChapterNumber.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppPsalmsChapterNumber.FormattingEnabled = true;
			this.ppPsalmsChapterNumber.Location = new System.Drawing.Point(99, 96);
			this.ppPsalmsChapterNumber.Margin = new System.Windows.Forms.Padding(3, 3, 8, 3);
			this.ppPsalmsChapterNumber.Name = "ppPsalmsChapterNumber";
			this.ppPsalmsChapterNumber.Size = new System.Drawing.Size(128, 23);
			this.ppPsalmsChapterNumber.TabIndex = 15;
			this.ppPsalmsChapterNumber.SelectedIndexChanged += this.ppControlEnableDisable;
			// 
			// linkLabelppChapterNumber
			// 
			this.linkLabelppChapterNumber.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppChapterNumber.AutoSize = true;
			this.linkLabelppChapterNumber.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppChapterNumber.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppChapterNumber.Location = new System.Drawing.Point(48, 15);
			this.linkLabelppChapterNumber.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppChapterNumber.Name = "linkLabelppChapterNumber";
			this.linkLabelppChapterNumber.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppChapterNumber.Size = new System.Drawing.Size(45, 15);
			this.linkLabelppChapterNumber.TabIndex = 1;
			this.linkLabelppChapterNumber.Text = "Format";
			// 
			// ppChapterNumber
			// 
			this.ppChapterNumber.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppChapterNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppChapterNumber.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppChapterNumber.FormattingEnabled = true;
			this.ppChapterNumber.Location = new System.Drawing.Point(99, 11);
			this.ppChapterNumber.Margin = new System.Windows.Forms.Padding(3, 3, 8, 3);
			this.ppChapterNumber.Name = "ppChapterNumber";
			this.ppChapterNumber.Size = new System.Drawing.Size(128, 23);
			this.ppChapterNumber.TabIndex = 7;
			this.ppChapterNumber.SelectedIndexChanged += this.ppControlEnableDisable;
			// 
			// linkLabelppPsalmsChapterNumber
			// 
			this.linkLabelppPsalmsChapterNumber.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppPsalmsChapterNumber.AutoSize = true;
			this.linkLabelppPsalmsChapterNumber.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppPsalmsChapterNumber.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppPsalmsChapterNumber.Location = new System.Drawing.Point(13, 100);
			this.linkLabelppPsalmsChapterNumber.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppPsalmsChapterNumber.Name = "linkLabelppPsalmsChapterNumber";
			this.linkLabelppPsalmsChapterNumber.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppPsalmsChapterNumber.Size = new System.Drawing.Size(80, 15);
			this.linkLabelppPsalmsChapterNumber.TabIndex = 5;
			this.linkLabelppPsalmsChapterNumber.Text = "Psalm Format";
			// 
			// ppPsalmsVerseFirstInChapterDisplay
			// 
			this.ppPsalmsVerseFirstInChapterDisplay.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppPsalmsVerseFirstInChapterDisplay.AutoSize = true;
			this.ppPsalmsVerseFirstInChapterDisplay.Checked = true;
			this.ppPsalmsVerseFirstInChapterDisplay.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tableLayoutPanelChapterNumberFormat.SetColumnSpan(this.ppPsalmsVerseFirstInChapterDisplay, 3);
			this.ppPsalmsVerseFirstInChapterDisplay.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppPsalmsVerseFirstInChapterDisplay.Location = new System.Drawing.Point(99, 125);
			this.ppPsalmsVerseFirstInChapterDisplay.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ppPsalmsVerseFirstInChapterDisplay.Name = "ppPsalmsVerseFirstInChapterDisplay";
			this.ppPsalmsVerseFirstInChapterDisplay.Size = new System.Drawing.Size(151, 19);
			this.ppPsalmsVerseFirstInChapterDisplay.TabIndex = 19;
			this.ppPsalmsVerseFirstInChapterDisplay.Text = "Include Verse Number 1";
			this.ppPsalmsVerseFirstInChapterDisplay.UseVisualStyleBackColor = true;
			// 
			// linkLabelppChapterNumberScriptName
			// 
			this.linkLabelppChapterNumberScriptName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppChapterNumberScriptName.AutoSize = true;
			this.linkLabelppChapterNumberScriptName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppChapterNumberScriptName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppChapterNumberScriptName.Location = new System.Drawing.Point(3, 164);
			this.linkLabelppChapterNumberScriptName.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppChapterNumberScriptName.Name = "linkLabelppChapterNumberScriptName";
			this.linkLabelppChapterNumberScriptName.Padding = new System.Windows.Forms.Padding(6, 0, 0, 0);
			this.linkLabelppChapterNumberScriptName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppChapterNumberScriptName.Size = new System.Drawing.Size(90, 15);
			this.linkLabelppChapterNumberScriptName.TabIndex = 4;
			this.linkLabelppChapterNumberScriptName.Text = "Number Script";
			// 
			// linkLabelppPsalmString
			// 
			this.linkLabelppPsalmString.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppPsalmString.AutoSize = true;
			this.linkLabelppPsalmString.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppPsalmString.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppPsalmString.Location = new System.Drawing.Point(250, 100);
			this.linkLabelppPsalmString.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppPsalmString.Name = "linkLabelppPsalmString";
			this.linkLabelppPsalmString.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppPsalmString.Size = new System.Drawing.Size(70, 15);
			this.linkLabelppPsalmString.TabIndex = 24;
			this.linkLabelppPsalmString.Text = "Psalm Label";
			// 
			// ppVerseFirstInChapterDisplay
			// 
			this.ppVerseFirstInChapterDisplay.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppVerseFirstInChapterDisplay.AutoSize = true;
			this.tableLayoutPanelChapterNumberFormat.SetColumnSpan(this.ppVerseFirstInChapterDisplay, 3);
			this.ppVerseFirstInChapterDisplay.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppVerseFirstInChapterDisplay.Location = new System.Drawing.Point(99, 61);
			this.ppVerseFirstInChapterDisplay.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ppVerseFirstInChapterDisplay.Name = "ppVerseFirstInChapterDisplay";
			this.ppVerseFirstInChapterDisplay.Size = new System.Drawing.Size(151, 19);
		}

		#endregion
	}
}
