#pragma warning disable 1591

namespace PublishingAssistant.PAForms
{
	partial class JobSpecificationsForm
	{
		private void InitializeComponentPart8()
		{
			this.linkLabelppEFNoteCallerFontName.Name = "linkLabelppEFNoteCallerFontName";
			this.linkLabelppEFNoteCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppEFNoteCallerFontName.Size = new System.Drawing.Size(69, 15);
			this.linkLabelppEFNoteCallerFontName.TabIndex = 1006;
			this.linkLabelppEFNoteCallerFontName.Text = "Font Family";
			this.linkLabelppEFNoteCallerFontName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppEFNoteCallerFontStyle
			// 
			this.linkLabelppEFNoteCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.linkLabelppEFNoteCallerFontStyle.AutoSize = true;
			this.linkLabelppEFNoteCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppEFNoteCallerFontStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppEFNoteCallerFontStyle.Location = new System.Drawing.Point(248, 66);
			this.linkLabelppEFNoteCallerFontStyle.Margin = new System.Windows.Forms.Padding(3);
			this.linkLabelppEFNoteCallerFontStyle.Name = "linkLabelppEFNoteCallerFontStyle";
			this.linkLabelppEFNoteCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppEFNoteCallerFontStyle.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppEFNoteCallerFontStyle.TabIndex = 1007;
			this.linkLabelppEFNoteCallerFontStyle.Text = "Font Style";
			this.linkLabelppEFNoteCallerFontStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppEFNoteCallerFontName
			// 
			this.ppEFNoteCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppEFNoteCallerFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppEFNoteCallerFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppEFNoteCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppEFNoteCallerFontName.FormattingEnabled = true;
			this.ppEFNoteCallerFontName.IntegralHeight = false;
			this.ppEFNoteCallerFontName.Location = new System.Drawing.Point(104, 89);
			this.ppEFNoteCallerFontName.MaxDropDownItems = 20;
			this.ppEFNoteCallerFontName.Name = "ppEFNoteCallerFontName";
			this.ppEFNoteCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppEFNoteCallerFontName.Size = new System.Drawing.Size(138, 23);
			this.ppEFNoteCallerFontName.TabIndex = 1008;
			this.ppEFNoteCallerFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			// 
			// tabPageTextFormat
			// 
			this.tabPageTextFormat.BackColor = System.Drawing.Color.Transparent;
			this.tabPageTextFormat.Controls.Add(this.tableLayoutPanelTextFormat);
			this.tabPageTextFormat.Location = new System.Drawing.Point(124, 4);
			this.tabPageTextFormat.Name = "tabPageTextFormat";
			this.tabPageTextFormat.Padding = new System.Windows.Forms.Padding(21, 11, 19, 3);
			this.tabPageTextFormat.Size = new System.Drawing.Size(857, 582);
			this.tabPageTextFormat.TabIndex = 4;
			this.tabPageTextFormat.Text = "Text Format";
			this.tabPageTextFormat.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelTextFormat
			// 
			this.tableLayoutPanelTextFormat.ColumnCount = 3;
			this.tableLayoutPanelTextFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelTextFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.tableLayoutPanelTextFormat.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelTextFormat.Controls.Add(this.tableLayoutPanelMiscellaneous, 2, 0);
			this.tableLayoutPanelTextFormat.Controls.Add(this.groupBoxME, 2, 2);
			this.tableLayoutPanelTextFormat.Controls.Add(this.groupBoxWordAndLetterSpacing, 0, 0);
			this.tableLayoutPanelTextFormat.Controls.Add(this.groupBoxHyphenation, 0, 2);
			this.tableLayoutPanelTextFormat.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelTextFormat.Location = new System.Drawing.Point(21, 11);
			this.tableLayoutPanelTextFormat.Name = "tableLayoutPanelTextFormat";
			this.tableLayoutPanelTextFormat.RowCount = 4;
			this.tableLayoutPanelTextFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 226F));
			this.tableLayoutPanelTextFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.tableLayoutPanelTextFormat.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 264F));
			this.tableLayoutPanelTextFormat.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelTextFormat.Size = new System.Drawing.Size(817, 568);
			this.tableLayoutPanelTextFormat.TabIndex = 0;
			// 
			// tableLayoutPanelMiscellaneous
			// 
			this.tableLayoutPanelMiscellaneous.ColumnCount = 2;
			this.tableLayoutPanelMiscellaneous.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelMiscellaneous.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelMiscellaneous.Controls.Add(this.ppNRComposer, 1, 1);
			this.tableLayoutPanelMiscellaneous.Controls.Add(this.linkLabelppNRComposer, 0, 1);
			this.tableLayoutPanelMiscellaneous.Controls.Add(this.ppOMA, 0, 3);
			this.tableLayoutPanelMiscellaneous.Controls.Add(this.ppDisable1stParaIndent, 0, 4);
			this.tableLayoutPanelMiscellaneous.Controls.Add(this.ppHarfBuzz, 1, 2);
			this.tableLayoutPanelMiscellaneous.Controls.Add(this.linkLabelppLanguage, 0, 0);
			this.tableLayoutPanelMiscellaneous.Controls.Add(this.ppLanguage, 1, 0);
			this.tableLayoutPanelMiscellaneous.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelMiscellaneous.Location = new System.Drawing.Point(416, 3);
			this.tableLayoutPanelMiscellaneous.Name = "tableLayoutPanelMiscellaneous";
			this.tableLayoutPanelMiscellaneous.RowCount = 6;
			this.tableLayoutPanelMiscellaneous.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45F));
			this.tableLayoutPanelMiscellaneous.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			this.tableLayoutPanelMiscellaneous.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
			this.tableLayoutPanelMiscellaneous.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37F));
			this.tableLayoutPanelMiscellaneous.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			this.tableLayoutPanelMiscellaneous.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelMiscellaneous.Size = new System.Drawing.Size(398, 220);
			this.tableLayoutPanelMiscellaneous.TabIndex = 8;
			// 
			// ppNRComposer
			// 
			this.ppNRComposer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppNRComposer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppNRComposer.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppNRComposer.FormattingEnabled = true;
			this.ppNRComposer.Location = new System.Drawing.Point(128, 49);
			this.ppNRComposer.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppNRComposer.Name = "ppNRComposer";
			this.ppNRComposer.Size = new System.Drawing.Size(250, 23);
			this.ppNRComposer.TabIndex = 14;
			this.ppNRComposer.SelectedIndexChanged += new System.EventHandler(this.ppNRComposer_SelectedIndexChanged);
			// 
			// linkLabelppNRComposer
			// 
			this.linkLabelppNRComposer.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.linkLabelppNRComposer.AutoSize = true;
			this.linkLabelppNRComposer.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppNRComposer.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppNRComposer.Location = new System.Drawing.Point(3, 53);
			this.linkLabelppNRComposer.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppNRComposer.Name = "linkLabelppNRComposer";
			this.linkLabelppNRComposer.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppNRComposer.Size = new System.Drawing.Size(119, 15);
			this.linkLabelppNRComposer.TabIndex = 12;
			this.linkLabelppNRComposer.Text = "Paragraph Composer";
			// 
			// ppOMA
			// 
			this.ppOMA.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppOMA.AutoSize = true;
			this.ppOMA.Checked = true;
			this.ppOMA.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tableLayoutPanelMiscellaneous.SetColumnSpan(this.ppOMA, 2);
			this.ppOMA.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppOMA.Location = new System.Drawing.Point(3, 114);
			this.ppOMA.Name = "ppOMA";
			this.ppOMA.Size = new System.Drawing.Size(164, 19);
			this.ppOMA.TabIndex = 15;
			this.ppOMA.Text = "Optical Margin Alignment";
			this.ppOMA.UseVisualStyleBackColor = true;
			// 
			// ppDisable1stParaIndent
			// 
			this.ppDisable1stParaIndent.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppDisable1stParaIndent.AutoSize = true;
			this.tableLayoutPanelMiscellaneous.SetColumnSpan(this.ppDisable1stParaIndent, 2);
			this.ppDisable1stParaIndent.Location = new System.Drawing.Point(3, 147);
			this.ppDisable1stParaIndent.Name = "ppDisable1stParaIndent";
			this.ppDisable1stParaIndent.Size = new System.Drawing.Size(241, 19);
			this.ppDisable1stParaIndent.TabIndex = 16;
			this.ppDisable1stParaIndent.Text = "Disable First Paragraph\'s First Line Indent";
			this.ppDisable1stParaIndent.UseVisualStyleBackColor = true;
			// 
			// ppHarfBuzz
			// 
			this.ppHarfBuzz.AutoSize = true;
			this.ppHarfBuzz.Location = new System.Drawing.Point(128, 78);
			this.ppHarfBuzz.Name = "ppHarfBuzz";
			this.ppHarfBuzz.Size = new System.Drawing.Size(111, 18);
			this.ppHarfBuzz.TabIndex = 17;
			this.ppHarfBuzz.Text = "Enable HarfBuzz";
			this.ppHarfBuzz.UseVisualStyleBackColor = true;
			// 
			// linkLabelppLanguage
			// 
			this.linkLabelppLanguage.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.linkLabelppLanguage.AutoSize = true;
			this.linkLabelppLanguage.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppLanguage.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppLanguage.Location = new System.Drawing.Point(3, 23);
			this.linkLabelppLanguage.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppLanguage.Name = "linkLabelppLanguage";
			this.linkLabelppLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppLanguage.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppLanguage.TabIndex = 18;
			this.linkLabelppLanguage.Text = "Language";
			// 
			// ppLanguage
			// 
			this.ppLanguage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppLanguage.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppLanguage.Location = new System.Drawing.Point(128, 19);
			this.ppLanguage.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppLanguage.Name = "ppLanguage";
			this.ppLanguage.Size = new System.Drawing.Size(250, 23);
			this.ppLanguage.TabIndex = 19;
			this.ppLanguage.SelectedIndexChanged += new System.EventHandler(this.ppLanguage_SelectedIndexChanged);
			// 
			// groupBoxME
			// 
			this.groupBoxME.Controls.Add(this.tableLayoutPanelME);
			this.groupBoxME.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxME.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxME.Location = new System.Drawing.Point(416, 239);
			this.groupBoxME.Name = "groupBoxME";
			this.groupBoxME.Size = new System.Drawing.Size(398, 258);
			this.groupBoxME.TabIndex = 7;
			this.groupBoxME.TabStop = false;
			this.groupBoxME.Text = "InDesign Middle East";
			// 
			// tableLayoutPanelME
			// 
			this.tableLayoutPanelME.ColumnCount = 3;
			this.tableLayoutPanelME.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelME.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
			this.tableLayoutPanelME.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
			this.tableLayoutPanelME.Controls.Add(this.linkLabelppPageBinding, 0, 0);
			this.tableLayoutPanelME.Controls.Add(this.ppPageBinding, 1, 0);
			this.tableLayoutPanelME.Controls.Add(this.linkLabelppCharacterDirection, 0, 1);
			this.tableLayoutPanelME.Controls.Add(this.ppCharacterDirection, 1, 1);
			this.tableLayoutPanelME.Controls.Add(this.linkLabelppParagraphJustification, 0, 2);
			this.tableLayoutPanelME.Controls.Add(this.ppParagraphJustification, 1, 2);
			this.tableLayoutPanelME.Controls.Add(this.linkLabelppDiacriticPositioning, 0, 3);
			this.tableLayoutPanelME.Controls.Add(this.linkLabelppHindiDigits, 0, 4);
			this.tableLayoutPanelME.Controls.Add(this.ppHindiDigits, 1, 4);
			this.tableLayoutPanelME.Controls.Add(this.ppDiacriticPositioning, 1, 3);
			this.tableLayoutPanelME.Controls.Add(this.ppKashidas, 2, 2);
			this.tableLayoutPanelME.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelME.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelME.Name = "tableLayoutPanelME";
			this.tableLayoutPanelME.RowCount = 6;
			this.tableLayoutPanelME.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			this.tableLayoutPanelME.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelME.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelME.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelME.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelME.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelME.Size = new System.Drawing.Size(392, 236);
			this.tableLayoutPanelME.TabIndex = 0;
			// 
			// linkLabelppPageBinding
			// 
			this.linkLabelppPageBinding.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppPageBinding.AutoSize = true;
			this.linkLabelppPageBinding.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppPageBinding.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppPageBinding.Location = new System.Drawing.Point(53, 11);
			this.linkLabelppPageBinding.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppPageBinding.Name = "linkLabelppPageBinding";
			this.linkLabelppPageBinding.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppPageBinding.Size = new System.Drawing.Size(77, 15);
			this.linkLabelppPageBinding.TabIndex = 15;
			this.linkLabelppPageBinding.Text = "Page Binding";
			// 
			// ppPageBinding
			// 
			this.ppPageBinding.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppPageBinding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppPageBinding.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppPageBinding.FormattingEnabled = true;
			this.ppPageBinding.Location = new System.Drawing.Point(136, 7);
			this.ppPageBinding.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppPageBinding.Name = "ppPageBinding";
			this.ppPageBinding.Size = new System.Drawing.Size(132, 23);
			this.ppPageBinding.TabIndex = 22;
			this.ppPageBinding.SelectedIndexChanged += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// linkLabelppCharacterDirection
			// 
			this.linkLabelppCharacterDirection.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppCharacterDirection.AutoSize = true;
			this.linkLabelppCharacterDirection.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppCharacterDirection.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppCharacterDirection.Location = new System.Drawing.Point(21, 42);
			this.linkLabelppCharacterDirection.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppCharacterDirection.Name = "linkLabelppCharacterDirection";
			this.linkLabelppCharacterDirection.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppCharacterDirection.Size = new System.Drawing.Size(109, 15);
			this.linkLabelppCharacterDirection.TabIndex = 16;
			this.linkLabelppCharacterDirection.Text = "Character Direction";
			// 
			// ppCharacterDirection
			// 
			this.ppCharacterDirection.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppCharacterDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppCharacterDirection.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppCharacterDirection.FormattingEnabled = true;
			this.ppCharacterDirection.Location = new System.Drawing.Point(136, 38);
			this.ppCharacterDirection.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppCharacterDirection.Name = "ppCharacterDirection";
			this.ppCharacterDirection.Size = new System.Drawing.Size(132, 23);
			this.ppCharacterDirection.TabIndex = 19;
			// 
			// linkLabelppParagraphJustification
			// 
			this.linkLabelppParagraphJustification.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppParagraphJustification.AutoSize = true;
			this.linkLabelppParagraphJustification.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppParagraphJustification.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppParagraphJustification.Location = new System.Drawing.Point(3, 73);
			this.linkLabelppParagraphJustification.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppParagraphJustification.Name = "linkLabelppParagraphJustification";
			this.linkLabelppParagraphJustification.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppParagraphJustification.Size = new System.Drawing.Size(127, 15);
			this.linkLabelppParagraphJustification.TabIndex = 14;
			this.linkLabelppParagraphJustification.Text = "Paragraph Justification";
			// 
			// ppParagraphJustification
			// 
			this.ppParagraphJustification.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppParagraphJustification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppParagraphJustification.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppParagraphJustification.FormattingEnabled = true;
			this.ppParagraphJustification.Location = new System.Drawing.Point(136, 69);
			this.ppParagraphJustification.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppParagraphJustification.Name = "ppParagraphJustification";
			this.ppParagraphJustification.Size = new System.Drawing.Size(132, 23);
			this.ppParagraphJustification.TabIndex = 21;
			// 
			// linkLabelppDiacriticPositioning
			// 
			this.linkLabelppDiacriticPositioning.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppDiacriticPositioning.AutoSize = true;
			this.linkLabelppDiacriticPositioning.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppDiacriticPositioning.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppDiacriticPositioning.Location = new System.Drawing.Point(17, 104);
			this.linkLabelppDiacriticPositioning.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppDiacriticPositioning.Name = "linkLabelppDiacriticPositioning";
			this.linkLabelppDiacriticPositioning.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppDiacriticPositioning.Size = new System.Drawing.Size(113, 15);
			this.linkLabelppDiacriticPositioning.TabIndex = 13;
			this.linkLabelppDiacriticPositioning.Text = "Diacritic Positioning";
			// 
			// linkLabelppHindiDigits
			// 
			this.linkLabelppHindiDigits.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppHindiDigits.AutoSize = true;
			this.linkLabelppHindiDigits.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHindiDigits.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHindiDigits.Location = new System.Drawing.Point(93, 135);
			this.linkLabelppHindiDigits.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppHindiDigits.Name = "linkLabelppHindiDigits";
			this.linkLabelppHindiDigits.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHindiDigits.Size = new System.Drawing.Size(37, 15);
			this.linkLabelppHindiDigits.TabIndex = 11;
			this.linkLabelppHindiDigits.Text = "Digits";
			// 
			// ppHindiDigits
			// 
			this.ppHindiDigits.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppHindiDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppHindiDigits.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHindiDigits.FormattingEnabled = true;
			this.ppHindiDigits.Location = new System.Drawing.Point(136, 131);
			this.ppHindiDigits.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppHindiDigits.Name = "ppHindiDigits";
			this.ppHindiDigits.Size = new System.Drawing.Size(132, 23);
			this.ppHindiDigits.TabIndex = 17;
			// 
			// ppDiacriticPositioning
			// 
			this.ppDiacriticPositioning.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppDiacriticPositioning.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppDiacriticPositioning.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppDiacriticPositioning.FormattingEnabled = true;
			this.ppDiacriticPositioning.Location = new System.Drawing.Point(136, 100);
			this.ppDiacriticPositioning.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppDiacriticPositioning.Name = "ppDiacriticPositioning";
			this.ppDiacriticPositioning.Size = new System.Drawing.Size(132, 23);
			this.ppDiacriticPositioning.TabIndex = 20;
			// 
			// ppKashidas
			// 
			this.ppKashidas.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppKashidas.AutoSize = true;
			this.ppKashidas.Checked = true;
			this.ppKashidas.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ppKashidas.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppKashidas.Location = new System.Drawing.Point(291, 73);
			this.ppKashidas.Name = "ppKashidas";
			this.ppKashidas.Size = new System.Drawing.Size(72, 19);
			this.ppKashidas.TabIndex = 23;
			this.ppKashidas.Text = "Kashidas";
			this.ppKashidas.UseVisualStyleBackColor = true;
			// 
			// groupBoxWordAndLetterSpacing
			// 
			this.groupBoxWordAndLetterSpacing.Controls.Add(this.tableLayoutPanelWordAndLetterSpacing);
			this.groupBoxWordAndLetterSpacing.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxWordAndLetterSpacing.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxWordAndLetterSpacing.Location = new System.Drawing.Point(3, 3);
			this.groupBoxWordAndLetterSpacing.Name = "groupBoxWordAndLetterSpacing";
			this.groupBoxWordAndLetterSpacing.Size = new System.Drawing.Size(397, 220);
			this.groupBoxWordAndLetterSpacing.TabIndex = 5;
			this.groupBoxWordAndLetterSpacing.TabStop = false;
			this.groupBoxWordAndLetterSpacing.Text = "Word and Letter Spacing";
			// 
			// tableLayoutPanelWordAndLetterSpacing
			// 
			this.tableLayoutPanelWordAndLetterSpacing.ColumnCount = 4;
			this.tableLayoutPanelWordAndLetterSpacing.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelWordAndLetterSpacing.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
			this.tableLayoutPanelWordAndLetterSpacing.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
			this.tableLayoutPanelWordAndLetterSpacing.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.linkLabelppKern, 0, 4);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingWordBasic, 2, 1);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingWordSquash, 1, 1);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingWordStretch, 3, 1);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingGlyphScaleStretch, 3, 3);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppKern, 1, 4);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingLetterStretch, 3, 2);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingLetterSquash, 1, 2);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingLetterBasic, 2, 2);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingGlyphScaleSquash, 1, 3);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppSpacingGlyphScaleBasic, 2, 3);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.ppParJustify, 0, 5);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.labelGlyphScaling, 0, 3);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.labelLetterSpacing, 0, 2);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.labelWordSpacing, 0, 1);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.labelSpacingMinimum, 1, 0);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.labelSpacingDesired, 2, 0);
			this.tableLayoutPanelWordAndLetterSpacing.Controls.Add(this.labelSpacingMaximum, 3, 0);
			this.tableLayoutPanelWordAndLetterSpacing.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelWordAndLetterSpacing.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelWordAndLetterSpacing.Name = "tableLayoutPanelWordAndLetterSpacing";
			this.tableLayoutPanelWordAndLetterSpacing.RowCount = 7;
			this.tableLayoutPanelWordAndLetterSpacing.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19F));
			this.tableLayoutPanelWordAndLetterSpacing.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelWordAndLetterSpacing.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelWordAndLetterSpacing.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelWordAndLetterSpacing.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 43F));
			this.tableLayoutPanelWordAndLetterSpacing.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37F));
			this.tableLayoutPanelWordAndLetterSpacing.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelWordAndLetterSpacing.Size = new System.Drawing.Size(391, 198);
			this.tableLayoutPanelWordAndLetterSpacing.TabIndex = 0;
			// 
			// linkLabelppKern
			// 
			this.linkLabelppKern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppKern.AutoSize = true;
			this.linkLabelppKern.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppKern.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppKern.Location = new System.Drawing.Point(3, 133);
			this.linkLabelppKern.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppKern.Name = "linkLabelppKern";
			this.linkLabelppKern.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppKern.Size = new System.Drawing.Size(102, 15);
			this.linkLabelppKern.TabIndex = 9;
			this.linkLabelppKern.Text = "Character Kerning";
			// 
			// ppSpacingWordBasic
			// 
			this.ppSpacingWordBasic.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingWordBasic.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingWordBasic.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingWordBasic.Location = new System.Drawing.Point(205, 24);
			this.ppSpacingWordBasic.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingWordBasic.Name = "ppSpacingWordBasic";
			this.ppSpacingWordBasic.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingWordBasic.Size = new System.Drawing.Size(71, 23);
			this.ppSpacingWordBasic.TabIndex = 9;
			this.ppSpacingWordBasic.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppSpacingWordSquash
			// 
			this.ppSpacingWordSquash.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingWordSquash.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingWordSquash.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingWordSquash.Location = new System.Drawing.Point(111, 24);
			this.ppSpacingWordSquash.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingWordSquash.Name = "ppSpacingWordSquash";
			this.ppSpacingWordSquash.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingWordSquash.Size = new System.Drawing.Size(71, 23);
			this.ppSpacingWordSquash.TabIndex = 10;
			this.ppSpacingWordSquash.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppSpacingWordStretch
			// 
			this.ppSpacingWordStretch.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingWordStretch.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingWordStretch.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingWordStretch.Location = new System.Drawing.Point(299, 24);
			this.ppSpacingWordStretch.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingWordStretch.Name = "ppSpacingWordStretch";
			this.ppSpacingWordStretch.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingWordStretch.Size = new System.Drawing.Size(72, 23);
			this.ppSpacingWordStretch.TabIndex = 11;
			this.ppSpacingWordStretch.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppSpacingGlyphScaleStretch
			// 
			this.ppSpacingGlyphScaleStretch.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingGlyphScaleStretch.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingGlyphScaleStretch.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingGlyphScaleStretch.Location = new System.Drawing.Point(299, 86);
			this.ppSpacingGlyphScaleStretch.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingGlyphScaleStretch.Name = "ppSpacingGlyphScaleStretch";
			this.ppSpacingGlyphScaleStretch.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingGlyphScaleStretch.Size = new System.Drawing.Size(72, 23);
			this.ppSpacingGlyphScaleStretch.TabIndex = 11;
			this.ppSpacingGlyphScaleStretch.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppKern
			// 
			this.ppKern.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom)));
			this.tableLayoutPanelWordAndLetterSpacing.SetColumnSpan(this.ppKern, 2);
			this.ppKern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppKern.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppKern.FormattingEnabled = true;
			this.ppKern.Location = new System.Drawing.Point(111, 129);
			this.ppKern.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppKern.Name = "ppKern";
			this.ppKern.Size = new System.Drawing.Size(165, 23);
			this.ppKern.TabIndex = 13;
			// 
			// ppSpacingLetterStretch
			// 
			this.ppSpacingLetterStretch.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingLetterStretch.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingLetterStretch.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingLetterStretch.Location = new System.Drawing.Point(299, 55);
			this.ppSpacingLetterStretch.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingLetterStretch.Name = "ppSpacingLetterStretch";
			this.ppSpacingLetterStretch.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingLetterStretch.Size = new System.Drawing.Size(72, 23);
			this.ppSpacingLetterStretch.TabIndex = 12;
			this.ppSpacingLetterStretch.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppSpacingLetterSquash
			// 
			this.ppSpacingLetterSquash.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingLetterSquash.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingLetterSquash.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingLetterSquash.Location = new System.Drawing.Point(111, 55);
			this.ppSpacingLetterSquash.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingLetterSquash.Name = "ppSpacingLetterSquash";
			this.ppSpacingLetterSquash.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingLetterSquash.Size = new System.Drawing.Size(71, 23);
			this.ppSpacingLetterSquash.TabIndex = 11;
			this.ppSpacingLetterSquash.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppSpacingLetterBasic
			// 
			this.ppSpacingLetterBasic.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingLetterBasic.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingLetterBasic.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingLetterBasic.Location = new System.Drawing.Point(205, 55);
			this.ppSpacingLetterBasic.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingLetterBasic.Name = "ppSpacingLetterBasic";
			this.ppSpacingLetterBasic.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingLetterBasic.Size = new System.Drawing.Size(71, 23);
			this.ppSpacingLetterBasic.TabIndex = 10;
			this.ppSpacingLetterBasic.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppSpacingGlyphScaleSquash
			// 
			this.ppSpacingGlyphScaleSquash.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingGlyphScaleSquash.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingGlyphScaleSquash.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingGlyphScaleSquash.Location = new System.Drawing.Point(111, 86);
			this.ppSpacingGlyphScaleSquash.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingGlyphScaleSquash.Name = "ppSpacingGlyphScaleSquash";
			this.ppSpacingGlyphScaleSquash.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingGlyphScaleSquash.Size = new System.Drawing.Size(71, 23);
			this.ppSpacingGlyphScaleSquash.TabIndex = 10;
			this.ppSpacingGlyphScaleSquash.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppSpacingGlyphScaleBasic
			// 
			this.ppSpacingGlyphScaleBasic.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingGlyphScaleBasic.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingGlyphScaleBasic.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingGlyphScaleBasic.Location = new System.Drawing.Point(205, 86);
			this.ppSpacingGlyphScaleBasic.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingGlyphScaleBasic.Name = "ppSpacingGlyphScaleBasic";
			this.ppSpacingGlyphScaleBasic.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingGlyphScaleBasic.Size = new System.Drawing.Size(71, 23);
			this.ppSpacingGlyphScaleBasic.TabIndex = 9;
			this.ppSpacingGlyphScaleBasic.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
			// 
			// ppParJustify
			// 
			this.ppParJustify.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppParJustify.AutoSize = true;
			this.tableLayoutPanelWordAndLetterSpacing.SetColumnSpan(this.ppParJustify, 2);
			this.ppParJustify.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppParJustify.Location = new System.Drawing.Point(6, 170);
			this.ppParJustify.Margin = new System.Windows.Forms.Padding(6, 3, 3, 3);
			this.ppParJustify.Name = "ppParJustify";
			this.ppParJustify.Size = new System.Drawing.Size(121, 19);
			this.ppParJustify.TabIndex = 14;
			this.ppParJustify.Text = "Justify Paragraphs";
			this.ppParJustify.UseVisualStyleBackColor = true;
			// 
			// labelGlyphScaling
			// 
			this.labelGlyphScaling.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.labelGlyphScaling.AutoSize = true;
			this.labelGlyphScaling.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelGlyphScaling.Location = new System.Drawing.Point(26, 90);
			this.labelGlyphScaling.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.labelGlyphScaling.Name = "labelGlyphScaling";
			this.labelGlyphScaling.Size = new System.Drawing.Size(79, 15);
			this.labelGlyphScaling.TabIndex = 15;
			this.labelGlyphScaling.Text = "Glyph Scaling";
			// 
			// labelLetterSpacing
			// 
			this.labelLetterSpacing.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.labelLetterSpacing.AutoSize = true;
			this.labelLetterSpacing.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelLetterSpacing.Location = new System.Drawing.Point(23, 59);
			this.labelLetterSpacing.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.labelLetterSpacing.Name = "labelLetterSpacing";
			this.labelLetterSpacing.Size = new System.Drawing.Size(82, 15);
			this.labelLetterSpacing.TabIndex = 16;
			this.labelLetterSpacing.Text = "Letter Spacing";
			// 
			// labelWordSpacing
			// 
			this.labelWordSpacing.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.labelWordSpacing.AutoSize = true;
			this.labelWordSpacing.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelWordSpacing.Location = new System.Drawing.Point(24, 28);
			this.labelWordSpacing.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.labelWordSpacing.Name = "labelWordSpacing";
			this.labelWordSpacing.Size = new System.Drawing.Size(81, 15);
			this.labelWordSpacing.TabIndex = 17;
			this.labelWordSpacing.Text = "Word Spacing";
			// 
			// labelSpacingMinimum
			// 
			this.labelSpacingMinimum.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.labelSpacingMinimum.AutoSize = true;
			this.labelSpacingMinimum.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelSpacingMinimum.Location = new System.Drawing.Point(111, 4);
			this.labelSpacingMinimum.Name = "labelSpacingMinimum";
			this.labelSpacingMinimum.Size = new System.Drawing.Size(60, 15);
			this.labelSpacingMinimum.TabIndex = 18;
			this.labelSpacingMinimum.Text = "Minimum";
			// 
			// labelSpacingDesired
			// 
			this.labelSpacingDesired.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.labelSpacingDesired.AutoSize = true;
			this.labelSpacingDesired.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelSpacingDesired.Location = new System.Drawing.Point(205, 4);
			this.labelSpacingDesired.Name = "labelSpacingDesired";
			this.labelSpacingDesired.Size = new System.Drawing.Size(46, 15);
			this.labelSpacingDesired.TabIndex = 19;
			this.labelSpacingDesired.Text = "Desired";
			// 
			// labelSpacingMaximum
			// 
			this.labelSpacingMaximum.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.labelSpacingMaximum.AutoSize = true;
			this.labelSpacingMaximum.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelSpacingMaximum.Location = new System.Drawing.Point(299, 4);
			this.labelSpacingMaximum.Name = "labelSpacingMaximum";
			this.labelSpacingMaximum.Size = new System.Drawing.Size(62, 15);
			this.labelSpacingMaximum.TabIndex = 20;
			this.labelSpacingMaximum.Text = "Maximum";
			// 
			// groupBoxHyphenation
			// 
			this.groupBoxHyphenation.Controls.Add(this.tableLayoutPanelHyphenation);
			this.groupBoxHyphenation.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxHyphenation.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxHyphenation.Location = new System.Drawing.Point(3, 239);
			this.groupBoxHyphenation.Name = "groupBoxHyphenation";
			this.groupBoxHyphenation.Size = new System.Drawing.Size(397, 258);
			this.groupBoxHyphenation.TabIndex = 6;
			this.groupBoxHyphenation.TabStop = false;
			this.groupBoxHyphenation.Text = "Hyphenation";
			// 
			// tableLayoutPanelHyphenation
			// 
			this.tableLayoutPanelHyphenation.ColumnCount = 6;
			this.tableLayoutPanelHyphenation.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26F));
			this.tableLayoutPanelHyphenation.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5F));
			this.tableLayoutPanelHyphenation.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.75F));
			this.tableLayoutPanelHyphenation.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5F));
			this.tableLayoutPanelHyphenation.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.75F));
			this.tableLayoutPanelHyphenation.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5F));
			this.tableLayoutPanelHyphenation.Controls.Add(this.linkLabelppHyphenationZone, 0, 3);
			this.tableLayoutPanelHyphenation.Controls.Add(this.linkLabelppHyphenLimit, 0, 2);
			this.tableLayoutPanelHyphenation.Controls.Add(this.linkLabelppHyphenation, 0, 0);
			this.tableLayoutPanelHyphenation.Controls.Add(this.linkLabelppHyphenateBeforeLast, 4, 1);
			this.tableLayoutPanelHyphenation.Controls.Add(this.linkLabelppHyphenateAfterFirst, 2, 1);
			this.tableLayoutPanelHyphenation.Controls.Add(this.linkLabelppHyphenateWordsWithAtLeast, 0, 1);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenation, 1, 0);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenateBeforeLast, 5, 1);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenateAfterFirst, 3, 1);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenateWordsWithAtLeast, 1, 1);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenLimit, 1, 2);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenationZone, 1, 3);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenateCapitalizedWords, 0, 4);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenateLastWord, 0, 5);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppHyphenateAcrossColumns, 0, 6);
			this.tableLayoutPanelHyphenation.Controls.Add(this.ppIgnoreUnapprovedHyphenation, 0, 7);
			this.tableLayoutPanelHyphenation.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelHyphenation.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelHyphenation.Margin = new System.Windows.Forms.Padding(3, 4, 3, 3);
			this.tableLayoutPanelHyphenation.Name = "tableLayoutPanelHyphenation";
			this.tableLayoutPanelHyphenation.RowCount = 9;
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			this.tableLayoutPanelHyphenation.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelHyphenation.Size = new System.Drawing.Size(391, 236);
			this.tableLayoutPanelHyphenation.TabIndex = 0;
			// 
			// linkLabelppHyphenationZone
			// 
			this.linkLabelppHyphenationZone.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppHyphenationZone.AutoSize = true;
			this.linkLabelppHyphenationZone.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHyphenationZone.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHyphenationZone.Location = new System.Drawing.Point(3, 100);
			this.linkLabelppHyphenationZone.Name = "linkLabelppHyphenationZone";
			this.linkLabelppHyphenationZone.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHyphenationZone.Size = new System.Drawing.Size(95, 30);
			this.linkLabelppHyphenationZone.TabIndex = 10;
			this.linkLabelppHyphenationZone.Text = "Hyphenation Zone";
			this.linkLabelppHyphenationZone.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppHyphenLimit
			// 
			this.linkLabelppHyphenLimit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppHyphenLimit.AutoSize = true;
			this.linkLabelppHyphenLimit.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHyphenLimit.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHyphenLimit.Location = new System.Drawing.Point(19, 75);
			this.linkLabelppHyphenLimit.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppHyphenLimit.Name = "linkLabelppHyphenLimit";
			this.linkLabelppHyphenLimit.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHyphenLimit.Size = new System.Drawing.Size(79, 15);
			this.linkLabelppHyphenLimit.TabIndex = 14;
			this.linkLabelppHyphenLimit.Text = "Hyphen Limit";
			this.linkLabelppHyphenLimit.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppHyphenation
			// 
			this.linkLabelppHyphenation.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppHyphenation.AutoSize = true;
			this.linkLabelppHyphenation.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHyphenation.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHyphenation.Location = new System.Drawing.Point(49, 11);
			this.linkLabelppHyphenation.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppHyphenation.Name = "linkLabelppHyphenation";
			this.linkLabelppHyphenation.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHyphenation.Size = new System.Drawing.Size(49, 15);
			this.linkLabelppHyphenation.TabIndex = 6;
			this.linkLabelppHyphenation.Text = "Method";
			this.linkLabelppHyphenation.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppHyphenateBeforeLast
			// 
			this.linkLabelppHyphenateBeforeLast.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppHyphenateBeforeLast.AutoSize = true;
			this.linkLabelppHyphenateBeforeLast.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHyphenateBeforeLast.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHyphenateBeforeLast.Location = new System.Drawing.Point(271, 44);
			this.linkLabelppHyphenateBeforeLast.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppHyphenateBeforeLast.Name = "linkLabelppHyphenateBeforeLast";
			this.linkLabelppHyphenateBeforeLast.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHyphenateBeforeLast.Size = new System.Drawing.Size(65, 15);
			this.linkLabelppHyphenateBeforeLast.TabIndex = 9;
			this.linkLabelppHyphenateBeforeLast.Text = "Before Last";
			this.linkLabelppHyphenateBeforeLast.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppHyphenateAfterFirst
			// 
			this.linkLabelppHyphenateAfterFirst.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppHyphenateAfterFirst.AutoSize = true;
			this.linkLabelppHyphenateAfterFirst.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHyphenateAfterFirst.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHyphenateAfterFirst.Location = new System.Drawing.Point(157, 44);
			this.linkLabelppHyphenateAfterFirst.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
			this.linkLabelppHyphenateAfterFirst.Name = "linkLabelppHyphenateAfterFirst";
			this.linkLabelppHyphenateAfterFirst.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHyphenateAfterFirst.Size = new System.Drawing.Size(58, 15);
			this.linkLabelppHyphenateAfterFirst.TabIndex = 8;
			this.linkLabelppHyphenateAfterFirst.Text = "After First";
			this.linkLabelppHyphenateAfterFirst.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppHyphenateWordsWithAtLeast
			// 
			this.linkLabelppHyphenateWordsWithAtLeast.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppHyphenateWordsWithAtLeast.AutoSize = true;
			this.linkLabelppHyphenateWordsWithAtLeast.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppHyphenateWordsWithAtLeast.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppHyphenateWordsWithAtLeast.Location = new System.Drawing.Point(3, 36);
			this.linkLabelppHyphenateWordsWithAtLeast.Name = "linkLabelppHyphenateWordsWithAtLeast";
			this.linkLabelppHyphenateWordsWithAtLeast.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppHyphenateWordsWithAtLeast.Size = new System.Drawing.Size(95, 30);
			this.linkLabelppHyphenateWordsWithAtLeast.TabIndex = 7;
			this.linkLabelppHyphenateWordsWithAtLeast.Text = "Words with at Least (Letters)";
			this.linkLabelppHyphenateWordsWithAtLeast.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppHyphenation
			// 
			this.ppHyphenation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.tableLayoutPanelHyphenation.SetColumnSpan(this.ppHyphenation, 5);
			this.ppHyphenation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppHyphenation.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHyphenation.FormattingEnabled = true;
			this.ppHyphenation.Location = new System.Drawing.Point(104, 7);
			this.ppHyphenation.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppHyphenation.Name = "ppHyphenation";
			this.ppHyphenation.Size = new System.Drawing.Size(267, 23);
			this.ppHyphenation.TabIndex = 16;
			this.ppHyphenation.SelectedIndexChanged += new System.EventHandler(this.ppHyphenation_SelectedIndexChanged);
			// 
			// ppHyphenateBeforeLast
			// 
			this.ppHyphenateBeforeLast.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppHyphenateBeforeLast.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHyphenateBeforeLast.ForeColor = System.Drawing.Color.Gray;
			this.ppHyphenateBeforeLast.Location = new System.Drawing.Point(342, 40);
			this.ppHyphenateBeforeLast.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppHyphenateBeforeLast.Name = "ppHyphenateBeforeLast";
			this.ppHyphenateBeforeLast.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppHyphenateBeforeLast.Size = new System.Drawing.Size(29, 23);
			this.ppHyphenateBeforeLast.TabIndex = 19;
			this.ppHyphenateBeforeLast.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// ppHyphenateAfterFirst
			// 
			this.ppHyphenateAfterFirst.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppHyphenateAfterFirst.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHyphenateAfterFirst.ForeColor = System.Drawing.Color.Gray;
			this.ppHyphenateAfterFirst.Location = new System.Drawing.Point(221, 40);
			this.ppHyphenateAfterFirst.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppHyphenateAfterFirst.Name = "ppHyphenateAfterFirst";
			this.ppHyphenateAfterFirst.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppHyphenateAfterFirst.Size = new System.Drawing.Size(25, 23);
			this.ppHyphenateAfterFirst.TabIndex = 20;
			this.ppHyphenateAfterFirst.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// ppHyphenateWordsWithAtLeast
			// 
			this.ppHyphenateWordsWithAtLeast.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppHyphenateWordsWithAtLeast.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHyphenateWordsWithAtLeast.ForeColor = System.Drawing.Color.Gray;
			this.ppHyphenateWordsWithAtLeast.Location = new System.Drawing.Point(104, 40);
			this.ppHyphenateWordsWithAtLeast.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppHyphenateWordsWithAtLeast.Name = "ppHyphenateWordsWithAtLeast";
			this.ppHyphenateWordsWithAtLeast.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppHyphenateWordsWithAtLeast.Size = new System.Drawing.Size(25, 23);
			this.ppHyphenateWordsWithAtLeast.TabIndex = 21;
			this.ppHyphenateWordsWithAtLeast.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// ppHyphenLimit
			// 
			this.ppHyphenLimit.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.ppHyphenLimit.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHyphenLimit.ForeColor = System.Drawing.Color.Gray;
			this.ppHyphenLimit.Location = new System.Drawing.Point(104, 71);
			this.ppHyphenLimit.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppHyphenLimit.Name = "ppHyphenLimit";
			this.ppHyphenLimit.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppHyphenLimit.Size = new System.Drawing.Size(25, 23);
			this.ppHyphenLimit.TabIndex = 22;
			this.ppHyphenLimit.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
		}
	}
}

#pragma warning restore 1591
