namespace HelpSystem
{
    partial class HelpBrowserForm
    {
        private System.ComponentModel.IContainer components;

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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HelpBrowserForm));
            this.uiSearch = new System.Windows.Forms.TextBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.uiCreateNew = new System.Windows.Forms.LinkLabel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.uiCreateGuide = new System.Windows.Forms.LinkLabel();
            this.uiEditGuide = new System.Windows.Forms.LinkLabel();
            this.uiDeleteGuide = new System.Windows.Forms.LinkLabel();
            this.uiOptions = new System.Windows.Forms.LinkLabel();
            this.uiBrowser = new quavitra.HtmlEditorAdaptorWithoutWsPreWrapAndWithPrintAndFindDialogEnabled();
            this.uiBack = new System.Windows.Forms.Button();
            this.uiOptionsMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.uiOptionsSynchronize = new System.Windows.Forms.ToolStripMenuItem();
            this.exportAsXmlToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.advancedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exportVisibleQuestionsListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.printFromQuestionsListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exportAuthorListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.externalTranslationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.importTranslationXMLToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exportTranslationXMLToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.compareToHelpFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.uiSearchTimer = new System.Windows.Forms.Timer(this.components);
            this.uiSaveXmlFileDialog = new PtxUtils.UI.SaveFileDialogAdapter();
            this.uiOpenXmlFileDialog = new PtxUtils.UI.OpenFileDialogAdapter();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.uiOptionsMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // uiSearch
            // 
            this.uiSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.uiSearch.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uiSearch.Location = new System.Drawing.Point(27, 2);
            this.uiSearch.Margin = new System.Windows.Forms.Padding(2, 2, 0, 2);
            this.uiSearch.Name = "uiSearch";
            this.uiSearch.Size = new System.Drawing.Size(513, 21);
            this.uiSearch.TabIndex = 0;
            this.uiSearch.TextChanged += new System.EventHandler(this.uiSearch_TextChanged);
            // 
            // pictureBox1
            // 
            this.pictureBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.Location = new System.Drawing.Point(540, 5);
            this.pictureBox1.Margin = new System.Windows.Forms.Padding(0, 2, 2, 2);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(15, 15);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBox1.TabIndex = 1;
            this.pictureBox1.TabStop = false;
            // 
            // uiCreateNew
            // 
            this.uiCreateNew.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.uiCreateNew.AutoSize = true;
            this.uiCreateNew.LinkColor = System.Drawing.Color.FromArgb(((int)(((byte)(36)))), ((int)(((byte)(92)))), ((int)(((byte)(167)))));
            this.uiCreateNew.Location = new System.Drawing.Point(2, 0);
            this.uiCreateNew.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.uiCreateNew.Name = "uiCreateNew";
            this.uiCreateNew.Size = new System.Drawing.Size(155, 13);
            this.uiCreateNew.TabIndex = 2;
            this.uiCreateNew.TabStop = true;
            this.uiCreateNew.Text = "Create new Question/Answer...";
            this.uiCreateNew.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.uiCreateNew_LinkClicked);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.uiSearch, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.uiBrowser, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.pictureBox1, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.uiBack, 0, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(9, 10);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(557, 496);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.SetColumnSpan(this.flowLayoutPanel1, 3);
            this.flowLayoutPanel1.Controls.Add(this.uiCreateNew);
            this.flowLayoutPanel1.Controls.Add(this.uiCreateGuide);
            this.flowLayoutPanel1.Controls.Add(this.uiEditGuide);
            this.flowLayoutPanel1.Controls.Add(this.uiDeleteGuide);
            this.flowLayoutPanel1.Controls.Add(this.uiOptions);
            this.flowLayoutPanel1.Location = new System.Drawing.Point(2, 481);
            this.flowLayoutPanel1.Margin = new System.Windows.Forms.Padding(2);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(553, 13);
            this.flowLayoutPanel1.TabIndex = 3;
            // 
            // uiCreateGuide
            // 
            this.uiCreateGuide.AutoSize = true;
            this.uiCreateGuide.LinkColor = System.Drawing.Color.FromArgb(((int)(((byte)(36)))), ((int)(((byte)(92)))), ((int)(((byte)(167)))));
            this.uiCreateGuide.Location = new System.Drawing.Point(161, 0);
            this.uiCreateGuide.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.uiCreateGuide.Name = "uiCreateGuide";
            this.uiCreateGuide.Size = new System.Drawing.Size(78, 13);
            this.uiCreateGuide.TabIndex = 3;
            this.uiCreateGuide.TabStop = true;
            this.uiCreateGuide.Text = "Create Guide...";
            this.uiCreateGuide.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.uiCreateGuide_LinkClicked);
            // 
            // uiEditGuide
            // 
            this.uiEditGuide.AutoSize = true;
            this.uiEditGuide.LinkColor = System.Drawing.Color.FromArgb(((int)(((byte)(36)))), ((int)(((byte)(92)))), ((int)(((byte)(167)))));
            this.uiEditGuide.Location = new System.Drawing.Point(243, 0);
            this.uiEditGuide.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.uiEditGuide.Name = "uiEditGuide";
            this.uiEditGuide.Size = new System.Drawing.Size(65, 13);
            this.uiEditGuide.TabIndex = 4;
            this.uiEditGuide.TabStop = true;
            this.uiEditGuide.Text = "Edit Guide...";
            this.uiEditGuide.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.uiEditGuide_LinkClicked);
            // 
            // uiDeleteGuide
            // 
            this.uiDeleteGuide.AutoSize = true;
            this.uiDeleteGuide.LinkColor = System.Drawing.Color.FromArgb(((int)(((byte)(36)))), ((int)(((byte)(92)))), ((int)(((byte)(167)))));
            this.uiDeleteGuide.Location = new System.Drawing.Point(312, 0);
            this.uiDeleteGuide.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.uiDeleteGuide.Name = "uiDeleteGuide";
            this.uiDeleteGuide.Size = new System.Drawing.Size(69, 13);
            this.uiDeleteGuide.TabIndex = 5;
            this.uiDeleteGuide.TabStop = true;
            this.uiDeleteGuide.Text = "Delete Guide";
            this.uiDeleteGuide.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.uiDeleteGuide_LinkClicked);
            // 
            // uiOptions
            // 
            this.uiOptions.AutoSize = true;
            this.uiOptions.LinkColor = System.Drawing.Color.FromArgb(((int)(((byte)(36)))), ((int)(((byte)(92)))), ((int)(((byte)(167)))));
            this.uiOptions.Location = new System.Drawing.Point(385, 0);
            this.uiOptions.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.uiOptions.Name = "uiOptions";
            this.uiOptions.Size = new System.Drawing.Size(52, 13);
            this.uiOptions.TabIndex = 6;
            this.uiOptions.TabStop = true;
            this.uiOptions.Text = "Options...";
            this.uiOptions.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.uiOptions_LinkClicked);
            // 
            // uiBrowser
            // 
            this.uiBrowser.AcceptsReturn = true;
            this.uiBrowser.AcceptsTab = false;
            this.uiBrowser.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uiBrowser.BackColor = System.Drawing.Color.White;
            this.uiBrowser.ChangeCookie = ((uint)(0u));
            this.tableLayoutPanel1.SetColumnSpan(this.uiBrowser, 3);
            this.uiBrowser.CurrentElement = null;
            this.uiBrowser.DefaultPreamble = quavitra.EncodingType.UTF8;
            this.uiBrowser.DocumentEncoding = quavitra.EncodingType.WindowsCurrent;
            this.uiBrowser.IsActivationEnabled = true;
            this.uiBrowser.IsActiveContentEnabled = true;
            this.uiBrowser.IsAutoCompleteEnabled = false;
            this.uiBrowser.IsContextMenuEnabled = true;
            this.uiBrowser.IsDesignMode = false;
            this.uiBrowser.IsDivOnEnter = false;
            this.uiBrowser.IsScrollBarShown = true;
            this.uiBrowser.Location = new System.Drawing.Point(2, 27);
            this.uiBrowser.Margin = new System.Windows.Forms.Padding(2);
            this.uiBrowser.Name = "uiBrowser";
            this.uiBrowser.NeedsActivation = false;
            this.uiBrowser.OpenLinksInNewWindow = false;
            this.uiBrowser.OptionKeyPath = null;
            this.uiBrowser.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Left;
            this.uiBrowser.SelectionBackColor = System.Drawing.Color.Empty;
            this.uiBrowser.SelectionBullets = false;
            this.uiBrowser.SelectionFont = null;
            this.uiBrowser.SelectionForeColor = System.Drawing.Color.Empty;
            this.uiBrowser.SelectionNumbering = false;
            this.uiBrowser.Size = new System.Drawing.Size(553, 450);
            this.uiBrowser.TabIndex = 3;
            this.uiBrowser.BeforeNavigate += new quavitra.BeforeNavigateEventHandler(this.uiBrowser_BeforeNavigate);
            // 
            // uiBack
            // 
            this.uiBack.AutoSize = true;
            this.uiBack.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.uiBack.Image = ((System.Drawing.Image)(resources.GetObject("uiBack.Image")));
            this.uiBack.Location = new System.Drawing.Point(2, 2);
            this.uiBack.Margin = new System.Windows.Forms.Padding(2);
            this.uiBack.Name = "uiBack";
            this.uiBack.Size = new System.Drawing.Size(21, 21);
            this.uiBack.TabIndex = 4;
            this.uiBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.uiBack.UseVisualStyleBackColor = true;
            this.uiBack.Click += new System.EventHandler(this.uiBack_Click);
            // 
            // uiOptionsMenu
            // 
            this.uiOptionsMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.uiOptionsSynchronize,
            this.exportAsXmlToolStripMenuItem,
            this.advancedToolStripMenuItem});
            this.uiOptionsMenu.Name = "uiOptionsMenu";
            this.uiOptionsMenu.Size = new System.Drawing.Size(188, 70);
            // 
            // uiOptionsSynchronize
            // 
            this.uiOptionsSynchronize.Name = "uiOptionsSynchronize";
            this.uiOptionsSynchronize.Size = new System.Drawing.Size(187, 22);
            this.uiOptionsSynchronize.Text = "Update Help";
            this.uiOptionsSynchronize.Click += new System.EventHandler(this.uiOptionsSynchronize_Click);
            // 
            // exportAsXmlToolStripMenuItem
            // 
            this.exportAsXmlToolStripMenuItem.Name = "exportAsXmlToolStripMenuItem";
            this.exportAsXmlToolStripMenuItem.Size = new System.Drawing.Size(187, 22);
            this.exportAsXmlToolStripMenuItem.Text = "Export Help As XML...";
            this.exportAsXmlToolStripMenuItem.Click += new System.EventHandler(this.exportAsXmlToolStripMenuItem_Click);
            // 
            // advancedToolStripMenuItem
            // 
            this.advancedToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.exportVisibleQuestionsListToolStripMenuItem,
            this.printFromQuestionsListToolStripMenuItem,
            this.exportAuthorListToolStripMenuItem,
            this.externalTranslationToolStripMenuItem,
            this.compareToHelpFileToolStripMenuItem});
            this.advancedToolStripMenuItem.Name = "advancedToolStripMenuItem";
            this.advancedToolStripMenuItem.Size = new System.Drawing.Size(187, 22);
            this.advancedToolStripMenuItem.Text = "Advanced";
            // 
            // exportVisibleQuestionsListToolStripMenuItem
            // 
            this.exportVisibleQuestionsListToolStripMenuItem.Name = "exportVisibleQuestionsListToolStripMenuItem";
            this.exportVisibleQuestionsListToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
            this.exportVisibleQuestionsListToolStripMenuItem.Text = "Export Visible Questions List";
            this.exportVisibleQuestionsListToolStripMenuItem.Click += new System.EventHandler(this.exportVisibleQuestionsListToolStripMenuItem_Click);
            // 
            // printFromQuestionsListToolStripMenuItem
            // 
            this.printFromQuestionsListToolStripMenuItem.Name = "printFromQuestionsListToolStripMenuItem";
            this.printFromQuestionsListToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
            this.printFromQuestionsListToolStripMenuItem.Text = "Export Html From Questions List";
            this.printFromQuestionsListToolStripMenuItem.Click += new System.EventHandler(this.printFromQuestionsListToolStripMenuItem_Click);
            // 
            // exportAuthorListToolStripMenuItem
            // 
            this.exportAuthorListToolStripMenuItem.Name = "exportAuthorListToolStripMenuItem";
            this.exportAuthorListToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
            this.exportAuthorListToolStripMenuItem.Text = "Export Author List";
            this.exportAuthorListToolStripMenuItem.Click += new System.EventHandler(this.exportAuthorListToolStripMenuItem_Click);
            // 
            // externalTranslationToolStripMenuItem
            // 
            this.externalTranslationToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.importTranslationXMLToolStripMenuItem,
            this.exportTranslationXMLToolStripMenuItem});
            this.externalTranslationToolStripMenuItem.Name = "externalTranslationToolStripMenuItem";
            this.externalTranslationToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
            this.externalTranslationToolStripMenuItem.Text = "External Translation";
            // 
            // importTranslationXMLToolStripMenuItem
            // 
            this.importTranslationXMLToolStripMenuItem.Name = "importTranslationXMLToolStripMenuItem";
            this.importTranslationXMLToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            this.importTranslationXMLToolStripMenuItem.Text = "Import Translation XML...";
            this.importTranslationXMLToolStripMenuItem.Click += new System.EventHandler(this.importTranslationXMLToolStripMenuItem_Click);
            // 
            // exportTranslationXMLToolStripMenuItem
            // 
            this.exportTranslationXMLToolStripMenuItem.Name = "exportTranslationXMLToolStripMenuItem";
            this.exportTranslationXMLToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            this.exportTranslationXMLToolStripMenuItem.Text = "Export Translation XML...";
            this.exportTranslationXMLToolStripMenuItem.Click += new System.EventHandler(this.exportTranslationXMLToolStripMenuItem_Click);
            // 
            // compareToHelpFileToolStripMenuItem
            // 
            this.compareToHelpFileToolStripMenuItem.Name = "compareToHelpFileToolStripMenuItem";
            this.compareToHelpFileToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
            this.compareToHelpFileToolStripMenuItem.Text = "Compare To Help File...";
            this.compareToHelpFileToolStripMenuItem.Click += new System.EventHandler(this.compareToHelpFileToolStripMenuItem_Click);
            // 
            // uiSearchTimer
            // 
            this.uiSearchTimer.Interval = 700;
            this.uiSearchTimer.Tick += new System.EventHandler(this.uiSearchTimer_Tick);
            // 
            // uiSaveXmlFileDialog
            // 
            this.uiSaveXmlFileDialog.DefaultExt = "xml";
            this.uiSaveXmlFileDialog.Filter = "XML files|*.xml";
            this.uiSaveXmlFileDialog.Title = "Save Help XML File";
            // 
            // uiOpenXmlFileDialog
            // 
            this.uiOpenXmlFileDialog.DefaultExt = "xml";
            this.uiOpenXmlFileDialog.Filter = "XML files|*.xml";
            // 
            // HelpBrowserForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(575, 516);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(2);
            this.Name = "HelpBrowserForm";
            this.Text = "Help";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.HelpBrowserForm_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.HelpBrowserForm_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.uiOptionsMenu.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.TextBox uiSearch;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.LinkLabel uiCreateNew;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private quavitra.HtmlEditorAdaptorWithoutWsPreWrapAndWithPrintAndFindDialogEnabled uiBrowser;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.LinkLabel uiCreateGuide;
        private System.Windows.Forms.LinkLabel uiEditGuide;
        private System.Windows.Forms.Button uiBack;
        private System.Windows.Forms.LinkLabel uiDeleteGuide;
        private System.Windows.Forms.LinkLabel uiOptions;
        private System.Windows.Forms.ContextMenuStrip uiOptionsMenu;
        private System.Windows.Forms.ToolStripMenuItem uiOptionsSynchronize;
        private System.Windows.Forms.Timer uiSearchTimer;
        private System.Windows.Forms.ToolStripMenuItem exportAsXmlToolStripMenuItem;
        private PtxUtils.UI.SaveFileDialogAdapter uiSaveXmlFileDialog;
        private System.Windows.Forms.ToolStripMenuItem advancedToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem exportVisibleQuestionsListToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem printFromQuestionsListToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem exportAuthorListToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem externalTranslationToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem importTranslationXMLToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem exportTranslationXMLToolStripMenuItem;
        private PtxUtils.UI.OpenFileDialogAdapter uiOpenXmlFileDialog;
        private System.Windows.Forms.ToolStripMenuItem compareToHelpFileToolStripMenuItem;
    }
}
