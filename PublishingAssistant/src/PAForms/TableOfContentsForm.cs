/*
 * A Windows Forms dialog that lets the user pick a title and up to three content fields, then
 * inserts or replaces a table of contents at an InDesign insertion point through a TableOfContents
 * helper. LoadForm fills the combo boxes from the ContentCode enum, using the labels in
 * localizedCodes, and preselects any existing table's settings. The Edit Data button builds a
 * DataTable with one row per document and book code. It shows that table in a separate dialog and
 * writes accepted edits back through the helper. OK hides the form and performs the insertion with
 * the current selections.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    public class TableOfContentsForm : Form
    {
        /// <summary>Insertion point given when this form is shown</summary>
        InDesign.InsertionPoint selectedPoint;
        private readonly InDesign.Document idDocument;
        private PADocument document;
        private PABook book;
        private bool isDiglot;
        private TableOfContents table;
        /// <summary>
        /// Reads the code stored as the Key of the selected ListItem; these three properties only
        /// hold a value once LoadForm has filled the boxes and set a selection.
        /// </summary>
        private TableOfContents.ContentCode firstCode =>
            (TableOfContents.ContentCode)((ListItem)uiFirstComboBox.SelectedItem).Key;
        private TableOfContents.ContentCode secondCode =>
            (TableOfContents.ContentCode)((ListItem)uiSecondComboBox.SelectedItem).Key;
        private TableOfContents.ContentCode thirdCode =>
            (TableOfContents.ContentCode)((ListItem)uiThirdComboBox.SelectedItem).Key;
        /// <summary>
        /// Label for each code, filled in LoadForm and then reused as combo item text, as the
        /// lookup key when restoring a found table, and as DataTable column headers.
        /// </summary>
        private Dictionary<TableOfContents.ContentCode, string> localizedCodes =
            new();

        public TableOfContentsForm()
        {
            InitializeComponent();
            // Runs after InitializeComponent because the controls it localizes must already exist.
            ParatextLocalizer.Ctrl(this);
        }

        public TableOfContentsForm(InDesign.InsertionPoint point, PADocument document, PABook book) :
            this()
        {
            Icon = ResourceUtilities.GetIconResource("PA7");
            selectedPoint = point;
            this.document = document;
            this.book = book;
            idDocument = document.IDDoc as InDesign.Document;
            // The form is treated as diglot only when the job has an import diglot directory; this
            // decides whether Secondary codes are offered.
            isDiglot = Directory.Exists(PathUtilities.GetImportDiglotDirectory(document.Job.JobDirectory));
            // The helper is bound to this document, book and insertion point, so every later find,
            // collect and insert works against them.
            this.table = new(document, book, point);
        }

        private void TableOfContentsForm_Load(object sender, EventArgs e)
        {
            // If loading throws, CatchClickExceptions returns false and the dialog closes instead
            // of showing half-filled boxes.
            if (!DebugUtilities.CatchClickExceptions(LoadForm))
                this.Close();
        }

        private void LoadForm()
        {
            var settings = PAGlobal.AppSettings;
            settings.SetFormPosition(this, true);

            localizedCodes[TableOfContents.ContentCode.None] = Localizer.Str("None");

            // The marker suffixes such as (\h) and (\toca1) are appended outside Localizer.Str, so
            // translation never changes them.
            if (isDiglot) {
                localizedCodes[TableOfContents.ContentCode.LongName] = Localizer.Str("Long Name (Primary)");
                localizedCodes[TableOfContents.ContentCode.ShortName] = Localizer.Str("Short Name (Primary)");
                localizedCodes[TableOfContents.ContentCode.Abbreviation] = Localizer.Str("Abbreviation (Primary)");
                localizedCodes[TableOfContents.ContentCode.Header] = Localizer.Str("Header (Primary)") + " (\\h)";
                localizedCodes[TableOfContents.ContentCode.Alternate1] = Localizer.Str("Alternate Long Name (Primary)") + " (\\toca1)";
                localizedCodes[TableOfContents.ContentCode.Alternate2] = Localizer.Str("Alternate Short Name (Primary)") + " (\\toca2)";
                localizedCodes[TableOfContents.ContentCode.Alternate3] = Localizer.Str("Alternate Abbreviation (Primary)") + " (\\toca3)";
                localizedCodes[TableOfContents.ContentCode.LongNameSecondary] = Localizer.Str("Long Name (Secondary)");
                localizedCodes[TableOfContents.ContentCode.ShortNameSecondary] = Localizer.Str("Short Name (Secondary)");
                localizedCodes[TableOfContents.ContentCode.AbbreviationSecondary] = Localizer.Str("Abbreviation (Secondary)");
                localizedCodes[TableOfContents.ContentCode.HeaderSecondary] = Localizer.Str("Header (Secondary)") + " (\\h)";
                localizedCodes[TableOfContents.ContentCode.Alternate1Secondary] = Localizer.Str("Alternate Long Name (Secondary)") + " (\\toca1)";
                localizedCodes[TableOfContents.ContentCode.Alternate2Secondary] = Localizer.Str("Alternate Short Name (Secondary)") + " (\\toca2)";
                localizedCodes[TableOfContents.ContentCode.Alternate3Secondary] = Localizer.Str("Alternate Abbreviation (Secondary)") + " (\\toca3)";
            }
            else {
                localizedCodes[TableOfContents.ContentCode.LongName] = Localizer.Str("Long Name");
                localizedCodes[TableOfContents.ContentCode.ShortName] = Localizer.Str("Short Name");
                localizedCodes[TableOfContents.ContentCode.Abbreviation] = Localizer.Str("Abbreviation");
                localizedCodes[TableOfContents.ContentCode.Header] = Localizer.Str("Header") + " (\\h)";
                localizedCodes[TableOfContents.ContentCode.Alternate1] = Localizer.Str("Alternate Long Name") + " (\\toca1)";
                localizedCodes[TableOfContents.ContentCode.Alternate2] = Localizer.Str("Alternate Short Name") + " (\\toca2)";
                localizedCodes[TableOfContents.ContentCode.Alternate3] = Localizer.Str("Alternate Abbreviation") + " (\\toca3)";
            }

            foreach (TableOfContents.ContentCode key in Enum.GetValues(typeof(TableOfContents.ContentCode)).Cast<TableOfContents.ContentCode>()) {
                // Outside diglot mode, only codes whose enum value is below LongNameSecondary are
                // offered, matching the labels added in the else branch above.
                if (isDiglot || key < TableOfContents.ContentCode.LongNameSecondary) {
                    // Include "none" in second and third combo boxes.
                    if (key > TableOfContents.ContentCode.None)
                        uiFirstComboBox.Items.Add(new ListItem(localizedCodes[key], key));
                    uiSecondComboBox.Items.Add(new ListItem(localizedCodes[key], key));
                    uiThirdComboBox.Items.Add(new ListItem(localizedCodes[key], key));
                }
            }

            // Index 0 is the lowest-valued code each box received; the first box never contains
            // None, so a real field is always selected there.
            uiFirstComboBox.SelectedIndex = 0;
            uiSecondComboBox.SelectedIndex = 0;
            uiThirdComboBox.SelectedIndex = 0;

            // When an existing table is found, its three codes and title are applied; selection is
            // matched by the localized label text, not by the enum value.
            Tuple<TableOfContents.ContentCode, TableOfContents.ContentCode, TableOfContents.ContentCode, string> foundCodes =
                table.FindExistingTable(true);
            if (foundCodes != null) {
                FormUtilities.SetComboListIndexByKey(localizedCodes[foundCodes.Item1], uiFirstComboBox);
                FormUtilities.SetComboListIndexByKey(localizedCodes[foundCodes.Item2], uiSecondComboBox);
                FormUtilities.SetComboListIndexByKey(localizedCodes[foundCodes.Item3], uiThirdComboBox);
                uiTitleTextBox.Text = foundCodes.Item4;
            }
            FormUtilities.FrontForm(this);

            // Above 100% scaling, named controls get fixed sizes as (name, width, height); the
            // panel entries use width 0 with heights of 28 and 35, close to the designer's 28 and
            // 34 pixel rows.
            if (FormUtilities.DpiScalingFactor(this) > 1) {
                List<Tuple<string, int, int>> changes = new()
                {
                    new Tuple<string, int, int>(nameof(uiTitleTextBox), 457, 23),
                    new Tuple<string, int, int>("uiMainTableLayoutPanel-0", 0, 28),
                    new Tuple<string, int, int>("uiMainTableLayoutPanel-1", 0, 28),
                    new Tuple<string, int, int>("uiMainTableLayoutPanel-2", 0, 28),
                    new Tuple<string, int, int>("uiMainTableLayoutPanel-3", 0, 28),
                    new Tuple<string, int, int>("uiMainTableLayoutPanel-4", 0, 35),
                    new Tuple<string, int, int>(nameof(uiCancelButton), 75, 23),
                    new Tuple<string, int, int>(nameof(uiOKButton), 75, 23),
                    new Tuple<string, int, int>(nameof(uiEditDataButton), 125, 23),
                };

                FormUtilities.SetControlSizes(this, changes);
            }
        }

        private void uiOKButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(OKClick );
        }

        private void OKClick()
        {
            // The form is hidden before the insertion runs; the OK button's DialogResult closes it
            // after this handler returns.
            Visible = false;
            ErrorUtils.LogParameters("uiFirstComboBox.Text", uiFirstComboBox.Text,
                "uiSecondComboBox.Text", uiSecondComboBox.Text,
                "uiThirdComboBox.Text", uiThirdComboBox.Text);
            string title = uiTitleTextBox.Text;
            // The second and third codes may be None, which the helper receives unchanged.
            table.InsertTableOfContents(title, firstCode, secondCode, thirdCode);
        }

        /// <summary>
        /// Passed as a callback to CollectDataFromDocuments; each document yields one (file name,
        /// book code) pair per BookNameInfos entry, so a document with two entries gives two pairs
        /// sharing the same name.
        /// </summary>
        private List<Tuple<string, string>> CollectNamesAndCodes(PADocument openDocument)
        {
            string docPath = openDocument.FilePath;
            string docFileName = Path.GetFileName(docPath).EnsureNotEndsWith(".indd");
            return openDocument.Preferences.BookNameInfos.ValueEnumerator.Select(
                bookNameInfo => new Tuple<string, string>(docFileName, bookNameInfo.Code)
                ).ToList();
        }

        private void uiEditDataButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() => {
                Visible = false;
                try {
                ErrorUtils.LogParameters("uiFirstComboBox.Text", uiFirstComboBox.Text,
                    "uiSecondComboBox.Text", uiSecondComboBox.Text,
                    "uiThirdComboBox.Text", uiThirdComboBox.Text);

                // Because && binds tighter than ||, the None exemption applies only to the second
                // and third codes. The first code can never be None, so second=None with
                // third=None passes, while second=Header with third=Header throws.
                if (firstCode == secondCode || firstCode == thirdCode || secondCode == thirdCode && secondCode != TableOfContents.ContentCode.None)
                    throw new InvalidPADataException(
                        "Duplicate codes are not allowed.",
                        Localizer.Str("Duplicate codes are not allowed."));

                // Each pair becomes one row of the grid below, in the order returned.
                List<Tuple<string, string>> BookList = table.CollectDataFromDocuments(CollectNamesAndCodes);

                // A third field forces the second column even when the second code is None. With
                // second=None and third=Header, the columns are Document, Code, first, the None
                // label and Header.
                bool includeThirdColumn = thirdCode != TableOfContents.ContentCode.None;
                bool includeSecondColumn = includeThirdColumn || secondCode != TableOfContents.ContentCode.None;
                DataTable source = new DataTable();
                source.Columns.Add(Localizer.Str("Document"), typeof(string));
                source.Columns.Add(Localizer.Str("Code"), typeof(string));
                // DataTable column names must be unique. The duplicate check above keeps the code
                // columns distinct, and two None codes never reach this point as separate columns.
                source.Columns.Add(localizedCodes[firstCode], typeof(string));
                if (includeSecondColumn) {
                    source.Columns.Add(localizedCodes[secondCode], typeof(string));
                }
                if (includeThirdColumn) {
                    source.Columns.Add(localizedCodes[thirdCode], typeof(string));
                }

                // The row's value count must match the columns added above, so each branch mirrors
                // the includeSecondColumn and includeThirdColumn choices.
                foreach ((string docName, string bookCode) in BookList) {
                    string firstCodeValue = table.GetUserCodeValue(docName, bookCode, firstCode);
                    if (includeThirdColumn) {
                        string secondCodeValue = table.GetUserCodeValue(docName, bookCode, secondCode);
                        string thirdCodeValue = table.GetUserCodeValue(docName, bookCode, thirdCode);
                        source.Rows.Add(docName, bookCode, firstCodeValue, secondCodeValue, thirdCodeValue);
                    }
                    else if (includeSecondColumn) {
                        string secondCodeValue = table.GetUserCodeValue(docName, bookCode, secondCode);
                        source.Rows.Add(docName, bookCode, firstCodeValue, secondCodeValue);
                    }
                    else
                        source.Rows.Add(docName, bookCode, firstCodeValue);
                }

                // Only when the data dialog returns OK is the table handed to SetUserCodeValues,
                // with the same three codes that shaped its columns; Cancel discards the edits.
                using (TableOfContentsDataForm codesForm = new(source)) {
                    if (codesForm.PAShowDialog(this) == DialogResult.OK) {
                        table.SetUserCodeValues(source, firstCode, secondCode, thirdCode);
                    }
                }
                }
                finally {
                    // Visible is restored even if an exception is thrown above, such as the
                    // duplicate check.
                    Visible = true;
                }
            });
        }

        /// <summary>
        /// Drives the form without showing it: it loads directly, bypassing the Load event's
        /// exception handling. It picks each box's entry from UI.InputBoxResponse, inserts, and
        /// reports OK whatever the outcome of the insertion.
        /// </summary>
        public DialogResult RunTest()
        {
            LoadForm();
            FormUtilities.SetComboBoxIndex(UI.InputBoxResponse, uiFirstComboBox, false);
            FormUtilities.SetComboBoxIndex(UI.InputBoxResponse, uiSecondComboBox, false);
            FormUtilities.SetComboBoxIndex(UI.InputBoxResponse, uiThirdComboBox, false);
            OKClick();
            return DialogResult.OK;
        }

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is released here; the helper and the InDesign objects
            // held in fields are not disposed by this form.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-created controls: a two-column layout of labels and inputs, with a
        /// right-to-left button row holding Cancel, OK and Edit Data.
        /// </summary>
        private TableLayoutPanel uiMainTableLayoutPanel;
        private ComboBox uiSecondComboBox;
        private Label uiFirstLabel;
        private TextBox uiTitleTextBox;
        private Label uiTitleLabel;
        private Label uiSecondLabel;
        private ComboBox uiFirstComboBox;
        private FlowLayoutPanel uiButtonFlowLayoutPanel;
        private Button uiOKButton;
        private Button uiCancelButton;
        private Button uiEditDataButton;
        private ComboBox uiThirdComboBox;
        private Label uiThirdLabel;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.uiMainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.uiThirdComboBox = new System.Windows.Forms.ComboBox();
            this.uiSecondComboBox = new System.Windows.Forms.ComboBox();
            this.uiFirstLabel = new System.Windows.Forms.Label();
            this.uiTitleTextBox = new System.Windows.Forms.TextBox();
            this.uiTitleLabel = new System.Windows.Forms.Label();
            this.uiSecondLabel = new System.Windows.Forms.Label();
            this.uiFirstComboBox = new System.Windows.Forms.ComboBox();
            this.uiButtonFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.uiCancelButton = new System.Windows.Forms.Button();
            this.uiOKButton = new System.Windows.Forms.Button();
            this.uiEditDataButton = new System.Windows.Forms.Button();
            this.uiThirdLabel = new System.Windows.Forms.Label();
            this.uiMainTableLayoutPanel.SuspendLayout();
            this.uiButtonFlowLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // uiMainTableLayoutPanel
            // 
            this.uiMainTableLayoutPanel.AutoSize = true;
            this.uiMainTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.uiMainTableLayoutPanel.ColumnCount = 2;
            this.uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80F));
            this.uiMainTableLayoutPanel.Controls.Add(this.uiThirdComboBox, 1, 3);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiSecondComboBox, 1, 2);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiFirstLabel, 0, 1);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiTitleTextBox, 1, 0);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiTitleLabel, 0, 0);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiSecondLabel, 0, 2);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiFirstComboBox, 1, 1);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiButtonFlowLayoutPanel, 1, 4);
            this.uiMainTableLayoutPanel.Controls.Add(this.uiThirdLabel, 0, 3);
            this.uiMainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiMainTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.uiMainTableLayoutPanel.Name = "uiMainTableLayoutPanel";
            this.uiMainTableLayoutPanel.Padding = new System.Windows.Forms.Padding(0, 0, 13, 0);
            this.uiMainTableLayoutPanel.RowCount = 5;
            this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
            this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
            this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
            this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
            this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
            this.uiMainTableLayoutPanel.Size = new System.Drawing.Size(591, 172);
            this.uiMainTableLayoutPanel.TabIndex = 0;
            // 
            // uiThirdComboBox
            // 
            this.uiThirdComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiThirdComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uiThirdComboBox.FormattingEnabled = true;
            this.uiThirdComboBox.Location = new System.Drawing.Point(118, 87);
            this.uiThirdComboBox.Name = "uiThirdComboBox";
            this.uiThirdComboBox.Size = new System.Drawing.Size(457, 23);
            this.uiThirdComboBox.TabIndex = 8;
            // 
            // uiSecondComboBox
            // 
            this.uiSecondComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiSecondComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uiSecondComboBox.FormattingEnabled = true;
            this.uiSecondComboBox.Location = new System.Drawing.Point(118, 59);
            this.uiSecondComboBox.Name = "uiSecondComboBox";
            this.uiSecondComboBox.Size = new System.Drawing.Size(457, 23);
            this.uiSecondComboBox.TabIndex = 5;
            // 
            // uiFirstLabel
            // 
            this.uiFirstLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.uiFirstLabel.AutoSize = true;
            this.uiFirstLabel.Location = new System.Drawing.Point(52, 34);
            this.uiFirstLabel.Name = "uiFirstLabel";
            this.uiFirstLabel.Size = new System.Drawing.Size(60, 15);
            this.uiFirstLabel.TabIndex = 2;
            this.uiFirstLabel.Text = "First Field:";
            // 
            // uiTitleTextBox
            // 
            this.uiTitleTextBox.Location = new System.Drawing.Point(118, 3);
            this.uiTitleTextBox.MaxLength = 2147483647;
            this.uiTitleTextBox.Name = "uiTitleTextBox";
            this.uiTitleTextBox.Size = new System.Drawing.Size(457, 23);
            this.uiTitleTextBox.TabIndex = 0;
            // 
            // uiTitleLabel
            // 
            this.uiTitleLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.uiTitleLabel.AutoSize = true;
            this.uiTitleLabel.Location = new System.Drawing.Point(80, 6);
            this.uiTitleLabel.Name = "uiTitleLabel";
            this.uiTitleLabel.Size = new System.Drawing.Size(32, 15);
            this.uiTitleLabel.TabIndex = 1;
            this.uiTitleLabel.Text = "Title:";
            // 
            // uiSecondLabel
            // 
            this.uiSecondLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.uiSecondLabel.AutoSize = true;
            this.uiSecondLabel.Location = new System.Drawing.Point(35, 62);
            this.uiSecondLabel.Name = "uiSecondLabel";
            this.uiSecondLabel.Size = new System.Drawing.Size(77, 15);
            this.uiSecondLabel.TabIndex = 3;
            this.uiSecondLabel.Text = "Second Field:";
            // 
            // uiFirstComboBox
            // 
            this.uiFirstComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiFirstComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uiFirstComboBox.FormattingEnabled = true;
            this.uiFirstComboBox.Location = new System.Drawing.Point(118, 31);
            this.uiFirstComboBox.Name = "uiFirstComboBox";
            this.uiFirstComboBox.Size = new System.Drawing.Size(457, 23);
            this.uiFirstComboBox.TabIndex = 4;
            // 
            // uiButtonFlowLayoutPanel
            // 
            this.uiButtonFlowLayoutPanel.AutoSize = true;
            this.uiButtonFlowLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.uiButtonFlowLayoutPanel.Controls.Add(this.uiCancelButton);
            this.uiButtonFlowLayoutPanel.Controls.Add(this.uiOKButton);
            this.uiButtonFlowLayoutPanel.Controls.Add(this.uiEditDataButton);
            this.uiButtonFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiButtonFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.uiButtonFlowLayoutPanel.Location = new System.Drawing.Point(118, 115);
            this.uiButtonFlowLayoutPanel.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.uiButtonFlowLayoutPanel.Name = "uiButtonFlowLayoutPanel";
            this.uiButtonFlowLayoutPanel.Size = new System.Drawing.Size(460, 54);
            this.uiButtonFlowLayoutPanel.TabIndex = 6;
            // 
            // uiCancelButton
            // 
            this.uiCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.uiCancelButton.Location = new System.Drawing.Point(382, 3);
            this.uiCancelButton.Name = "uiCancelButton";
            this.uiCancelButton.Size = new System.Drawing.Size(75, 23);
            this.uiCancelButton.TabIndex = 1;
            this.uiCancelButton.Text = "Cancel";
            this.uiCancelButton.UseVisualStyleBackColor = true;
            // 
            // uiOKButton
            // 
            this.uiOKButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.uiOKButton.Location = new System.Drawing.Point(301, 3);
            this.uiOKButton.Name = "uiOKButton";
            this.uiOKButton.Size = new System.Drawing.Size(75, 23);
            this.uiOKButton.TabIndex = 0;
            this.uiOKButton.Text = "OK";
            this.uiOKButton.UseVisualStyleBackColor = true;
            this.uiOKButton.Click += new System.EventHandler(this.uiOKButton_Click);
            // 
            // uiEditDataButton
            // 
            this.uiEditDataButton.Location = new System.Drawing.Point(170, 3);
            this.uiEditDataButton.Name = "uiEditDataButton";
            this.uiEditDataButton.Size = new System.Drawing.Size(125, 23);
            this.uiEditDataButton.TabIndex = 2;
            this.uiEditDataButton.Text = "Edit Data...";
            this.uiEditDataButton.UseVisualStyleBackColor = true;
            this.uiEditDataButton.Click += new System.EventHandler(this.uiEditDataButton_Click);
            // 
            // uiThirdLabel
            // 
            this.uiThirdLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.uiThirdLabel.AutoSize = true;
            this.uiThirdLabel.Location = new System.Drawing.Point(47, 90);
            this.uiThirdLabel.Name = "uiThirdLabel";
            this.uiThirdLabel.Size = new System.Drawing.Size(65, 15);
            this.uiThirdLabel.TabIndex = 7;
            this.uiThirdLabel.Text = "Third Field:";
            // 
            // TableOfContentsForm
            // 
            this.AcceptButton = this.uiOKButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.CancelButton = this.uiCancelButton;
            this.ClientSize = new System.Drawing.Size(591, 172);
            this.Controls.Add(this.uiMainTableLayoutPanel);
            this.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.Name = "TableOfContentsForm";
            this.Text = "Insert / Replace Table of Contents";
            this.Load += new System.EventHandler(this.TableOfContentsForm_Load);
            this.uiMainTableLayoutPanel.ResumeLayout(false);
            this.uiMainTableLayoutPanel.PerformLayout();
            this.uiButtonFlowLayoutPanel.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
