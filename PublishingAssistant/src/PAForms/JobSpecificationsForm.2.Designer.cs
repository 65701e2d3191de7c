namespace PublishingAssistant.PAForms
{
    public partial class JobSpecificationsForm : System.Windows.Forms.Form
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponentPart7()
        {
            // 
            // ppTypesetXRefs
            // 
            this.ppTypesetXRefs.Text = "Cross References";
            this.ppTypesetXRefs.CheckedChanged += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // tableLayoutPanelCrossReferences
            // 
            this.tableLayoutPanelCrossReferences.ColumnCount = 3;
            this.tableLayoutPanelCrossReferences.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26F));
            this.tableLayoutPanelCrossReferences.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37F));
            this.tableLayoutPanelCrossReferences.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37F));
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefCallerFontName, 1, 4);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefCallerFontName, 1, 3);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefUseFNoteSequence, 1, 1);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppHideXRefCallee, 1, 5);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefNumbering, 1, 2);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelXRefCallerStyle, 0, 4);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefNumbering, 0, 2);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppMergeFNotesAndXRefs, 0, 7);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefOnNewline, 0, 6);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefCallerSequence, 1, 0);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefCallerSequence, 0, 0);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefCallerFontStyle, 2, 4);
            this.tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefCallerFontStyle, 2, 3);
            this.tableLayoutPanelCrossReferences.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelCrossReferences.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelCrossReferences.Name = "tableLayoutPanelCrossReferences";
            this.tableLayoutPanelCrossReferences.RowCount = 9;
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelCrossReferences.Size = new System.Drawing.Size(392, 235);
            this.tableLayoutPanelCrossReferences.TabIndex = 14;
            // 
            // ppXRefCallerFontName
            // 
            this.ppXRefCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.ppXRefCallerFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppXRefCallerFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.ppXRefCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppXRefCallerFontName.FormattingEnabled = true;
            this.ppXRefCallerFontName.IntegralHeight = false;
            this.ppXRefCallerFontName.Location = new System.Drawing.Point(104, 112);
            this.ppXRefCallerFontName.MaxDropDownItems = 20;
            this.ppXRefCallerFontName.Name = "ppXRefCallerFontName";
            this.ppXRefCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppXRefCallerFontName.Size = new System.Drawing.Size(139, 23);
            this.ppXRefCallerFontName.TabIndex = 64;
            this.ppXRefCallerFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
            // 
            // linkLabelppXRefCallerFontName
            // 
            this.linkLabelppXRefCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelppXRefCallerFontName.AutoSize = true;
            this.linkLabelppXRefCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppXRefCallerFontName.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppXRefCallerFontName.Location = new System.Drawing.Point(104, 89);
            this.linkLabelppXRefCallerFontName.Margin = new System.Windows.Forms.Padding(3);
            this.linkLabelppXRefCallerFontName.Name = "linkLabelppXRefCallerFontName";
            this.linkLabelppXRefCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppXRefCallerFontName.Size = new System.Drawing.Size(69, 15);
            this.linkLabelppXRefCallerFontName.TabIndex = 64;
            this.linkLabelppXRefCallerFontName.Text = "Font Family";
            this.linkLabelppXRefCallerFontName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppXRefUseFNoteSequence
            // 
            this.ppXRefUseFNoteSequence.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppXRefUseFNoteSequence.AutoSize = true;
            this.tableLayoutPanelCrossReferences.SetColumnSpan(this.ppXRefUseFNoteSequence, 2);
            this.ppXRefUseFNoteSequence.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppXRefUseFNoteSequence.Location = new System.Drawing.Point(104, 35);
            this.ppXRefUseFNoteSequence.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ppXRefUseFNoteSequence.Name = "ppXRefUseFNoteSequence";
            this.ppXRefUseFNoteSequence.Size = new System.Drawing.Size(150, 19);
            this.ppXRefUseFNoteSequence.TabIndex = 40;
            this.ppXRefUseFNoteSequence.Text = "Use Footnote Sequence";
            this.ppXRefUseFNoteSequence.UseVisualStyleBackColor = true;
            this.ppXRefUseFNoteSequence.CheckedChanged += new System.EventHandler(this.ppXRefUseFNoteSequence_CheckedChanged);
            // 
            // ppHideXRefCallee
            // 
            this.ppHideXRefCallee.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppHideXRefCallee.AutoSize = true;
            this.ppHideXRefCallee.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHideXRefCallee.Location = new System.Drawing.Point(104, 141);
            this.ppHideXRefCallee.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ppHideXRefCallee.Name = "ppHideXRefCallee";
            this.ppHideXRefCallee.Size = new System.Drawing.Size(91, 19);
            this.ppHideXRefCallee.TabIndex = 35;
            this.ppHideXRefCallee.Text = "Hide Callees";
            this.ppHideXRefCallee.UseVisualStyleBackColor = true;
            // 
            // ppXRefNumbering
            // 
            this.ppXRefNumbering.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.tableLayoutPanelCrossReferences.SetColumnSpan(this.ppXRefNumbering, 2);
            this.ppXRefNumbering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppXRefNumbering.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppXRefNumbering.FormattingEnabled = true;
            this.ppXRefNumbering.Location = new System.Drawing.Point(104, 59);
            this.ppXRefNumbering.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppXRefNumbering.Name = "ppXRefNumbering";
            this.ppXRefNumbering.Size = new System.Drawing.Size(139, 23);
            this.ppXRefNumbering.TabIndex = 34;
            // 
            // linkLabelXRefCallerStyle
            // 
            this.linkLabelXRefCallerStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelXRefCallerStyle.AutoSize = true;
            this.linkLabelXRefCallerStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelXRefCallerStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelXRefCallerStyle.Location = new System.Drawing.Point(33, 116);
            this.linkLabelXRefCallerStyle.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelXRefCallerStyle.Name = "linkLabelXRefCallerStyle";
            this.linkLabelXRefCallerStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelXRefCallerStyle.Size = new System.Drawing.Size(65, 15);
            this.linkLabelXRefCallerStyle.TabIndex = 29;
            this.linkLabelXRefCallerStyle.Text = "Caller Style";
            this.linkLabelXRefCallerStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // linkLabelppXRefNumbering
            // 
            this.linkLabelppXRefNumbering.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppXRefNumbering.AutoSize = true;
            this.linkLabelppXRefNumbering.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppXRefNumbering.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppXRefNumbering.Location = new System.Drawing.Point(20, 63);
            this.linkLabelppXRefNumbering.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppXRefNumbering.Name = "linkLabelppXRefNumbering";
            this.linkLabelppXRefNumbering.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppXRefNumbering.Size = new System.Drawing.Size(78, 15);
            this.linkLabelppXRefNumbering.TabIndex = 28;
            this.linkLabelppXRefNumbering.Text = "Caller Display";
            this.linkLabelppXRefNumbering.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppMergeFNotesAndXRefs
            // 
            this.ppMergeFNotesAndXRefs.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppMergeFNotesAndXRefs.AutoSize = true;
            this.tableLayoutPanelCrossReferences.SetColumnSpan(this.ppMergeFNotesAndXRefs, 2);
            this.ppMergeFNotesAndXRefs.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppMergeFNotesAndXRefs.Location = new System.Drawing.Point(5, 207);
            this.ppMergeFNotesAndXRefs.Margin = new System.Windows.Forms.Padding(5, 0, 3, 0);
            this.ppMergeFNotesAndXRefs.Name = "ppMergeFNotesAndXRefs";
            this.ppMergeFNotesAndXRefs.Size = new System.Drawing.Size(138, 19);
            this.ppMergeFNotesAndXRefs.TabIndex = 10;
            this.ppMergeFNotesAndXRefs.Text = "Blend with Footnotes";
            this.ppMergeFNotesAndXRefs.UseVisualStyleBackColor = true;
            // 
            // ppXRefOnNewline
            // 
            this.ppXRefOnNewline.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppXRefOnNewline.AutoSize = true;
            this.tableLayoutPanelCrossReferences.SetColumnSpan(this.ppXRefOnNewline, 2);
            this.ppXRefOnNewline.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppXRefOnNewline.Location = new System.Drawing.Point(5, 174);
            this.ppXRefOnNewline.Margin = new System.Windows.Forms.Padding(5, 0, 3, 0);
            this.ppXRefOnNewline.Name = "ppXRefOnNewline";
            this.ppXRefOnNewline.Size = new System.Drawing.Size(238, 19);
            this.ppXRefOnNewline.TabIndex = 36;
            this.ppXRefOnNewline.Text = "Start Each Cross Reference on a New Line";
            this.ppXRefOnNewline.UseVisualStyleBackColor = true;
            // 
            // ppXRefCallerSequence
            // 
            this.ppXRefCallerSequence.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelCrossReferences.SetColumnSpan(this.ppXRefCallerSequence, 2);
            this.ppXRefCallerSequence.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppXRefCallerSequence.Location = new System.Drawing.Point(104, 4);
            this.ppXRefCallerSequence.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppXRefCallerSequence.Name = "ppXRefCallerSequence";
            this.ppXRefCallerSequence.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppXRefCallerSequence.Size = new System.Drawing.Size(268, 23);
            this.ppXRefCallerSequence.TabIndex = 37;
            this.ppXRefCallerSequence.Leave += new System.EventHandler(this.CallerSequence_Leave);
            // 
            // linkLabelppXRefCallerSequence
            // 
            this.linkLabelppXRefCallerSequence.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppXRefCallerSequence.AutoSize = true;
            this.linkLabelppXRefCallerSequence.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppXRefCallerSequence.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppXRefCallerSequence.Location = new System.Drawing.Point(56, 8);
            this.linkLabelppXRefCallerSequence.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppXRefCallerSequence.Name = "linkLabelppXRefCallerSequence";
            this.linkLabelppXRefCallerSequence.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppXRefCallerSequence.Size = new System.Drawing.Size(42, 15);
            this.linkLabelppXRefCallerSequence.TabIndex = 33;
            this.linkLabelppXRefCallerSequence.Text = "Callers";
            this.linkLabelppXRefCallerSequence.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppXRefCallerFontStyle
            // 
            this.ppXRefCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppXRefCallerFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppXRefCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppXRefCallerFontStyle.FormattingEnabled = true;
            this.ppXRefCallerFontStyle.Location = new System.Drawing.Point(249, 112);
            this.ppXRefCallerFontStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppXRefCallerFontStyle.Name = "ppXRefCallerFontStyle";
            this.ppXRefCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppXRefCallerFontStyle.Size = new System.Drawing.Size(122, 23);
            this.ppXRefCallerFontStyle.TabIndex = 31;
            // 
            // linkLabelppXRefCallerFontStyle
            // 
            this.linkLabelppXRefCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelppXRefCallerFontStyle.AutoSize = true;
            this.linkLabelppXRefCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppXRefCallerFontStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppXRefCallerFontStyle.Location = new System.Drawing.Point(249, 89);
            this.linkLabelppXRefCallerFontStyle.Margin = new System.Windows.Forms.Padding(3);
            this.linkLabelppXRefCallerFontStyle.Name = "linkLabelppXRefCallerFontStyle";
            this.linkLabelppXRefCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppXRefCallerFontStyle.Size = new System.Drawing.Size(59, 15);
            this.linkLabelppXRefCallerFontStyle.TabIndex = 41;
            this.linkLabelppXRefCallerFontStyle.Text = "Font Style";
            this.linkLabelppXRefCallerFontStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // groupBoxGlossaryWords
            // 
            this.groupBoxGlossaryWords.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxGlossaryWords.Controls.Add(this.tableLayoutPanelGlossaryWords);
            this.groupBoxGlossaryWords.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.groupBoxGlossaryWords.Location = new System.Drawing.Point(416, 271);
            this.groupBoxGlossaryWords.Name = "groupBoxGlossaryWords";
            this.groupBoxGlossaryWords.Size = new System.Drawing.Size(398, 118);
            this.groupBoxGlossaryWords.TabIndex = 13;
            this.groupBoxGlossaryWords.TabStop = false;
            this.groupBoxGlossaryWords.Text = "Glossary Words";
            // 
            // tableLayoutPanelGlossaryWords
            // 
            this.tableLayoutPanelGlossaryWords.ColumnCount = 5;
            this.tableLayoutPanelGlossaryWords.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26F));
            this.tableLayoutPanelGlossaryWords.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12F));
            this.tableLayoutPanelGlossaryWords.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13F));
            this.tableLayoutPanelGlossaryWords.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12F));
            this.tableLayoutPanelGlossaryWords.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37F));
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCallerFontName, 1, 1);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCallerFontName, 1, 2);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCallerFontStyle, 4, 1);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCaller, 0, 0);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelGlossaryCallerStyle, 0, 2);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCallerAfter, 3, 0);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCallerAfter, 2, 0);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCaller, 1, 0);
            this.tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCallerFontStyle, 4, 2);
            this.tableLayoutPanelGlossaryWords.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelGlossaryWords.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelGlossaryWords.Name = "tableLayoutPanelGlossaryWords";
            this.tableLayoutPanelGlossaryWords.RowCount = 4;
            this.tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this.tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelGlossaryWords.Size = new System.Drawing.Size(392, 96);
            this.tableLayoutPanelGlossaryWords.TabIndex = 0;
            // 
            // linkLabelppGlossaryCallerFontName
            // 
            this.linkLabelppGlossaryCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelppGlossaryCallerFontName.AutoSize = true;
            this.tableLayoutPanelGlossaryWords.SetColumnSpan(this.linkLabelppGlossaryCallerFontName, 3);
            this.linkLabelppGlossaryCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppGlossaryCallerFontName.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppGlossaryCallerFontName.Location = new System.Drawing.Point(104, 37);
            this.linkLabelppGlossaryCallerFontName.Margin = new System.Windows.Forms.Padding(3);
            this.linkLabelppGlossaryCallerFontName.Name = "linkLabelppGlossaryCallerFontName";
            this.linkLabelppGlossaryCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppGlossaryCallerFontName.Size = new System.Drawing.Size(69, 15);
            this.linkLabelppGlossaryCallerFontName.TabIndex = 64;
            this.linkLabelppGlossaryCallerFontName.Text = "Font Family";
            this.linkLabelppGlossaryCallerFontName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppGlossaryCallerFontName
            // 
            this.ppGlossaryCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.tableLayoutPanelGlossaryWords.SetColumnSpan(this.ppGlossaryCallerFontName, 3);
            this.ppGlossaryCallerFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppGlossaryCallerFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.ppGlossaryCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppGlossaryCallerFontName.FormattingEnabled = true;
            this.ppGlossaryCallerFontName.IntegralHeight = false;
            this.ppGlossaryCallerFontName.Location = new System.Drawing.Point(104, 60);
            this.ppGlossaryCallerFontName.MaxDropDownItems = 20;
            this.ppGlossaryCallerFontName.Name = "ppGlossaryCallerFontName";
            this.ppGlossaryCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppGlossaryCallerFontName.Size = new System.Drawing.Size(138, 23);
            this.ppGlossaryCallerFontName.TabIndex = 64;
            this.ppGlossaryCallerFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
            // 
            // linkLabelppGlossaryCallerFontStyle
            // 
            this.linkLabelppGlossaryCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelppGlossaryCallerFontStyle.AutoSize = true;
            this.linkLabelppGlossaryCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppGlossaryCallerFontStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppGlossaryCallerFontStyle.Location = new System.Drawing.Point(248, 37);
            this.linkLabelppGlossaryCallerFontStyle.Margin = new System.Windows.Forms.Padding(3);
            this.linkLabelppGlossaryCallerFontStyle.Name = "linkLabelppGlossaryCallerFontStyle";
            this.linkLabelppGlossaryCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppGlossaryCallerFontStyle.Size = new System.Drawing.Size(59, 15);
            this.linkLabelppGlossaryCallerFontStyle.TabIndex = 64;
            this.linkLabelppGlossaryCallerFontStyle.Text = "Font Style";
            this.linkLabelppGlossaryCallerFontStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // linkLabelppGlossaryCaller
            // 
            this.linkLabelppGlossaryCaller.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppGlossaryCaller.AutoSize = true;
            this.linkLabelppGlossaryCaller.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppGlossaryCaller.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppGlossaryCaller.Location = new System.Drawing.Point(24, 11);
            this.linkLabelppGlossaryCaller.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppGlossaryCaller.Name = "linkLabelppGlossaryCaller";
            this.linkLabelppGlossaryCaller.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppGlossaryCaller.Size = new System.Drawing.Size(74, 15);
            this.linkLabelppGlossaryCaller.TabIndex = 14;
            this.linkLabelppGlossaryCaller.Text = "Caller Before";
            // 
            // linkLabelGlossaryCallerStyle
            // 
            this.linkLabelGlossaryCallerStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelGlossaryCallerStyle.AutoSize = true;
            this.linkLabelGlossaryCallerStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelGlossaryCallerStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelGlossaryCallerStyle.Location = new System.Drawing.Point(33, 64);
            this.linkLabelGlossaryCallerStyle.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelGlossaryCallerStyle.Name = "linkLabelGlossaryCallerStyle";
            this.linkLabelGlossaryCallerStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelGlossaryCallerStyle.Size = new System.Drawing.Size(65, 15);
            this.linkLabelGlossaryCallerStyle.TabIndex = 13;
            this.linkLabelGlossaryCallerStyle.Text = "Caller Style";
            this.linkLabelGlossaryCallerStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppGlossaryCallerAfter
            // 
            this.ppGlossaryCallerAfter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppGlossaryCallerAfter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppGlossaryCallerAfter.Location = new System.Drawing.Point(201, 7);
            this.ppGlossaryCallerAfter.Name = "ppGlossaryCallerAfter";
            this.ppGlossaryCallerAfter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppGlossaryCallerAfter.Size = new System.Drawing.Size(30, 23);
            this.ppGlossaryCallerAfter.TabIndex = 17;
            // 
            // linkLabelppGlossaryCallerAfter
            // 
            this.linkLabelppGlossaryCallerAfter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppGlossaryCallerAfter.AutoSize = true;
            this.linkLabelppGlossaryCallerAfter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppGlossaryCallerAfter.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppGlossaryCallerAfter.Location = new System.Drawing.Point(162, 11);
            this.linkLabelppGlossaryCallerAfter.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppGlossaryCallerAfter.Name = "linkLabelppGlossaryCallerAfter";
            this.linkLabelppGlossaryCallerAfter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppGlossaryCallerAfter.Size = new System.Drawing.Size(33, 15);
            this.linkLabelppGlossaryCallerAfter.TabIndex = 18;
            this.linkLabelppGlossaryCallerAfter.Text = "After";
            // 
            // ppGlossaryCaller
            // 
            this.ppGlossaryCaller.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppGlossaryCaller.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppGlossaryCaller.Location = new System.Drawing.Point(104, 7);
            this.ppGlossaryCaller.Name = "ppGlossaryCaller";
            this.ppGlossaryCaller.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppGlossaryCaller.Size = new System.Drawing.Size(30, 23);
            this.ppGlossaryCaller.TabIndex = 16;
            this.ppGlossaryCaller.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // ppGlossaryCallerFontStyle
            // 
            this.ppGlossaryCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppGlossaryCallerFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppGlossaryCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppGlossaryCallerFontStyle.FormattingEnabled = true;
            this.ppGlossaryCallerFontStyle.Location = new System.Drawing.Point(248, 60);
            this.ppGlossaryCallerFontStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppGlossaryCallerFontStyle.Name = "ppGlossaryCallerFontStyle";
            this.ppGlossaryCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppGlossaryCallerFontStyle.Size = new System.Drawing.Size(124, 23);
            this.ppGlossaryCallerFontStyle.TabIndex = 15;
            // 
            // groupBoxNoteFrame
            // 
            this.groupBoxNoteFrame.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelFootnotesXRefs.SetColumnSpan(this.groupBoxNoteFrame, 3);
            this.groupBoxNoteFrame.Controls.Add(this.tableLayoutPanelNoteFrame);
            this.groupBoxNoteFrame.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxNoteFrame.Location = new System.Drawing.Point(3, 400);
            this.groupBoxNoteFrame.Name = "groupBoxNoteFrame";
            this.groupBoxNoteFrame.Size = new System.Drawing.Size(811, 117);
            this.groupBoxNoteFrame.TabIndex = 15;
            this.groupBoxNoteFrame.TabStop = false;
            this.groupBoxNoteFrame.Text = "Notes Frame";
            // 
            // tableLayoutPanelNoteFrame
            // 
            this.tableLayoutPanelNoteFrame.ColumnCount = 3;
            this.tableLayoutPanelNoteFrame.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanelNoteFrame.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelNoteFrame.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.66666F));
            this.tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteFrameStyle, 1, 0);
            this.tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteGutterRule, 1, 2);
            this.tableLayoutPanelNoteFrame.Controls.Add(this.linkLabelppNoteFrameGutterWidth, 0, 1);
            this.tableLayoutPanelNoteFrame.Controls.Add(this.ppSpaceBetweenFNoteAndXRef, 2, 1);
            this.tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteFrameGutterWidth, 1, 1);
            this.tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteRule, 2, 0);
            this.tableLayoutPanelNoteFrame.Controls.Add(this.linkLabelppNoteFrameStyle, 0, 0);
            this.tableLayoutPanelNoteFrame.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelNoteFrame.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelNoteFrame.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelNoteFrame.Name = "tableLayoutPanelNoteFrame";
            this.tableLayoutPanelNoteFrame.RowCount = 4;
            this.tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this.tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelNoteFrame.Size = new System.Drawing.Size(805, 95);
            this.tableLayoutPanelNoteFrame.TabIndex = 14;
            // 
            // ppNoteFrameStyle
            // 
            this.ppNoteFrameStyle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppNoteFrameStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppNoteFrameStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppNoteFrameStyle.FormattingEnabled = true;
            this.ppNoteFrameStyle.Location = new System.Drawing.Point(52, 7);
            this.ppNoteFrameStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppNoteFrameStyle.Name = "ppNoteFrameStyle";
            this.ppNoteFrameStyle.Size = new System.Drawing.Size(229, 23);
            this.ppNoteFrameStyle.TabIndex = 25;
            this.ppNoteFrameStyle.SelectedIndexChanged += new System.EventHandler(this.ppNoteFrameStyle_SelectedIndexChanged);
            // 
            // ppNoteGutterRule
            // 
            this.ppNoteGutterRule.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppNoteGutterRule.AutoSize = true;
            this.ppNoteGutterRule.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppNoteGutterRule.Location = new System.Drawing.Point(52, 67);
            this.ppNoteGutterRule.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ppNoteGutterRule.Name = "ppNoteGutterRule";
            this.ppNoteGutterRule.Size = new System.Drawing.Size(98, 19);
            this.ppNoteGutterRule.TabIndex = 29;
            this.ppNoteGutterRule.Text = "Rule in Gutter";
            this.ppNoteGutterRule.UseVisualStyleBackColor = true;
            // 
            // linkLabelppNoteFrameGutterWidth
            // 
            this.linkLabelppNoteFrameGutterWidth.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppNoteFrameGutterWidth.AutoSize = true;
            this.linkLabelppNoteFrameGutterWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppNoteFrameGutterWidth.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppNoteFrameGutterWidth.Location = new System.Drawing.Point(6, 42);
            this.linkLabelppNoteFrameGutterWidth.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppNoteFrameGutterWidth.Name = "linkLabelppNoteFrameGutterWidth";
            this.linkLabelppNoteFrameGutterWidth.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppNoteFrameGutterWidth.Size = new System.Drawing.Size(40, 15);
            this.linkLabelppNoteFrameGutterWidth.TabIndex = 23;
            this.linkLabelppNoteFrameGutterWidth.Text = "Gutter";
            this.linkLabelppNoteFrameGutterWidth.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppSpaceBetweenFNoteAndXRef
            // 
            this.ppSpaceBetweenFNoteAndXRef.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppSpaceBetweenFNoteAndXRef.AutoSize = true;
            this.ppSpaceBetweenFNoteAndXRef.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppSpaceBetweenFNoteAndXRef.Location = new System.Drawing.Point(304, 42);
            this.ppSpaceBetweenFNoteAndXRef.Name = "ppSpaceBetweenFNoteAndXRef";
            this.ppSpaceBetweenFNoteAndXRef.Size = new System.Drawing.Size(276, 19);
            this.ppSpaceBetweenFNoteAndXRef.TabIndex = 35;
            this.ppSpaceBetweenFNoteAndXRef.Text = "Space Between Footnotes and Cross References";
            this.ppSpaceBetweenFNoteAndXRef.UseVisualStyleBackColor = true;
            // 
            // ppNoteFrameGutterWidth
            // 
            this.ppNoteFrameGutterWidth.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppNoteFrameGutterWidth.BackColor = System.Drawing.Color.White;
            this.ppNoteFrameGutterWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppNoteFrameGutterWidth.ForeColor = System.Drawing.Color.Black;
            this.ppNoteFrameGutterWidth.Location = new System.Drawing.Point(52, 38);
            this.ppNoteFrameGutterWidth.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppNoteFrameGutterWidth.Name = "ppNoteFrameGutterWidth";
            this.ppNoteFrameGutterWidth.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppNoteFrameGutterWidth.Size = new System.Drawing.Size(90, 23);
            this.ppNoteFrameGutterWidth.TabIndex = 28;
            this.ppNoteFrameGutterWidth.Text = "0";
            this.ppNoteFrameGutterWidth.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppNoteRule
            // 
            this.ppNoteRule.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppNoteRule.AutoSize = true;
            this.ppNoteRule.Checked = true;
            this.ppNoteRule.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ppNoteRule.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppNoteRule.Location = new System.Drawing.Point(304, 11);
            this.ppNoteRule.Name = "ppNoteRule";
            this.ppNoteRule.Size = new System.Drawing.Size(184, 19);
            this.ppNoteRule.TabIndex = 0;
            this.ppNoteRule.Text = "Rule Between Body and Notes";
            this.ppNoteRule.UseVisualStyleBackColor = true;
            // 
            // linkLabelppNoteFrameStyle
            // 
            this.linkLabelppNoteFrameStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppNoteFrameStyle.AutoSize = true;
            this.linkLabelppNoteFrameStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppNoteFrameStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppNoteFrameStyle.Location = new System.Drawing.Point(3, 11);
            this.linkLabelppNoteFrameStyle.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppNoteFrameStyle.Name = "linkLabelppNoteFrameStyle";
            this.linkLabelppNoteFrameStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppNoteFrameStyle.Size = new System.Drawing.Size(43, 15);
            this.linkLabelppNoteFrameStyle.TabIndex = 23;
            this.linkLabelppNoteFrameStyle.Text = "Layout";
            this.linkLabelppNoteFrameStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tabPageCustomLayout
            // 
            this.tabPageCustomLayout.BackColor = System.Drawing.Color.Transparent;
            this.tabPageCustomLayout.Controls.Add(this.tableLayoutPanelCustomLayout);
            this.tabPageCustomLayout.Location = new System.Drawing.Point(124, 4);
            this.tabPageCustomLayout.Name = "tabPageCustomLayout";
            this.tabPageCustomLayout.Padding = new System.Windows.Forms.Padding(21, 11, 19, 3);
            this.tabPageCustomLayout.Size = new System.Drawing.Size(857, 582);
            this.tabPageCustomLayout.TabIndex = 8;
            this.tabPageCustomLayout.Text = "Extended Notes";
            this.tabPageCustomLayout.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanelCustomLayout
            // 
            this.tableLayoutPanelCustomLayout.ColumnCount = 3;
            this.tableLayoutPanelCustomLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelCustomLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10F));
            this.tableLayoutPanelCustomLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelCustomLayout.Controls.Add(this.groupBoxNoteCategories, 0, 2);
            this.tableLayoutPanelCustomLayout.Controls.Add(this.groupBoxExtendedNotes, 0, 0);
            this.tableLayoutPanelCustomLayout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelCustomLayout.Location = new System.Drawing.Point(21, 11);
            this.tableLayoutPanelCustomLayout.Name = "tableLayoutPanelCustomLayout";
            this.tableLayoutPanelCustomLayout.RowCount = 4;
            this.tableLayoutPanelCustomLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 230F));
            this.tableLayoutPanelCustomLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5F));
            this.tableLayoutPanelCustomLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 328F));
            this.tableLayoutPanelCustomLayout.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelCustomLayout.Size = new System.Drawing.Size(817, 568);
            this.tableLayoutPanelCustomLayout.TabIndex = 0;
            // 
            // groupBoxNoteCategories
            // 
            this.groupBoxNoteCategories.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelCustomLayout.SetColumnSpan(this.groupBoxNoteCategories, 3);
            this.groupBoxNoteCategories.Controls.Add(this.tableLayoutPanelNoteCategories);
            this.groupBoxNoteCategories.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxNoteCategories.Location = new System.Drawing.Point(3, 238);
            this.groupBoxNoteCategories.Name = "groupBoxNoteCategories";
            this.groupBoxNoteCategories.Size = new System.Drawing.Size(811, 322);
            this.groupBoxNoteCategories.TabIndex = 1007;
            this.groupBoxNoteCategories.TabStop = false;
            this.groupBoxNoteCategories.Text = "Note Category Features";
            // 
            // tableLayoutPanelNoteCategories
            // 
            this.tableLayoutPanelNoteCategories.ColumnCount = 1;
            this.tableLayoutPanelNoteCategories.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelNoteCategories.Controls.Add(this.uiNoteCategoryHeadersTableLayoutPanel, 0, 0);
            this.tableLayoutPanelNoteCategories.Controls.Add(this.flowLayoutPanelCategories, 0, 1);
            this.tableLayoutPanelNoteCategories.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelNoteCategories.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelNoteCategories.Name = "tableLayoutPanelNoteCategories";
            this.tableLayoutPanelNoteCategories.RowCount = 2;
            this.tableLayoutPanelNoteCategories.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10F));
            this.tableLayoutPanelNoteCategories.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 90F));
            this.tableLayoutPanelNoteCategories.Size = new System.Drawing.Size(805, 300);
            this.tableLayoutPanelNoteCategories.TabIndex = 0;
            // 
            // uiNoteCategoryHeadersTableLayoutPanel
            // 
            this.uiNoteCategoryHeadersTableLayoutPanel.ColumnCount = 4;
            this.uiNoteCategoryHeadersTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.uiNoteCategoryHeadersTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22F));
            this.uiNoteCategoryHeadersTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28F));
            this.uiNoteCategoryHeadersTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.uiNoteCategoryHeadersTableLayoutPanel.Controls.Add(this.linkLabelCatName, 0, 0);
            this.uiNoteCategoryHeadersTableLayoutPanel.Controls.Add(this.linkLabelCatStyles, 1, 0);
            this.uiNoteCategoryHeadersTableLayoutPanel.Controls.Add(this.linkLabelImagePlacement, 2, 0);
            this.uiNoteCategoryHeadersTableLayoutPanel.Controls.Add(this.linkLabelCatImage, 3, 0);
            this.uiNoteCategoryHeadersTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiNoteCategoryHeadersTableLayoutPanel.Location = new System.Drawing.Point(30, 0);
            this.uiNoteCategoryHeadersTableLayoutPanel.Margin = new System.Windows.Forms.Padding(30, 0, 0, 0);
            this.uiNoteCategoryHeadersTableLayoutPanel.Name = "uiNoteCategoryHeadersTableLayoutPanel";
            this.uiNoteCategoryHeadersTableLayoutPanel.RowCount = 1;
            this.uiNoteCategoryHeadersTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.uiNoteCategoryHeadersTableLayoutPanel.Size = new System.Drawing.Size(775, 30);
            this.uiNoteCategoryHeadersTableLayoutPanel.TabIndex = 0;
            // 
            // linkLabelCatName
            // 
            this.linkLabelCatName.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.linkLabelCatName.AutoSize = true;
            this.linkLabelCatName.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelCatName.ForeColor = System.Drawing.Color.Black;
            this.linkLabelCatName.Location = new System.Drawing.Point(3, 7);
            this.linkLabelCatName.Margin = new System.Windows.Forms.Padding(3, 0, 10, 0);
            this.linkLabelCatName.Name = "linkLabelCatName";
            this.linkLabelCatName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelCatName.Size = new System.Drawing.Size(90, 15);
            this.linkLabelCatName.TabIndex = 16;
            this.linkLabelCatName.Text = "Category Name";
            // 
            // linkLabelCatStyles
            // 
            this.linkLabelCatStyles.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.linkLabelCatStyles.AutoSize = true;
            this.linkLabelCatStyles.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelCatStyles.ForeColor = System.Drawing.Color.Black;
            this.linkLabelCatStyles.Location = new System.Drawing.Point(196, 7);
            this.linkLabelCatStyles.Margin = new System.Windows.Forms.Padding(3, 0, 10, 0);
            this.linkLabelCatStyles.Name = "linkLabelCatStyles";
            this.linkLabelCatStyles.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelCatStyles.Size = new System.Drawing.Size(132, 15);
            this.linkLabelCatStyles.TabIndex = 14;
            this.linkLabelCatStyles.Text = "Category Specific Styles";
            // 
            // linkLabelImagePlacement
            // 
            this.linkLabelImagePlacement.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.linkLabelImagePlacement.AutoSize = true;
            this.linkLabelImagePlacement.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelImagePlacement.ForeColor = System.Drawing.Color.Black;
            this.linkLabelImagePlacement.Location = new System.Drawing.Point(366, 7);
            this.linkLabelImagePlacement.Margin = new System.Windows.Forms.Padding(3, 0, 10, 0);
            this.linkLabelImagePlacement.Name = "linkLabelImagePlacement";
            this.linkLabelImagePlacement.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelImagePlacement.Size = new System.Drawing.Size(134, 15);
            this.linkLabelImagePlacement.TabIndex = 15;
            this.linkLabelImagePlacement.Text = "Image Placement / Type";
            // 
            // linkLabelCatImage
            // 
            this.linkLabelCatImage.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.linkLabelCatImage.AutoSize = true;
            this.linkLabelCatImage.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelCatImage.ForeColor = System.Drawing.Color.Black;
            this.linkLabelCatImage.Location = new System.Drawing.Point(583, 7);
            this.linkLabelCatImage.Margin = new System.Windows.Forms.Padding(3, 0, 10, 0);
            this.linkLabelCatImage.Name = "linkLabelCatImage";
            this.linkLabelCatImage.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelCatImage.Size = new System.Drawing.Size(74, 15);
            this.linkLabelCatImage.TabIndex = 13;
            this.linkLabelCatImage.Text = "Select Image";
            // 
            // flowLayoutPanelCategories
            // 
            this.flowLayoutPanelCategories.AutoScroll = true;
            this.flowLayoutPanelCategories.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanelCategories.Location = new System.Drawing.Point(0, 30);
            this.flowLayoutPanelCategories.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanelCategories.Name = "flowLayoutPanelCategories";
            this.flowLayoutPanelCategories.Size = new System.Drawing.Size(805, 270);
            this.flowLayoutPanelCategories.TabIndex = 1006;
            // 
            // groupBoxExtendedNotes
            // 
            this.groupBoxExtendedNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxExtendedNotes.Controls.Add(this.tableLayoutPanelExtendedNotes);
            this.groupBoxExtendedNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxExtendedNotes.Location = new System.Drawing.Point(3, 5);
            this.groupBoxExtendedNotes.Margin = new System.Windows.Forms.Padding(3, 5, 3, 3);
            this.groupBoxExtendedNotes.Name = "groupBoxExtendedNotes";
            this.groupBoxExtendedNotes.Size = new System.Drawing.Size(397, 222);
            this.groupBoxExtendedNotes.TabIndex = 999;
            this.groupBoxExtendedNotes.TabStop = false;
            this.groupBoxExtendedNotes.Text = "Extended Notes";
            // 
            // tableLayoutPanelExtendedNotes
            // 
            this.tableLayoutPanelExtendedNotes.ColumnCount = 3;
            this.tableLayoutPanelExtendedNotes.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26F));
            this.tableLayoutPanelExtendedNotes.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37F));
            this.tableLayoutPanelExtendedNotes.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37F));
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.ppEFNoteIncludeReference, 0, 6);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.linkLabelppEFNoteNumbering, 0, 1);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.ppEFNoteNumbering, 1, 1);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.ppEFNoteCallerSequence, 1, 0);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.linkLabelppEFNoteCallerSequence, 0, 0);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.linkLabelEFNoteCallerStyle, 0, 3);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.ppHideEFNoteCallee, 1, 5);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.ppEFNoteCallerFontStyle, 2, 3);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.linkLabelppEFNoteCallerFontName, 1, 2);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.linkLabelppEFNoteCallerFontStyle, 2, 2);
            this.tableLayoutPanelExtendedNotes.Controls.Add(this.ppEFNoteCallerFontName, 1, 3);
            this.tableLayoutPanelExtendedNotes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelExtendedNotes.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelExtendedNotes.Name = "tableLayoutPanelExtendedNotes";
            this.tableLayoutPanelExtendedNotes.RowCount = 7;
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelExtendedNotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelExtendedNotes.Size = new System.Drawing.Size(391, 200);
            this.tableLayoutPanelExtendedNotes.TabIndex = 0;
            // 
            // ppEFNoteIncludeReference
            // 
            this.ppEFNoteIncludeReference.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppEFNoteIncludeReference.AutoSize = true;
            this.ppEFNoteIncludeReference.Checked = true;
            this.ppEFNoteIncludeReference.CheckState = System.Windows.Forms.CheckState.Checked;
            this.tableLayoutPanelExtendedNotes.SetColumnSpan(this.ppEFNoteIncludeReference, 2);
            this.ppEFNoteIncludeReference.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppEFNoteIncludeReference.Location = new System.Drawing.Point(3, 181);
            this.ppEFNoteIncludeReference.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ppEFNoteIncludeReference.Name = "ppEFNoteIncludeReference";
            this.ppEFNoteIncludeReference.Size = new System.Drawing.Size(156, 19);
            this.ppEFNoteIncludeReference.TabIndex = 1005;
            this.ppEFNoteIncludeReference.Text = "Include Origin Reference";
            this.ppEFNoteIncludeReference.UseVisualStyleBackColor = true;
            // 
            // linkLabelppEFNoteNumbering
            // 
            this.linkLabelppEFNoteNumbering.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppEFNoteNumbering.AutoSize = true;
            this.linkLabelppEFNoteNumbering.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppEFNoteNumbering.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppEFNoteNumbering.Location = new System.Drawing.Point(20, 40);
            this.linkLabelppEFNoteNumbering.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppEFNoteNumbering.Name = "linkLabelppEFNoteNumbering";
            this.linkLabelppEFNoteNumbering.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppEFNoteNumbering.Size = new System.Drawing.Size(78, 15);
            this.linkLabelppEFNoteNumbering.TabIndex = 65;
            this.linkLabelppEFNoteNumbering.Text = "Caller Display";
            this.linkLabelppEFNoteNumbering.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppEFNoteNumbering
            // 
            this.ppEFNoteNumbering.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.tableLayoutPanelExtendedNotes.SetColumnSpan(this.ppEFNoteNumbering, 2);
            this.ppEFNoteNumbering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppEFNoteNumbering.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppEFNoteNumbering.FormattingEnabled = true;
            this.ppEFNoteNumbering.Location = new System.Drawing.Point(104, 36);
            this.ppEFNoteNumbering.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppEFNoteNumbering.Name = "ppEFNoteNumbering";
            this.ppEFNoteNumbering.Size = new System.Drawing.Size(139, 23);
            this.ppEFNoteNumbering.TabIndex = 1002;
            // 
            // ppEFNoteCallerSequence
            // 
            this.ppEFNoteCallerSequence.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelExtendedNotes.SetColumnSpan(this.ppEFNoteCallerSequence, 2);
            this.ppEFNoteCallerSequence.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppEFNoteCallerSequence.Location = new System.Drawing.Point(104, 4);
            this.ppEFNoteCallerSequence.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppEFNoteCallerSequence.Name = "ppEFNoteCallerSequence";
            this.ppEFNoteCallerSequence.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppEFNoteCallerSequence.Size = new System.Drawing.Size(267, 23);
            this.ppEFNoteCallerSequence.TabIndex = 1001;
            this.ppEFNoteCallerSequence.Leave += new System.EventHandler(this.CallerSequence_Leave);
            // 
            // linkLabelppEFNoteCallerSequence
            // 
            this.linkLabelppEFNoteCallerSequence.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppEFNoteCallerSequence.AutoSize = true;
            this.linkLabelppEFNoteCallerSequence.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppEFNoteCallerSequence.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppEFNoteCallerSequence.Location = new System.Drawing.Point(56, 8);
            this.linkLabelppEFNoteCallerSequence.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelppEFNoteCallerSequence.Name = "linkLabelppEFNoteCallerSequence";
            this.linkLabelppEFNoteCallerSequence.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppEFNoteCallerSequence.Size = new System.Drawing.Size(42, 15);
            this.linkLabelppEFNoteCallerSequence.TabIndex = 70;
            this.linkLabelppEFNoteCallerSequence.Text = "Callers";
            // 
            // linkLabelEFNoteCallerStyle
            // 
            this.linkLabelEFNoteCallerStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelEFNoteCallerStyle.AutoSize = true;
            this.linkLabelEFNoteCallerStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelEFNoteCallerStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelEFNoteCallerStyle.Location = new System.Drawing.Point(33, 93);
            this.linkLabelEFNoteCallerStyle.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
            this.linkLabelEFNoteCallerStyle.Name = "linkLabelEFNoteCallerStyle";
            this.linkLabelEFNoteCallerStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelEFNoteCallerStyle.Size = new System.Drawing.Size(65, 15);
            this.linkLabelEFNoteCallerStyle.TabIndex = 72;
            this.linkLabelEFNoteCallerStyle.Text = "Caller Style";
            // 
            // ppHideEFNoteCallee
            // 
            this.ppHideEFNoteCallee.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppHideEFNoteCallee.AutoSize = true;
            this.ppHideEFNoteCallee.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHideEFNoteCallee.Location = new System.Drawing.Point(104, 151);
            this.ppHideEFNoteCallee.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ppHideEFNoteCallee.Name = "ppHideEFNoteCallee";
            this.ppHideEFNoteCallee.Size = new System.Drawing.Size(91, 19);
            this.ppHideEFNoteCallee.TabIndex = 1004;
            this.ppHideEFNoteCallee.Text = "Hide Callees";
            this.ppHideEFNoteCallee.UseVisualStyleBackColor = true;
            // 
            // ppEFNoteCallerFontStyle
            // 
            this.ppEFNoteCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppEFNoteCallerFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppEFNoteCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppEFNoteCallerFontStyle.FormattingEnabled = true;
            this.ppEFNoteCallerFontStyle.Location = new System.Drawing.Point(248, 89);
            this.ppEFNoteCallerFontStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppEFNoteCallerFontStyle.Name = "ppEFNoteCallerFontStyle";
            this.ppEFNoteCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppEFNoteCallerFontStyle.Size = new System.Drawing.Size(123, 23);
            this.ppEFNoteCallerFontStyle.TabIndex = 1003;
            // 
            // linkLabelppEFNoteCallerFontName
            // 
            this.linkLabelppEFNoteCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelppEFNoteCallerFontName.AutoSize = true;
            this.linkLabelppEFNoteCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppEFNoteCallerFontName.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppEFNoteCallerFontName.Location = new System.Drawing.Point(104, 66);
            this.linkLabelppEFNoteCallerFontName.Margin = new System.Windows.Forms.Padding(3);
        }

        #endregion
    }
}
