/*
 * Shows how a list of text replacements changes a fixed input string, one replacement at a time.
 * The replacements come from a changes file on disk. Each non-blank line not starting with '#'
 * appears as one list box row. Selecting a row sends the input through the map twice: once with
 * the replacements before that row and once including it. The side-by-side viewer then shows only
 * that row's effect. Editing a row rewrites that line in the file and reloads everything from
 * disk, so the list, the line mapping and the parsed replacements stay in step.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using DiffPlex.WindowsForms.Controls;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    public class ChangesDiffForm : System.Windows.Forms.Form
    {
        private readonly string changesFilePath;
        /// <summary>
        /// Every line of the changes file, comments and blanks included, so a save can write the
        /// file back unchanged apart from the edited line.
        /// </summary>
        private List<string> changesFileLines;
        /// <summary>
        /// Maps a list box position to its line index in changesFileLines; for example, lines ["#
        /// note", "a b", "", "x y"] give [1, 3].
        /// </summary>
        private List<int> relevantLineIndexes;
        private Paratext.Data.TextMapper mapper = new TextMapper();
        private readonly string originalInput;
        /// <summary>
        /// Replacements parsed from the file by the mapper; ShowDiff treats list box position i as
        /// the i-th entry here.
        /// </summary>
        private List<Paratext.Data.RegexReplacement> changesFilesReplacements;
        DiffPlex.WindowsForms.Controls.DiffViewer diffViewerMain;
        private IContainer components;
        private TableLayoutPanel tableLayoutPanelChanges;
        private TableLayoutPanel tableLayoutPanel2;
        private Button buttonRedo;
        private Button buttonNext;
        private TextBox textBoxRegEx;
        private ListBox listBoxRegex;
        private TableLayoutPanel tableLayoutPanelRegexButtons;
        private Button buttonDelete;
        private Button buttonAdd;
        private Button buttonSaveEdit;

        /// <summary>
        /// Builds the designer layout and applies localization; the public constructor chains here
        /// so the list box exists before RefreshRegexList fills it.
        /// </summary>
        private ChangesDiffForm()
        {
            this.InitializeComponent();
            ParatextLocalizer.Ctrl(this);
        }

        public ChangesDiffForm(string changesFilePath, string originalInput) : this()
        {
            this.Icon = ResourceUtilities.GetIconResource("PA7");
            this.changesFilePath = changesFilePath;
            this.originalInput = originalInput;
            // The list box starts with no selection, so the index stays -1 and the selection
            // handler returns before it would touch the viewer created on the next line.
            RefreshRegexList();

            SetupDiffViewer();
        }

        /// <summary>
        /// Creates the diff viewer in code and docks it into the middle row of the right-hand
        /// column, beside the list box; Dock fill makes the Location and Size values here
        /// irrelevant to its final bounds.
        /// </summary>
        public void SetupDiffViewer()
        {
            diffViewerMain = new DiffViewer();
            this.diffViewerMain.BorderColor = System.Drawing.Color.Black;
            this.diffViewerMain.ChangeTypeForeColor = System.Drawing.Color.Yellow;
            this.diffViewerMain.CollapseUnchangedSectionsToggleTitle = "_Collapse unchanged sections";
            this.diffViewerMain.ContextLinesMenuItemsTitle = "_Lines for context";
            this.diffViewerMain.DeletedBackColor = System.Drawing.Color.DarkRed;
            this.diffViewerMain.DeletedForeColor = System.Drawing.Color.Red;
            this.diffViewerMain.FontFamilyNames = "Microsoft Sans Serif";
            this.diffViewerMain.FontSize = 11D;
            this.diffViewerMain.FontStretch = System.Windows.FontStretch.FromOpenTypeStretch(5);
            this.diffViewerMain.FontWeight = 400;
            this.diffViewerMain.HeaderBackColor = System.Drawing.Color.Black;
            this.diffViewerMain.HeaderForeColor = System.Drawing.Color.White;
            this.diffViewerMain.HeaderHeight = 0D;
            this.diffViewerMain.IgnoreCase = false;
            this.diffViewerMain.IgnoreUnchanged = false;
            this.diffViewerMain.IgnoreWhiteSpace = true;
            this.diffViewerMain.ImaginaryBackColor = System.Drawing.Color.Gray;
            this.diffViewerMain.InlineModeToggleTitle = "_Unified view";
            this.diffViewerMain.InsertedBackColor = System.Drawing.Color.Green;
            this.diffViewerMain.InsertedForeColor = System.Drawing.Color.GreenYellow;
            this.diffViewerMain.IsFontItalic = false;
            this.diffViewerMain.IsSideBySide = true;
            this.diffViewerMain.LineNumberForeColor = System.Drawing.Color.Black;
            this.diffViewerMain.LinesContext = 1;
            this.diffViewerMain.Location = new System.Drawing.Point(269, 53);
            this.diffViewerMain.Name = "diffViewerMain";
            this.diffViewerMain.SideBySideModeToggleTitle = "_Split view";
            this.diffViewerMain.Size = new System.Drawing.Size(150, 150);
            this.diffViewerMain.SplitterBackColor = System.Drawing.Color.Gray;
            this.diffViewerMain.SplitterBorderColor = System.Drawing.Color.Gray;
            this.diffViewerMain.SplitterBorderWidth = new System.Windows.Forms.Padding(0);
            this.diffViewerMain.SplitterWidth = 5D;
            this.diffViewerMain.TabIndex = 5;
            this.diffViewerMain.UnchangedBackColor = System.Drawing.Color.White;
            this.diffViewerMain.UnchangedForeColor = System.Drawing.Color.Black;
            this.diffViewerMain.Dock = DockStyle.Fill;
            this.diffViewerMain.OldTextHeader = "Before";
            this.diffViewerMain.NewTextHeader = "After";
            // This later assignment overrides the earlier true, so whitespace-only differences are
            // shown.
            this.diffViewerMain.IgnoreWhiteSpace = false;
            this.diffViewerMain.BackColor = Color.White;
            this.diffViewerMain.ForeColor = Color.White;

            tableLayoutPanelChanges.Controls.Add(this.diffViewerMain, 1, 1);
        }

        /// <summary>
        /// For index 2, the old side applies the first two replacements and the new side the first
        /// three, so the diff isolates the third replacement on top of those before it; index 0
        /// compares no replacements against the first one.
        /// </summary>
        private void ShowDiff(int index)
        {
            var a = changesFilesReplacements.Take(index).ToList();
            var b = changesFilesReplacements.Take(index + 1).ToList();
            RefreshDiff(mapper.MapText(a, originalInput), mapper.MapText(b, originalInput));
        }

        private void RefreshDiff(string oldText, string newText)
        {
            this.diffViewerMain.OldText = oldText;
            this.diffViewerMain.NewText = newText;
        }

        /// <summary>
        /// Rereads the whole file and rebuilds the list box, the line mapping and the parsed
        /// replacements together, keeping the current selection where it is still in range.
        /// </summary>
        private void RefreshRegexList()
        {
            this.changesFileLines = File.ReadAllLines(this.changesFilePath).ToList();

            // Load only the lines that are valid Replacements.
            this.relevantLineIndexes = new List<int>();
            for (int i = 0; i < this.changesFileLines.Count; i++)
            {
                string changesLine = this.changesFileLines[i];
                if (string.IsNullOrWhiteSpace(changesLine) || changesLine.Trim().StartsWith("#", StringComparison.Ordinal))
                    continue;
                this.relevantLineIndexes.Add(i);
            }
            // The file is read a second time here, by the mapper, to get the replacement objects
            // used for the diff.
            this.changesFilesReplacements = mapper.ReadMap(changesFilePath, System.Text.Encoding.UTF8);

            var oldSelectedIndex = listBoxRegex.SelectedIndex;
            this.listBoxRegex.BeginUpdate();
            this.listBoxRegex.Items.Clear();
            foreach (int i in this.relevantLineIndexes)
                listBoxRegex.Items.Add(this.changesFileLines[i]);
            // Clamps a selection that fell off the end; with row 5 selected and 3 rows left, row 2
            // is selected, and an empty list gives -1.
            if (oldSelectedIndex >= this.listBoxRegex.Items.Count)
                oldSelectedIndex = (this.listBoxRegex.Items.Count - 1);
            this.listBoxRegex.SelectedIndex = oldSelectedIndex;
            this.listBoxRegex.EndUpdate();
        }

        private void listBoxRegex_SelectedIndexChanged(object sender, EventArgs e)
        {
            // -1 means nothing is selected, for example after the list was cleared, so there is
            // nothing to diff.
            if (this.listBoxRegex.SelectedIndex == -1)
                return;

            ShowDiff(this.listBoxRegex.SelectedIndex);
            this.textBoxRegEx.Text = this.listBoxRegex.SelectedItem.ToString();
        }

        private void buttonSaveEdit_Click(object sender, EventArgs e)
        {
            if (this.listBoxRegex.SelectedIndex == -1)
                return;

            // Translates the list position to the real file line, since skipped comments and
            // blanks make the two differ.
            int masterIndex = this.relevantLineIndexes[this.listBoxRegex.SelectedIndex];
            this.changesFileLines[masterIndex] = this.textBoxRegEx.Text;
            // Writes the whole file back as UTF-8, so every other line is kept as it was read.
            File.WriteAllLines(this.changesFilePath, this.changesFileLines.ToArray(), Encoding.UTF8);
            // Reload from file, so we know everything's in order.
            RefreshRegexList();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out three rows (a 50 px edit box row, a filling row and a 50 px button row) across
        /// a one-third column for editing and a two-thirds column for the diff.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanelChanges = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.buttonRedo = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.textBoxRegEx = new System.Windows.Forms.TextBox();
            this.listBoxRegex = new System.Windows.Forms.ListBox();
            this.tableLayoutPanelRegexButtons = new System.Windows.Forms.TableLayoutPanel();
            this.buttonAdd = new System.Windows.Forms.Button();
            this.buttonDelete = new System.Windows.Forms.Button();
            this.buttonSaveEdit = new System.Windows.Forms.Button();
            this.tableLayoutPanelChanges.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.tableLayoutPanelRegexButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelChanges
            // 
            this.tableLayoutPanelChanges.ColumnCount = 2;
            this.tableLayoutPanelChanges.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelChanges.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.66666F));
            this.tableLayoutPanelChanges.Controls.Add(this.tableLayoutPanel2, 1, 2);
            this.tableLayoutPanelChanges.Controls.Add(this.textBoxRegEx, 0, 0);
            this.tableLayoutPanelChanges.Controls.Add(this.listBoxRegex, 0, 1);
            this.tableLayoutPanelChanges.Controls.Add(this.tableLayoutPanelRegexButtons, 0, 2);
            this.tableLayoutPanelChanges.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelChanges.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanelChanges.Name = "tableLayoutPanelChanges";
            this.tableLayoutPanelChanges.RowCount = 3;
            this.tableLayoutPanelChanges.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanelChanges.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelChanges.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanelChanges.Size = new System.Drawing.Size(800, 450);
            this.tableLayoutPanelChanges.TabIndex = 0;
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 2;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.Controls.Add(this.buttonRedo, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.buttonNext, 1, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(266, 400);
            this.tableLayoutPanel2.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(534, 50);
            this.tableLayoutPanel2.TabIndex = 0;
            // 
            // buttonRedo
            // 
            this.buttonRedo.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.buttonRedo.Location = new System.Drawing.Point(3, 13);
            this.buttonRedo.Name = "buttonRedo";
            this.buttonRedo.Size = new System.Drawing.Size(75, 23);
            this.buttonRedo.TabIndex = 0;
            this.buttonRedo.Text = "Redo";
            this.buttonRedo.UseVisualStyleBackColor = true;
            // 
            // buttonNext
            // 
            this.buttonNext.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.buttonNext.Location = new System.Drawing.Point(270, 13);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(75, 23);
            this.buttonNext.TabIndex = 1;
            this.buttonNext.Text = "Next ->";
            this.buttonNext.UseVisualStyleBackColor = true;
            // 
            // textBoxRegEx
            // 
            this.textBoxRegEx.Anchor = System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.textBoxRegEx.Location = new System.Drawing.Point(3, 15);
            this.textBoxRegEx.Name = "textBoxRegEx";
            this.textBoxRegEx.Size = new System.Drawing.Size(260, 20);
            this.textBoxRegEx.TabIndex = 3;
            // 
            // listBoxRegex
            // 
            this.listBoxRegex.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listBoxRegex.FormattingEnabled = true;
            this.listBoxRegex.Location = new System.Drawing.Point(3, 53);
            this.listBoxRegex.Name = "listBoxRegex";
            this.listBoxRegex.ScrollAlwaysVisible = true;
            this.listBoxRegex.Size = new System.Drawing.Size(260, 344);
            this.listBoxRegex.TabIndex = 4;
            this.listBoxRegex.SelectedIndexChanged += new System.EventHandler(this.listBoxRegex_SelectedIndexChanged);
            // 
            // tableLayoutPanelRegexButtons
            // 
            this.tableLayoutPanelRegexButtons.ColumnCount = 3;
            this.tableLayoutPanelRegexButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelRegexButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelRegexButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelRegexButtons.Controls.Add(this.buttonDelete, 2, 0);
            this.tableLayoutPanelRegexButtons.Controls.Add(this.buttonAdd, 1, 0);
            this.tableLayoutPanelRegexButtons.Controls.Add(this.buttonSaveEdit, 0, 0);
            this.tableLayoutPanelRegexButtons.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelRegexButtons.Location = new System.Drawing.Point(0, 400);
            this.tableLayoutPanelRegexButtons.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelRegexButtons.Name = "tableLayoutPanelRegexButtons";
            this.tableLayoutPanelRegexButtons.RowCount = 1;
            this.tableLayoutPanelRegexButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelRegexButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelRegexButtons.Size = new System.Drawing.Size(266, 50);
            this.tableLayoutPanelRegexButtons.TabIndex = 5;
            // 
            // buttonAdd
            // 
            this.buttonAdd.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.buttonAdd.Location = new System.Drawing.Point(91, 13);
            this.buttonAdd.Name = "buttonAdd";
            this.buttonAdd.Size = new System.Drawing.Size(75, 23);
            this.buttonAdd.TabIndex = 0;
            this.buttonAdd.Text = "Add...";
            this.buttonAdd.UseVisualStyleBackColor = true;
            // 
            // buttonDelete
            // 
            this.buttonDelete.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.buttonDelete.Location = new System.Drawing.Point(179, 13);
            this.buttonDelete.Name = "buttonDelete";
            this.buttonDelete.Size = new System.Drawing.Size(75, 23);
            this.buttonDelete.TabIndex = 1;
            this.buttonDelete.Text = "Delete";
            this.buttonDelete.UseVisualStyleBackColor = true;
            // 
            // buttonSaveEdit
            // 
            this.buttonSaveEdit.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.buttonSaveEdit.Location = new System.Drawing.Point(3, 13);
            this.buttonSaveEdit.Name = "buttonSaveEdit";
            this.buttonSaveEdit.Size = new System.Drawing.Size(75, 23);
            this.buttonSaveEdit.TabIndex = 2;
            this.buttonSaveEdit.Text = "Save Edit";
            this.buttonSaveEdit.UseVisualStyleBackColor = true;
            this.buttonSaveEdit.Click += new System.EventHandler(this.buttonSaveEdit_Click);
            // 
            // ChangesDiffForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 450);
            this.Controls.Add(this.tableLayoutPanelChanges);
            this.Name = "ChangesDiffForm";
            this.Text = "ChangesDiffForm";
            this.tableLayoutPanelChanges.ResumeLayout(false);
            this.tableLayoutPanelChanges.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanelRegexButtons.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
