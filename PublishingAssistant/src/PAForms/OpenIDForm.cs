/*
 * Lets the user pick an installed InDesign release and region, then opens or finds that InDesign
 * instance behind a progress form. The Load handler fills both drop-down lists from one query of
 * the installed versions and preselects the choices saved in the app settings. The Open handler
 * hides the dialog, builds an IDApplicationVersion from the two box texts, rejects a missing
 * release or region, and passes the version to IDUtilities. Both handlers run inside
 * DebugUtilities wrappers, and the Cancel button or Esc ends the dialog through its Cancel result.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Dialog that picks an installed InDesign release and region and then starts or finds that
    /// InDesign instance. The two lists are filled separately, so any release can be paired with
    /// any region.
    /// </summary>
    public class OpenIDForm : Form
    {
        private IContainer components;
        internal Label RegionLabel;
        internal Label VersionLabel;
        internal ComboBox VersionComboBox;
        internal ComboBox RegionComboBox;
        internal TableLayoutPanel TableLayoutPanel1;
        internal Button OpenButton;
        internal Button CloseButton;
        internal FlowLayoutPanel FlowLayoutPanel1;

        public OpenIDForm()
        {
            // This creates the controls, so they already exist when the form is given to the
            // localizer and its icon is set.
            InitializeComponent();
            // Localize the form
            ParatextLocalizer.Ctrl(this);
            Icon = ResourceUtilities.GetIconResource("PA7");
        }

        private void OpenIDForm_Load(object sender, EventArgs e)
        {
            // A false result from the wrapper closes the dialog instead of showing it half filled.
            if (!DebugUtilities.CatchEventExceptions(() =>
            {
                // These saved choices from the General section are only read here, to preselect
                // entries; this form never writes them back.
                var lastSelVersion = PAGlobal.AppSettings.GetSetting("General", "ID_Version", "");
                var lastSelRegion = PAGlobal.AppSettings.GetSetting("General", "ID_VersionRegion", "");

                // Each entry pairs a release with a region, and both lists below come from this
                // one collection.
                var allVersions = IDUtilities.GetAllInstalledIDVersions();

                // BeginUpdate and EndUpdate hold off redrawing while the items are added one by
                // one.
                VersionComboBox!.BeginUpdate();
                // Distinct is needed because a release installed in several regions would
                // otherwise be listed once per region. If the saved release matches no entry, the
                // box stays unselected.
                foreach (var version in allVersions.Select(x => x.ReleaseName).Distinct())
                {
                    VersionComboBox.Items.Add(version);
                    // Line up with initially saved selections
                    if (lastSelVersion == version)
                        VersionComboBox.SelectedItem = version;
                }
                VersionComboBox.EndUpdate();

                RegionComboBox!.BeginUpdate();
                // As with releases, a region shared by several installed releases is listed once,
                // and nothing limits this list to regions of the selected release.
                foreach (var region in allVersions.Select(x => x.RegionName).Distinct())
                {
                    RegionComboBox.Items.Add(region);
                    // Line up with initially saved selections
                    if (lastSelRegion == region)
                        RegionComboBox.SelectedItem = region;
                }
                RegionComboBox.EndUpdate();
            }))
                Close();
        }

        /// <summary>
        /// OpenButton has DialogResult.OK, so a modal dialog ends after this handler returns,
        /// whether or not the checks below pass.
        /// </summary>
        private void OpenButton_Click(object sender, EventArgs e)
        {
            // The validation failures below are thrown as exceptions and left to this wrapper to
            // handle.
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Hiding comes before validation, so the dialog is already gone when a missing
                // release or region is reported.
                Hide();

                // This uses the displayed texts rather than the selected items, so a box with no
                // selection passes its empty text to the constructor.
                var idVersion = new IDApplicationVersion(VersionComboBox.Text, RegionComboBox.Text);
                // Release and region are checked separately, so the message names whichever one is
                // missing.
                if (idVersion.IDRelease == IDReleases.None)
                    throw new InvalidPADataException("A version of InDesign must be selected.",
                        Localizer.Str("A version of InDesign must be selected."));
                if (idVersion.IDRegion == IDRegions.None)
                    throw new InvalidPADataException("An InDesign region must be selected.",
                        Localizer.Str("An InDesign region must be selected."));

                // The using block disposes the progress form even if FindOrCreateIdAppObject
                // throws and the explicit Close is skipped.
                using (var progressForm = ProgressForm.Reinitialize())
                {
                    progressForm.Show();
                    // The English text and the localized text are formatted with the same
                    // idVersion and passed side by side.
                    progressForm.ProgressSetMax(-1, string.Format("Opening InDesign {0}", idVersion),
                        string.Format(Localizer.Str("Opening InDesign {0}"), idVersion));
                    progressForm.ProgressSetValue(0);

                    // The progress form stays shown until this call returns with a running
                    // instance of the chosen version.
                    IDUtilities.FindOrCreateIdAppObject(idVersion);

                    // This closes the progress form on the success path, and the using block then
                    // disposes it.
                    progressForm.Close();
                }
            });
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Enter triggers Open through AcceptButton and Esc triggers Cancel through CancelButton,
        /// and the Load handler is attached at the end of this method.
        /// </summary>
        private void InitializeComponent()
        {
            RegionLabel = new Label();
            VersionLabel = new Label();
            VersionComboBox = new ComboBox();
            RegionComboBox = new ComboBox();
            TableLayoutPanel1 = new TableLayoutPanel();
            OpenButton = new Button();
            CloseButton = new Button();
            FlowLayoutPanel1 = new FlowLayoutPanel();
            TableLayoutPanel1.SuspendLayout();
            FlowLayoutPanel1.SuspendLayout();
            SuspendLayout();
            // 
            // RegionLabel
            // 
            RegionLabel.Anchor = AnchorStyles.Right;
            RegionLabel.AutoSize = true;
            RegionLabel.ImageAlign = ContentAlignment.MiddleRight;
            RegionLabel.Location = new Point(44, 46);
            RegionLabel.Name = "RegionLabel";
            RegionLabel.Size = new Size(41, 13);
            RegionLabel.TabIndex = 1;
            RegionLabel.Text = "Region";
            // 
            // VersionLabel
            // 
            VersionLabel.Anchor = AnchorStyles.Right;
            VersionLabel.AutoSize = true;
            VersionLabel.Location = new Point(43, 11);
            VersionLabel.Name = "VersionLabel";
            VersionLabel.Size = new Size(42, 13);
            VersionLabel.TabIndex = 0;
            VersionLabel.Text = "Version";
            // 
            // VersionComboBox
            // 
            VersionComboBox.Anchor = AnchorStyles.Left;
            VersionComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            VersionComboBox.FormattingEnabled = true;
            VersionComboBox.Location = new Point(91, 7);
            VersionComboBox.Name = "VersionComboBox";
            VersionComboBox.Size = new Size(148, 21);
            VersionComboBox.TabIndex = 2;
            // 
            // RegionComboBox
            // 
            RegionComboBox.Anchor = AnchorStyles.Left;
            RegionComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            RegionComboBox.FormattingEnabled = true;
            RegionComboBox.Location = new Point(91, 42);
            RegionComboBox.Name = "RegionComboBox";
            RegionComboBox.Size = new Size(148, 21);
            RegionComboBox.TabIndex = 3;
            // 
            // TableLayoutPanel1
            // 
            TableLayoutPanel1.ColumnCount = 2;
            TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 36.36364f));
            TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 63.63636f));
            TableLayoutPanel1.Controls.Add(RegionLabel, 0, 1);
            TableLayoutPanel1.Controls.Add(VersionLabel, 0, 0);
            TableLayoutPanel1.Controls.Add(VersionComboBox, 1, 0);
            TableLayoutPanel1.Controls.Add(RegionComboBox, 1, 1);
            TableLayoutPanel1.Location = new Point(12, 12);
            TableLayoutPanel1.Name = "TableLayoutPanel1";
            TableLayoutPanel1.RowCount = 2;
            TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 50f));
            TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 50f));
            TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 20f));
            TableLayoutPanel1.Size = new Size(242, 71);
            TableLayoutPanel1.TabIndex = 2;
            // 
            // OpenButton
            // 
            OpenButton.DialogResult = DialogResult.OK;
            OpenButton.Location = new Point(3, 3);
            OpenButton.Name = "OpenButton";
            OpenButton.Size = new Size(75, 23);
            OpenButton.TabIndex = 0;
            OpenButton.Text = "Open";
            OpenButton.UseVisualStyleBackColor = true;
            OpenButton.Click += OpenButton_Click;
            // 
            // CloseButton
            // 
            CloseButton.DialogResult = DialogResult.Cancel;
            CloseButton.Location = new Point(84, 3);
            CloseButton.Name = "CloseButton";
            CloseButton.Size = new Size(75, 23);
            CloseButton.TabIndex = 1;
            CloseButton.Text = "Cancel";
            CloseButton.UseVisualStyleBackColor = true;
            // 
            // FlowLayoutPanel1
            // 
            FlowLayoutPanel1.Controls.Add(OpenButton);
            FlowLayoutPanel1.Controls.Add(CloseButton);
            FlowLayoutPanel1.Location = new Point(88, 89);
            FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            FlowLayoutPanel1.Size = new Size(166, 29);
            FlowLayoutPanel1.TabIndex = 3;
            // 
            // OpenIDForm
            // 
            AcceptButton = OpenButton;
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = CloseButton;
            ClientSize = new Size(270, 136);
            Controls.Add(TableLayoutPanel1);
            Controls.Add(FlowLayoutPanel1);
            Name = "OpenIDForm";
            Text = "OpenID";
            Load += OpenIDForm_Load;
            TableLayoutPanel1.ResumeLayout(false);
            TableLayoutPanel1.PerformLayout();
            FlowLayoutPanel1.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
