/*
 * Places the cross-reference, glossary, notes-frame and extended-notes controls into table grids,
 * sets their fonts, sizes and tab order, and wires their event handlers.
 */
#define DESKTOP_UI
#define USE_EXTENDED_NOTES_UI
#define USE_FOOTNOTE_CATEGORY_UI

namespace PublishingAssistant.PAForms
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using System.Xml.Serialization;
	using Newtonsoft.Json;
	using PtxUtils;
	using SIL.Scripture;
	using System.Runtime.Remoting.Metadata.W3cXsd2001;
	using System.Drawing.Text;


	public partial class JobSpecificationsForm : Form
	{
#region Project Publishing UI
		/// <summary>
		/// Only assigns properties, so every control field must already be constructed before this
		/// runs.
		/// </summary>
		private void InitializeComponentPart7()
		{
			//ppTypesetXRefs
			//
			ppTypesetXRefs.Text = "Cross References";
			ppTypesetXRefs.CheckedChanged += new EventHandler<EventArgs>(ppControlEnableDisable);
			//
			// tableLayoutPanelCrossReferences
			//
			tableLayoutPanelCrossReferences.ColumnCount = 3;
			tableLayoutPanelCrossReferences.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 26F));
			tableLayoutPanelCrossReferences.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 37F));
			tableLayoutPanelCrossReferences.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 37F));
			tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefCallerFontName, 1, 4);
			tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefCallerFontName, 1, 3);
			tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefUseFNoteSequence, 1, 1);
			tableLayoutPanelCrossReferences.Controls.Add(this.ppHideXRefCallee, 1, 5);
			tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefNumbering, 1, 2);
			tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelXRefCallerStyle, 0, 4);
			tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefNumbering, 0, 2);
			tableLayoutPanelCrossReferences.Controls.Add(this.ppMergeFNotesAndXRefs, 0, 7);
			tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefOnNewline, 0, 6);
			tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefCallerSequence, 1, 0);
			tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefCallerSequence, 0, 0);
			tableLayoutPanelCrossReferences.Controls.Add(this.ppXRefCallerFontStyle, 2, 4);
			tableLayoutPanelCrossReferences.Controls.Add(this.linkLabelppXRefCallerFontStyle, 2, 3);
			tableLayoutPanelCrossReferences.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelCrossReferences.Location = new System.Drawing.Point(3, 19);
			tableLayoutPanelCrossReferences.Name = "tableLayoutPanelCrossReferences";
			tableLayoutPanelCrossReferences.RowCount = 9;
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			tableLayoutPanelCrossReferences.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			tableLayoutPanelCrossReferences.Size = new System.Drawing.Size(392, 235);
			tableLayoutPanelCrossReferences.TabIndex = 014;
			//
			// ppXRefCallerFontName
			//
			ppXRefCallerFontName.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right);
			ppXRefCallerFontName.DropDownStyle = ComboBoxStyle.DropDownList;
			ppXRefCallerFontName.FlatStyle = FlatStyle.System;
			ppXRefCallerFontName.Font = new Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, (byte)0);
			ppXRefCallerFontName.FormattingEnabled = true;
			ppXRefCallerFontName.IntegralHeight = false;
			ppXRefCallerFontName.Location = new Point(104, 112);
			ppXRefCallerFontName.MaxDropDownItems = 20;
			ppXRefCallerFontName.Name = "ppXRefCallerFontName";
			ppXRefCallerFontName.RightToLeft = RightToLeft.No;
			ppXRefCallerFontName.Size = new Size(139, 23);
			ppXRefCallerFontName.TabIndex = 64;
			ppXRefCallerFontName.DropDown += new EventHandler(ppFontName_DropDown);
			// 
			// linkLabelppXRefCallerFontName
			// 
			linkLabelppXRefCallerFontName.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			linkLabelppXRefCallerFontName.AutoSize = true;
			linkLabelppXRefCallerFontName.Font = new Font("Segoe UI", 9F);
			linkLabelppXRefCallerFontName.ForeColor = Color.Black;
			linkLabelppXRefCallerFontName.Location = new Point(104, 89);
			linkLabelppXRefCallerFontName.Margin = new Padding(3);
			linkLabelppXRefCallerFontName.Name = "linkLabelppXRefCallerFontName";
			linkLabelppXRefCallerFontName.RightToLeft = RightToLeft.No;
			linkLabelppXRefCallerFontName.Size = new Size(69, 15);
			linkLabelppXRefCallerFontName.TabIndex = 64;
			linkLabelppXRefCallerFontName.Text = "Font Family";
			linkLabelppXRefCallerFontName.TextAlign = ContentAlignment.MiddleRight;
			//
			// ppXRefUseFNoteSequence
			//
			ppXRefUseFNoteSequence.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppXRefUseFNoteSequence.AutoSize = true;
			tableLayoutPanelCrossReferences.SetColumnSpan(ppXRefUseFNoteSequence, 2);
			ppXRefUseFNoteSequence.Font = new Font("Segoe UI", 9F);
			ppXRefUseFNoteSequence.Location = new Point(104, 35);
			ppXRefUseFNoteSequence.Margin = new Padding(3, 0, 3, 0);
			ppXRefUseFNoteSequence.Name = "ppXRefUseFNoteSequence";
			ppXRefUseFNoteSequence.Size = new Size(150, 19);
			ppXRefUseFNoteSequence.TabIndex = 40;
			ppXRefUseFNoteSequence.Text = "Use Footnote Sequence";
			ppXRefUseFNoteSequence.UseVisualStyleBackColor = true;
			ppXRefUseFNoteSequence.CheckedChanged += new EventHandler(ppXRefUseFNoteSequence_CheckedChanged);
			//
			// ppHideXRefCallee
			//
			ppHideXRefCallee.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppHideXRefCallee.AutoSize = true;
			ppHideXRefCallee.Font = new Font("Segoe UI", 9F);
			ppHideXRefCallee.Location = new Point(104, 141);
			ppHideXRefCallee.Margin = new Padding(3, 0, 3, 0);
			ppHideXRefCallee.Name = "ppHideXRefCallee";
			ppHideXRefCallee.Size = new Size(91, 19);
			ppHideXRefCallee.TabIndex = 35;
			ppHideXRefCallee.Text = "Hide Callees";
			ppHideXRefCallee.UseVisualStyleBackColor = true;
			//
			// ppXRefNumbering
			//
			ppXRefNumbering.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			tableLayoutPanelCrossReferences.SetColumnSpan(ppXRefNumbering, 2);
			ppXRefNumbering.DropDownStyle = ComboBoxStyle.DropDownList;
			ppXRefNumbering.Font = new Font("Segoe UI", 9F);
			ppXRefNumbering.FormattingEnabled = true;
			ppXRefNumbering.Location = new Point(104, 59);
			ppXRefNumbering.Margin = new Padding(3, 3, 20, 3);
			ppXRefNumbering.Name = "ppXRefNumbering";
			ppXRefNumbering.Size = new Size(139, 23);
			ppXRefNumbering.TabIndex = 34;
			//
			// linkLabelXRefCallerStyle
			//
			linkLabelXRefCallerStyle.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
			linkLabelXRefCallerStyle.AutoSize = true;
			linkLabelXRefCallerStyle.Font = new Font("Segoe UI", 9F);
			linkLabelXRefCallerStyle.ForeColor = Color.Black;
			linkLabelXRefCallerStyle.Location = new Point(33, 116);
			linkLabelXRefCallerStyle.Margin = new Padding(3, 3, 3, 7);
			linkLabelXRefCallerStyle.Name = "linkLabelXRefCallerStyle";
			linkLabelXRefCallerStyle.RightToLeft = RightToLeft.No;
			linkLabelXRefCallerStyle.Size = new Size(65, 15);
			linkLabelXRefCallerStyle.TabIndex = 29;
			linkLabelXRefCallerStyle.Text = "Caller Style";
			linkLabelXRefCallerStyle.TextAlign = ContentAlignment.MiddleRight;
			//
			// linkLabelppXRefNumbering
			//
			linkLabelppXRefNumbering.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppXRefNumbering.AutoSize = true;
			linkLabelppXRefNumbering.Font = new Font("Segoe UI", 9F);
			linkLabelppXRefNumbering.ForeColor = Color.Black;
			linkLabelppXRefNumbering.Location = new Point(20, 63);
			linkLabelppXRefNumbering.Margin = new Padding(3, 3, 3, 7);
			linkLabelppXRefNumbering.Name = "linkLabelppXRefNumbering";
			linkLabelppXRefNumbering.RightToLeft = RightToLeft.No;
			linkLabelppXRefNumbering.Size = new Size(78, 15);
			linkLabelppXRefNumbering.TabIndex = 28;
			linkLabelppXRefNumbering.Text = "Caller Display";
			linkLabelppXRefNumbering.TextAlign = ContentAlignment.MiddleRight;
			//
			// ppMergeFNotesAndXRefs
			//
			ppMergeFNotesAndXRefs.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppMergeFNotesAndXRefs.AutoSize = true;
			tableLayoutPanelCrossReferences.SetColumnSpan(ppMergeFNotesAndXRefs, 2);
			ppMergeFNotesAndXRefs.Font = new Font("Segoe UI", 9F);
			ppMergeFNotesAndXRefs.Location = new Point(5, 207);
			ppMergeFNotesAndXRefs.Margin = new Padding(5, 0, 3, 0);
			ppMergeFNotesAndXRefs.Name = "ppMergeFNotesAndXRefs";
			ppMergeFNotesAndXRefs.Size = new Size(138, 19);
			ppMergeFNotesAndXRefs.TabIndex = 10;
			ppMergeFNotesAndXRefs.Text = "Blend with Footnotes";
			ppMergeFNotesAndXRefs.UseVisualStyleBackColor = true;
			//
			// ppXRefOnNewline
			//
			ppXRefOnNewline.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppXRefOnNewline.AutoSize = true;
			tableLayoutPanelCrossReferences.SetColumnSpan(ppXRefOnNewline, 2);
			ppXRefOnNewline.Font = new Font("Segoe UI", 9F);
			ppXRefOnNewline.Location = new Point(5, 174);
			ppXRefOnNewline.Margin = new Padding(5, 0, 3, 0);
			ppXRefOnNewline.Name = "ppXRefOnNewline";
			ppXRefOnNewline.Size = new Size(238, 19);
			ppXRefOnNewline.TabIndex = 36;
			ppXRefOnNewline.Text = "Start Each Cross Reference on a New Line";
			ppXRefOnNewline.UseVisualStyleBackColor = true;
			//
			// ppXRefCallerSequence
			//
			ppXRefCallerSequence.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right);
			tableLayoutPanelCrossReferences.SetColumnSpan(ppXRefCallerSequence, 2);
			ppXRefCallerSequence.Font = new Font("Segoe UI", 9F);
			ppXRefCallerSequence.Location = new Point(104, 4);
			ppXRefCallerSequence.Margin = new Padding(3, 3, 20, 3);
			ppXRefCallerSequence.Name = "ppXRefCallerSequence";
			ppXRefCallerSequence.RightToLeft = RightToLeft.No;
			ppXRefCallerSequence.Size = new Size(268, 23);
			ppXRefCallerSequence.TabIndex = 37;
			ppXRefCallerSequence.Leave += new EventHandler(CallerSequence_Leave);
			//
			// linkLabelppXRefCallerSequence
			//
			linkLabelppXRefCallerSequence.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppXRefCallerSequence.AutoSize = true;
			linkLabelppXRefCallerSequence.Font = new Font("Segoe UI", 9F);
			linkLabelppXRefCallerSequence.ForeColor = Color.Black;
			linkLabelppXRefCallerSequence.Location = new Point(56, 8);
			linkLabelppXRefCallerSequence.Margin = new Padding(3, 3, 3, 7);
			linkLabelppXRefCallerSequence.Name = "linkLabelppXRefCallerSequence";
			linkLabelppXRefCallerSequence.RightToLeft = RightToLeft.No;
			linkLabelppXRefCallerSequence.Size = new Size(42, 15);
			linkLabelppXRefCallerSequence.TabIndex = 33;
			linkLabelppXRefCallerSequence.Text = "Callers";
			linkLabelppXRefCallerSequence.TextAlign = ContentAlignment.MiddleRight;
			//
			// ppXRefCallerFontStyle
			//
			ppXRefCallerFontStyle.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppXRefCallerFontStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			ppXRefCallerFontStyle.Font = new Font("Segoe UI", 9F);
			ppXRefCallerFontStyle.FormattingEnabled = true;
			ppXRefCallerFontStyle.Location = new Point(249, 112);
			ppXRefCallerFontStyle.Margin = new Padding(3, 3, 20, 3);
			ppXRefCallerFontStyle.Name = "ppXRefCallerFontStyle";
			ppXRefCallerFontStyle.RightToLeft = RightToLeft.No;
			ppXRefCallerFontStyle.Size = new Size(122, 23);
			ppXRefCallerFontStyle.TabIndex = 31;
			//
			// linkLabelppXRefCallerFontStyle
			//
			linkLabelppXRefCallerFontStyle.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			linkLabelppXRefCallerFontStyle.AutoSize = true;
			linkLabelppXRefCallerFontStyle.Font = new Font("Segoe UI", 9F);
			linkLabelppXRefCallerFontStyle.ForeColor = Color.Black;
			linkLabelppXRefCallerFontStyle.Location = new Point(249, 89);
			linkLabelppXRefCallerFontStyle.Margin = new Padding(3);
			linkLabelppXRefCallerFontStyle.Name = "linkLabelppXRefCallerFontStyle";
			linkLabelppXRefCallerFontStyle.RightToLeft = RightToLeft.No;
			linkLabelppXRefCallerFontStyle.Size = new Size(59, 15);
			linkLabelppXRefCallerFontStyle.TabIndex = 41;
			linkLabelppXRefCallerFontStyle.Text = "Font Style";
			linkLabelppXRefCallerFontStyle.TextAlign = ContentAlignment.MiddleRight;
			//
			// groupBoxGlossaryWords
			//
			groupBoxGlossaryWords.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
			groupBoxGlossaryWords.Controls.Add(tableLayoutPanelGlossaryWords);
			groupBoxGlossaryWords.Font = new Font("Segoe UI", 9F, FontStyle.Bold);
			groupBoxGlossaryWords.Location = new Point(416, 271);
			groupBoxGlossaryWords.Name = "groupBoxGlossaryWords";
			groupBoxGlossaryWords.Size = new Size(398, 118);
			groupBoxGlossaryWords.TabIndex = 13;
			groupBoxGlossaryWords.TabStop = false;
			groupBoxGlossaryWords.Text = "Glossary Words";
			//
			// tableLayoutPanelGlossaryWords
			//
			tableLayoutPanelGlossaryWords.ColumnCount = 5;
			tableLayoutPanelGlossaryWords.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 26F));
			tableLayoutPanelGlossaryWords.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 12F));
			tableLayoutPanelGlossaryWords.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 13F));
			tableLayoutPanelGlossaryWords.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 12F));
			tableLayoutPanelGlossaryWords.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 37F));
			tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCallerFontName, 1, 1);
			tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCallerFontName, 1, 2);
			tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCallerFontStyle, 4, 1);
			tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCaller, 0, 0);
			tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelGlossaryCallerStyle, 0, 2);
			tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCallerAfter, 3, 0);
			tableLayoutPanelGlossaryWords.Controls.Add(this.linkLabelppGlossaryCallerAfter, 2, 0);
			tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCaller, 1, 0);
			tableLayoutPanelGlossaryWords.Controls.Add(this.ppGlossaryCallerFontStyle, 4, 2);
			tableLayoutPanelGlossaryWords.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelGlossaryWords.Location = new System.Drawing.Point(3, 19);
			tableLayoutPanelGlossaryWords.Name = "tableLayoutPanelGlossaryWords";
			tableLayoutPanelGlossaryWords.RowCount = 4;
			tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelGlossaryWords.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			tableLayoutPanelGlossaryWords.Size = new System.Drawing.Size(392, 96);
			tableLayoutPanelGlossaryWords.TabIndex = 0;
			//
			// linkLabelppGlossaryCallerFontName
			//
			linkLabelppGlossaryCallerFontName.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			linkLabelppGlossaryCallerFontName.AutoSize = true;
			tableLayoutPanelGlossaryWords.SetColumnSpan(linkLabelppGlossaryCallerFontName, 3);
			linkLabelppGlossaryCallerFontName.Font = new Font("Segoe UI", 9F);
			linkLabelppGlossaryCallerFontName.ForeColor = Color.Black;
			linkLabelppGlossaryCallerFontName.Location = new Point(104, 37);
			linkLabelppGlossaryCallerFontName.Margin = new Padding(3);
			linkLabelppGlossaryCallerFontName.Name = "linkLabelppGlossaryCallerFontName";
			linkLabelppGlossaryCallerFontName.RightToLeft = RightToLeft.No;
			linkLabelppGlossaryCallerFontName.Size = new Size(69, 15);
			linkLabelppGlossaryCallerFontName.TabIndex = 64;
			linkLabelppGlossaryCallerFontName.Text = "Font Family";
			linkLabelppGlossaryCallerFontName.TextAlign = ContentAlignment.MiddleRight;
			//
			// ppGlossaryCallerFontName
			//
			ppGlossaryCallerFontName.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right);
			tableLayoutPanelGlossaryWords.SetColumnSpan(ppGlossaryCallerFontName, 3);
			ppGlossaryCallerFontName.DropDownStyle = ComboBoxStyle.DropDownList;
			ppGlossaryCallerFontName.FlatStyle = FlatStyle.System;
			ppGlossaryCallerFontName.Font = new Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, (byte)0);
			ppGlossaryCallerFontName.FormattingEnabled = true;
			ppGlossaryCallerFontName.IntegralHeight = false;
			ppGlossaryCallerFontName.Location = new Point(104, 60);
			ppGlossaryCallerFontName.MaxDropDownItems = 20;
			ppGlossaryCallerFontName.Name = "ppGlossaryCallerFontName";
			ppGlossaryCallerFontName.RightToLeft = RightToLeft.No;
			ppGlossaryCallerFontName.Size = new Size(138, 23);
			ppGlossaryCallerFontName.TabIndex = 64;
			ppGlossaryCallerFontName.DropDown += new EventHandler(ppFontName_DropDown);
			//
			// linkLabelppGlossaryCallerFontStyle
			//
			linkLabelppGlossaryCallerFontStyle.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			linkLabelppGlossaryCallerFontStyle.AutoSize = true;
			linkLabelppGlossaryCallerFontStyle.Font = new Font("Segoe UI", 9F);
			linkLabelppGlossaryCallerFontStyle.ForeColor = Color.Black;
			linkLabelppGlossaryCallerFontStyle.Location = new Point(248, 37);
			linkLabelppGlossaryCallerFontStyle.Margin = new Padding(3);
			linkLabelppGlossaryCallerFontStyle.Name = "linkLabelppGlossaryCallerFontStyle";
			linkLabelppGlossaryCallerFontStyle.RightToLeft = RightToLeft.No;
			linkLabelppGlossaryCallerFontStyle.Size = new Size(59, 15);
			linkLabelppGlossaryCallerFontStyle.TabIndex = 64;
			linkLabelppGlossaryCallerFontStyle.Text = "Font Style";
			linkLabelppGlossaryCallerFontStyle.TextAlign = ContentAlignment.MiddleRight;
			//
			// linkLabelppGlossaryCaller
			//
			linkLabelppGlossaryCaller.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppGlossaryCaller.AutoSize = true;
			linkLabelppGlossaryCaller.Font = new Font("Segoe UI", 9F);
			linkLabelppGlossaryCaller.ForeColor = Color.Black;
			linkLabelppGlossaryCaller.Location = new Point(24, 11);
			linkLabelppGlossaryCaller.Margin = new Padding(3, 3, 3, 7);
			linkLabelppGlossaryCaller.Name = "linkLabelppGlossaryCaller";
			linkLabelppGlossaryCaller.RightToLeft = RightToLeft.No;
			linkLabelppGlossaryCaller.Size = new Size(74, 15);
			linkLabelppGlossaryCaller.TabIndex = 14;
			linkLabelppGlossaryCaller.Text = "Caller Before";
			//
			// linkLabelGlossaryCallerStyle
			//
			linkLabelGlossaryCallerStyle.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
			linkLabelGlossaryCallerStyle.AutoSize = true;
			linkLabelGlossaryCallerStyle.Font = new Font("Segoe UI", 9F);
			linkLabelGlossaryCallerStyle.ForeColor = Color.Black;
			linkLabelGlossaryCallerStyle.Location = new Point(33, 64);
			linkLabelGlossaryCallerStyle.Margin = new Padding(3, 3, 3, 7);
			linkLabelGlossaryCallerStyle.Name = "linkLabelGlossaryCallerStyle";
			linkLabelGlossaryCallerStyle.RightToLeft = RightToLeft.No;
			linkLabelGlossaryCallerStyle.Size = new Size(65, 15);
			linkLabelGlossaryCallerStyle.TabIndex = 13;
			linkLabelGlossaryCallerStyle.Text = "Caller Style";
			linkLabelGlossaryCallerStyle.TextAlign = ContentAlignment.MiddleRight;
			//
			// ppGlossaryCallerAfter
			//
			ppGlossaryCallerAfter.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppGlossaryCallerAfter.Font = new Font("Segoe UI", 9F);
			ppGlossaryCallerAfter.Location = new Point(201, 7);
			ppGlossaryCallerAfter.Name = "ppGlossaryCallerAfter";
			ppGlossaryCallerAfter.RightToLeft = RightToLeft.No;
			ppGlossaryCallerAfter.Size = new Size(30, 23);
			ppGlossaryCallerAfter.TabIndex = 17;
			//
			// linkLabelppGlossaryCallerAfter
			//
			linkLabelppGlossaryCallerAfter.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
			linkLabelppGlossaryCallerAfter.AutoSize = true;
			linkLabelppGlossaryCallerAfter.Font = new Font("Segoe UI", 9F);
			linkLabelppGlossaryCallerAfter.ForeColor = Color.Black;
			linkLabelppGlossaryCallerAfter.Location = new Point(162, 11);
			linkLabelppGlossaryCallerAfter.Margin = new Padding(3, 3, 3, 7);
			linkLabelppGlossaryCallerAfter.Name = "linkLabelppGlossaryCallerAfter";
			linkLabelppGlossaryCallerAfter.RightToLeft = RightToLeft.No;
			linkLabelppGlossaryCallerAfter.Size = new Size(33, 15);
			linkLabelppGlossaryCallerAfter.TabIndex = 18;
			linkLabelppGlossaryCallerAfter.Text = "After";
			//
			// ppGlossaryCaller
			//
			ppGlossaryCaller.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppGlossaryCaller.Font = new Font("Segoe UI", 9F);
			ppGlossaryCaller.Location = new Point(104, 7);
			ppGlossaryCaller.Name = "ppGlossaryCaller";
			ppGlossaryCaller.RightToLeft = RightToLeft.No;
			ppGlossaryCaller.Size = new Size(30, 23);
			ppGlossaryCaller.TabIndex = 16;
			ppGlossaryCaller.Leave += new EventHandler(ppControlEnableDisable);
			//
			// ppGlossaryCallerFontStyle
			//
			ppGlossaryCallerFontStyle.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) |
				   AnchorStyles.Right);
			ppGlossaryCallerFontStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			ppGlossaryCallerFontStyle.Font = new Font("Segoe UI", 9F);
			ppGlossaryCallerFontStyle.FormattingEnabled = true;
			ppGlossaryCallerFontStyle.Location = new Point(248, 60);
			ppGlossaryCallerFontStyle.Margin = new Padding(3, 3, 20, 3);
			ppGlossaryCallerFontStyle.Name = "ppGlossaryCallerFontStyle";
			ppGlossaryCallerFontStyle.RightToLeft = RightToLeft.No;
			ppGlossaryCallerFontStyle.Size = new Size(124, 23);
			ppGlossaryCallerFontStyle.TabIndex = 15;
			//
			// groupBoxNoteFrame
			// 
			groupBoxNoteFrame.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
			this.tableLayoutPanelFootnotesXRefs.SetColumnSpan(groupBoxNoteFrame, 3);
			groupBoxNoteFrame.Controls.Add(this.tableLayoutPanelNoteFrame);
			groupBoxNoteFrame.Font = new Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			groupBoxNoteFrame.Location = new Point(3, 400);
			groupBoxNoteFrame.Name = "groupBoxNoteFrame";
			groupBoxNoteFrame.Size = new Size(811, 117);
			groupBoxNoteFrame.TabIndex = 15;
			groupBoxNoteFrame.TabStop = false;
			groupBoxNoteFrame.Text = "Notes Frame";
			//
			// tableLayoutPanelNoteFrame
			//
			tableLayoutPanelNoteFrame.ColumnCount = 3;
			tableLayoutPanelNoteFrame.ColumnStyles.Add(new ColumnStyle());
			tableLayoutPanelNoteFrame.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.33333F));
			tableLayoutPanelNoteFrame.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 66.66666F));
			tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteFrameStyle, 1, 0);
			tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteGutterRule, 1, 2);
			tableLayoutPanelNoteFrame.Controls.Add(this.linkLabelppNoteFrameGutterWidth, 0, 1);
			tableLayoutPanelNoteFrame.Controls.Add(this.ppSpaceBetweenFNoteAndXRef, 2, 1);
			tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteFrameGutterWidth, 1, 1);
			tableLayoutPanelNoteFrame.Controls.Add(this.ppNoteRule, 2, 0);
			tableLayoutPanelNoteFrame.Controls.Add(this.linkLabelppNoteFrameStyle, 0, 0);
			tableLayoutPanelNoteFrame.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelNoteFrame.Location = new Point(3, 19);
			tableLayoutPanelNoteFrame.Margin = new Padding(0);
			tableLayoutPanelNoteFrame.Name = "tableLayoutPanelNoteFrame";
			tableLayoutPanelNoteFrame.RowCount = 4;
			tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			tableLayoutPanelNoteFrame.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			tableLayoutPanelNoteFrame.Size = new Size(805, 95);
			tableLayoutPanelNoteFrame.TabIndex = 14;
			//
			// ppNoteFrameStyle
			//
			ppNoteFrameStyle.Anchor = (AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right));
			ppNoteFrameStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			ppNoteFrameStyle.Font = new Font("Segoe UI", 9F);
			ppNoteFrameStyle.FormattingEnabled = true;
			ppNoteFrameStyle.Location = new Point(52, 7);
			ppNoteFrameStyle.Margin = new Padding(3, 3, 20, 3);
			ppNoteFrameStyle.Name = "ppNoteFrameStyle";
			ppNoteFrameStyle.Size = new Size(229, 23);
			ppNoteFrameStyle.TabIndex = 25;
			ppNoteFrameStyle.SelectedIndexChanged += new EventHandler(ppNoteFrameStyle_SelectedIndexChanged);
			//
			// ppNoteGutterRule
			//
			ppNoteGutterRule.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppNoteGutterRule.AutoSize = true;
			ppNoteGutterRule.Font = new Font("Segoe UI", 9F);
			ppNoteGutterRule.Location = new Point(52, 67);
			ppNoteGutterRule.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			ppNoteGutterRule.Name = "ppNoteGutterRule";
			ppNoteGutterRule.Size = new System.Drawing.Size(98, 19);
			ppNoteGutterRule.TabIndex = 29;
			ppNoteGutterRule.Text = "Rule in Gutter";
			ppNoteGutterRule.UseVisualStyleBackColor = true;
			//
			// linkLabelppNoteFrameGutterWidth
			//
			linkLabelppNoteFrameGutterWidth.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppNoteFrameGutterWidth.AutoSize = true;
			linkLabelppNoteFrameGutterWidth.Font = new Font("Segoe UI", 9F);
			linkLabelppNoteFrameGutterWidth.ForeColor = Color.Black;
			linkLabelppNoteFrameGutterWidth.Location = new Point(6, 42);
			linkLabelppNoteFrameGutterWidth.Margin = new Padding(3, 3, 3, 7);
			linkLabelppNoteFrameGutterWidth.Name = "linkLabelppNoteFrameGutterWidth";
			linkLabelppNoteFrameGutterWidth.RightToLeft = RightToLeft.No;
			linkLabelppNoteFrameGutterWidth.Size = new Size(40, 15);
			linkLabelppNoteFrameGutterWidth.TabIndex = 23;
			linkLabelppNoteFrameGutterWidth.Text = "Gutter";
			linkLabelppNoteFrameGutterWidth.TextAlign = ContentAlignment.MiddleRight;
			//
			// ppSpaceBetweenFNoteAndXRef
			//
			ppSpaceBetweenFNoteAndXRef.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppSpaceBetweenFNoteAndXRef.AutoSize = true;
			ppSpaceBetweenFNoteAndXRef.Font = new Font("Segoe UI", 9F);
			ppSpaceBetweenFNoteAndXRef.Location = new Point(304, 42);
			ppSpaceBetweenFNoteAndXRef.Name = "ppSpaceBetweenFNoteAndXRef";
			ppSpaceBetweenFNoteAndXRef.Size = new Size(276, 19);
			ppSpaceBetweenFNoteAndXRef.TabIndex = 35;
			ppSpaceBetweenFNoteAndXRef.Text = "Space Between Footnotes and Cross References";
			ppSpaceBetweenFNoteAndXRef.UseVisualStyleBackColor = true;
			//
			// ppNoteFrameGutterWidth
			//
			ppNoteFrameGutterWidth.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left));
			ppNoteFrameGutterWidth.BackColor = Color.White;
			ppNoteFrameGutterWidth.Font = new Font("Segoe UI", 9F);
			ppNoteFrameGutterWidth.ForeColor = Color.Black;
			ppNoteFrameGutterWidth.Location = new Point(52, 38);
			ppNoteFrameGutterWidth.Margin = new Padding(3, 3, 20, 3);
			ppNoteFrameGutterWidth.Name = "ppNoteFrameGutterWidth";
			ppNoteFrameGutterWidth.RightToLeft = RightToLeft.No;
			ppNoteFrameGutterWidth.Size = new Size(90, 23);
			ppNoteFrameGutterWidth.TabIndex = 28;
			ppNoteFrameGutterWidth.Text = "0";
			ppNoteFrameGutterWidth.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			//
			// ppNoteRule
			//
			ppNoteRule.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			ppNoteRule.AutoSize = true;
			ppNoteRule.Checked = true;
			ppNoteRule.CheckState = CheckState.Checked;
			ppNoteRule.Font = new Font("Segoe UI", 9F);
			ppNoteRule.Location = new Point(304, 11);
			ppNoteRule.Name = "ppNoteRule";
			ppNoteRule.Size = new Size(184, 19);
			ppNoteRule.TabIndex = 0;
			ppNoteRule.Text = "Rule Between Body and Notes";
			ppNoteRule.UseVisualStyleBackColor = true;
			//
			// linkLabelppNoteFrameStyle
			//
			linkLabelppNoteFrameStyle.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppNoteFrameStyle.AutoSize = true;
			linkLabelppNoteFrameStyle.Font = new Font("Segoe UI", 9F);
			linkLabelppNoteFrameStyle.ForeColor = Color.Black;
			linkLabelppNoteFrameStyle.Location = new Point(3, 11);
			linkLabelppNoteFrameStyle.Margin = new Padding(3, 3, 3, 7);
			linkLabelppNoteFrameStyle.Name = "linkLabelppNoteFrameStyle";
			linkLabelppNoteFrameStyle.RightToLeft = RightToLeft.No;
			linkLabelppNoteFrameStyle.Size = new Size(43, 15);
			linkLabelppNoteFrameStyle.TabIndex = 23;
			linkLabelppNoteFrameStyle.Text = "Layout";
			linkLabelppNoteFrameStyle.TextAlign = ContentAlignment.MiddleRight;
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
			//  linkLabelCatName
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
			//  linkLabelCatStyles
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
			//  linkLabelImagePlacement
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
			this.ppEFNoteIncludeReference.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			this.ppEFNoteIncludeReference.AutoSize = true;
			this.ppEFNoteIncludeReference.Checked = true;
			this.ppEFNoteIncludeReference.CheckState = CheckState.Checked;
			this.tableLayoutPanelExtendedNotes.SetColumnSpan(this.ppEFNoteIncludeReference, 2);
			this.ppEFNoteIncludeReference.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppEFNoteIncludeReference.Location = new System.Drawing.Point(3, 181);
			this.ppEFNoteIncludeReference.Margin = new Padding(3, 0, 3, 0);
			this.ppEFNoteIncludeReference.Name = "ppEFNoteIncludeReference";
			this.ppEFNoteIncludeReference.Size = new System.Drawing.Size(156, 19);
			this.ppEFNoteIncludeReference.TabIndex = 1005;
			this.ppEFNoteIncludeReference.Text = "Include Origin Reference";
			this.ppEFNoteIncludeReference.UseVisualStyleBackColor = true;
			//
			// linkLabelppEFNoteNumbering
			//
			this.linkLabelppEFNoteNumbering.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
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
			this.ppEFNoteNumbering.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left));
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
			this.ppEFNoteCallerSequence.Anchor = (AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right));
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
			this.linkLabelppEFNoteCallerSequence.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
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
			this.linkLabelEFNoteCallerStyle.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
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
			this.ppHideEFNoteCallee.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			this.ppHideEFNoteCallee.AutoSize = true;
			this.ppHideEFNoteCallee.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHideEFNoteCallee.Location = new System.Drawing.Point(104, 151);
			this.ppHideEFNoteCallee.Margin = new Padding(3, 0, 3, 0);
			this.ppHideEFNoteCallee.Name = "ppHideEFNoteCallee";
			this.ppHideEFNoteCallee.Size = new System.Drawing.Size(91, 19);
			this.ppHideEFNoteCallee.TabIndex = 1004;
			this.ppHideEFNoteCallee.Text = "Hide Callees";
			this.ppHideEFNoteCallee.UseVisualStyleBackColor = true;
			//
			// ppEFNoteCallerFontStyle
			//
			this.ppEFNoteCallerFontStyle.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left));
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
			this.linkLabelppEFNoteCallerFontName.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left);
			this.linkLabelppEFNoteCallerFontName.AutoSize = true;
			this.linkLabelppEFNoteCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppEFNoteCallerFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppEFNoteCallerFontName.Location = new System.Drawing.Point(104, 66);
			this.linkLabelppEFNoteCallerFontName.Margin = new System.Windows.Forms.Padding(3);
		}
#endregion Project Publishing UI
	}
}
