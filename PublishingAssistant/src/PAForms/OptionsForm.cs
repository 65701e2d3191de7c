/*
 * An options dialog that keeps the shared PAGlobal.AppSettings object in step with its controls.
 * Load copies each setting into a checkbox or text box, the user edits them, and Close copies them
 * back, writes them and reapplies the proxy. The illustrations-folder and text-editor boxes are
 * read-only, so only the Browse and Default buttons change them. The illustrations checkbox turns
 * its folder box and Browse button on and off through a shared helper, which is called both on
 * load and on every change.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using PtxUtils;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Dialog that copies application settings into controls on load and writes them back only when
    /// Close is clicked.
    /// </summary>
    public class OptionsForm : Form
    {
        #region Constructor

        public OptionsForm()
        {
            // Runs first so that every control exists before the form is passed to the localizer
            // and before the icon is set.
            InitializeComponent();

            ParatextLocalizer.Ctrl(this);
            Icon = ResourceUtilities.GetIconResource("PA7");
        }

        #endregion
#region Event Functions

        /// <summary>
        /// The button's DialogResult is OK and it is the form's AcceptButton, so pressing Enter
        /// also runs this save, and a modal dialog closes once the handler returns.
        /// </summary>
        private void cmdClose_Click(Object eventSender, EventArgs eventArgs)
        {
            // Runs only on the Close button; closing by Ctrl+W or the title bar skips this, so
            // changes made in the dialog are then not saved.
            DebugUtilities.CatchClickExceptions(() =>
            {
                PAGlobal.AppSettings.ValidateAfterShrinkExpand = chkValidateAfterShrinkExpand.Checked;
                PAGlobal.AppSettings.ValidateHeadersWithPage = chkValidateHeadersWhenValidatingPage.Checked;
                PAGlobal.AppSettings.AutoColumnBalance = chkAutoColBalance.Checked;
                PAGlobal.AppSettings.PreferShrinkFirst = chkPreferShrinkFirst.Checked;
                PAGlobal.AppSettings.AutoAdjustImages = chkAutoAdjustImages.Checked;
                PAGlobal.AppSettings.UseOptionalIllustrationsFolder = CheckBoxOptionIllustrationsFolder.Checked;
                // The folder text is saved even when its checkbox is cleared, so a chosen path
                // survives turning the option off and on again.
                PAGlobal.AppSettings.OptionalIllustrationsFolder = TextBoxOptionalIllustrationFolder.Text;
                PAGlobal.AppSettings.UpdateHeaderOnValidate = chkUpdateHeaderWhenValidating.Checked;
                PAGlobal.AppSettings.UpdateGutterRuleOnValidate = chkUpdateGutterRuleWhenValidating.Checked;

                PAGlobal.AppSettings.ProxyHost = uiProxyHost.Text;
                // A blank or non-numeric port is saved as 80, so blank always means port 80 here;
                // a typed number is kept as is, with no range check.
                PAGlobal.AppSettings.ProxyPort = int.TryParse(uiProxyPort.Text, out var port) ? port : 80;
                PAGlobal.AppSettings.ProxyUsername = uiProxyUsername.Text;
                // Read from a box masked with '*'; only the display is masked, and Text holds the
                // real characters.
                PAGlobal.AppSettings.ProxyPassword = uiProxyPassword.Text;

                PAGlobal.AppSettings.TextEditorPath = uiTextEditorPathTextBox.Text;

                // Settings are written before the proxy is set up, so the new proxy host, port and
                // login are already stored when setup runs.
                PAGlobal.AppSettings.WriteAllSettings();
                PAUtilities.SetupProxy();
            });
        }

        /// <summary>
        /// Load is raised before Shown, so the controls hold the saved values before the window
        /// first appears and before RTL mirroring runs.
        /// </summary>
        private void OptionsForm_Load(object eventSender, EventArgs eventArgs)
        {
            // If loading the settings into the controls throws, the form closes right away instead
            // of showing with partly filled controls.
            if (!DebugUtilities.CatchEventExceptions(() =>
            {
                chkValidateAfterShrinkExpand.Checked = PAGlobal.AppSettings.ValidateAfterShrinkExpand;
                chkValidateHeadersWhenValidatingPage.Checked = PAGlobal.AppSettings.ValidateHeadersWithPage;
                chkAutoColBalance.Checked = PAGlobal.AppSettings.AutoColumnBalance;
                chkPreferShrinkFirst.Checked = PAGlobal.AppSettings.PreferShrinkFirst;
                chkAutoAdjustImages.Checked = PAGlobal.AppSettings.AutoAdjustImages;
                // Setting Checked raises CheckedChanged only when the value changes, so a false
                // value on a fresh unchecked box leaves the folder controls in their designer
                // state until the explicit call below.
                CheckBoxOptionIllustrationsFolder.Checked = PAGlobal.AppSettings.UseOptionalIllustrationsFolder;
                chkUpdateHeaderWhenValidating.Checked = PAGlobal.AppSettings.UpdateHeaderOnValidate;
                chkUpdateGutterRuleWhenValidating.Checked = PAGlobal.AppSettings.UpdateGutterRuleOnValidate;
                TextBoxOptionalIllustrationFolder.Text = PAGlobal.AppSettings.OptionalIllustrationsFolder;

                // Called after the checkbox is set so the folder box and Browse button match the
                // loaded setting; assigning Checked also fires CheckedChanged, which does the
                // same.
                EnableDisableIllustrationsGroup();
                // A handle of -1 puts the window above all non-topmost windows; the flags keep its
                // position and size unchanged.
                WindowUtilities.SetWindowPos(Handle.ToInt32(), -1, 0, 0, 0, 0, WindowUtilities.SWP_NO_MOVE | WindowUtilities.SWP_NO_SIZE);

                uiProxyHost.Text = PAGlobal.AppSettings.ProxyHost;
                // A saved port always comes back as digits, so a blank port shown earlier
                // reappears as 80.
                uiProxyPort.Text = PAGlobal.AppSettings.ProxyPort.ToString();
                uiProxyUsername.Text = PAGlobal.AppSettings.ProxyUsername;
                uiProxyPassword.Text = PAGlobal.AppSettings.ProxyPassword;

                uiTextEditorPathTextBox.Text = PAGlobal.AppSettings.TextEditorPath;
            }))
            {
                // Closing from inside Load ends the dialog before it is ever shown.
                Close();
            }
        }   

        /// <summary>
        /// Both controls follow the checkbox; the text box is read-only anyway, so disabling it
        /// only greys the path and blocks selection.
        /// </summary>
        private void EnableDisableIllustrationsGroup()
        {
            ButtonBrowse.Enabled = CheckBoxOptionIllustrationsFolder.Checked;
            TextBoxOptionalIllustrationFolder.Enabled = CheckBoxOptionIllustrationsFolder.Checked;
        }

        /// <summary>
        /// Right-to-left mirroring is applied on Shown rather than in the constructor, once the
        /// controls exist and the window is visible.
        /// </summary>
        private void OptionsForm_Shown(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
            {
                // Mirroring is skipped entirely for left-to-right UIs, so the designer layout is
                // used as is.
                if (PAGlobal.UiIsRTL)
                {
                    WindowUtilities.SetControlsToRTL(this);
                }
            });
        }

        private void CheckBoxOptionIllustrationsFolder_CheckedChanged(object sender, EventArgs e)
        {
            // Passes the helper as the delegate, so every check or uncheck goes through the same
            // path as Load.
            DebugUtilities.CatchEventExceptions(EnableDisableIllustrationsGroup);
        }

        private void ButtonBrowse_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // The browser starts at the current folder text; on Cancel the text is left
                // unchanged.
                FolderBrowserDialog1.SelectedPath = TextBoxOptionalIllustrationFolder.Text;
                // FolderBrowserDialog1 is a designer field reused across clicks, so a later click
                // starts from whatever path the text box holds then.
                if (FormUtilities.PAShowDialog(FolderBrowserDialog1) == DialogResult.OK)
                {
                    TextBoxOptionalIllustrationFolder.Text = FolderBrowserDialog1.SelectedPath;
                }
            });
        }

        #endregion
#region Control Key-Strokes
        
        /// <summary>
        /// Ctrl+W closes without going through the Close button handler, so nothing is saved.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
            {
                //control-W closes the options form
                if (e.KeyData == (Keys.W | Keys.Control))
                {
                    // Stops the W from also reaching the focused control as a typed character.
                    e.SuppressKeyPress = true;
                    Close();
                }
                // Called even after Close, so any KeyDown subscribers still see the key.
                base.OnKeyDown(e);
            });
        }

        private void uiTextEditorBrowseButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // The using block disposes the dialog after each click, unlike the reused folder
                // browser.
                using (var dlg = new OpenFileDialog())
                {
                    // Only an existing file can be chosen.
                    dlg.CheckFileExists = true;
                    // Two filter entries; the dialog starts on the first one, so executables are
                    // listed by default.
                    dlg.Filter = "Executables (*.exe)|*.exe|All files (*.*)|*.*";
                    // Splits the stored path so the dialog opens in the editor's folder with its
                    // file name preselected.
                    dlg.FileName = System.IO.Path.GetFileName(uiTextEditorPathTextBox.Text);
                    // GetDirectoryName throws on a path with invalid characters; the error is
                    // logged and the dialog opens in its default folder.
                    try
                    {
                        dlg.InitialDirectory = System.IO.Path.GetDirectoryName(uiTextEditorPathTextBox.Text);
                    }
                    catch (Exception ex)
                    {
                        // Only logged; the dialog still opens with the file name set.
                        ErrorUtils.LogException(ex);
                    }

                    // Only OK replaces the path; Cancel keeps the previous text, including an
                    // empty one.
                    if (FormUtilities.PAShowDialog(dlg) == DialogResult.OK)
                        uiTextEditorPathTextBox.Text = dlg.FileName;
                }
            });
        }

        /// <summary>
        /// Replaces the path only in the text box; it is saved only when Close is clicked.
        /// </summary>
        private void uiDefaultButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Like Browse, this only changes the box, and the value persists only through the
                // Close handler.
                uiTextEditorPathTextBox.Text = ApplicationSettings.DefaultTextEditorPath();
            });
        }

        #endregion
#region Windows Form Designer generated code

        /// <summary>
        /// Owns ToolTip1, which is created with this container, so Dispose frees the tooltip
        /// through it.
        /// </summary>
        private IContainer components;
        internal FolderBrowserDialog FolderBrowserDialog1;
        public Button ButtonBrowse;
        internal TextBox TextBoxOptionalIllustrationFolder;
        internal GroupBox GroupBoxOptionIllustrationsFolder;
        private Label label2;
        private TextBox uiProxyHost;
        private Label label3;
        /// <summary>
        /// Free text; it is parsed to a number only when Close is clicked.
        /// </summary>
        private TextBox uiProxyPort;
        private Label label4;
        private TextBox uiProxyUsername;
        private Label label5;
        private TextBox uiProxyPassword;
        internal CheckBox CheckBoxOptionIllustrationsFolder;
        private FlowLayoutPanel flowLayoutPanel2;
        private GroupBox groupBox1;
        private TableLayoutPanel tableLayoutPanel3;
        private FlowLayoutPanel flowLayoutPanel1;
        public Button cmdClose;
        public CheckBox chkValidateHeadersWhenValidatingPage;
        public CheckBox chkValidateAfterShrinkExpand;
        public CheckBox chkUpdateGutterRuleWhenValidating;
        public CheckBox chkUpdateHeaderWhenValidating;
        public CheckBox chkAutoAdjustImages;
        public CheckBox chkPreferShrinkFirst;
        public CheckBox chkAutoColBalance;
        public GroupBox Frame1;
        public ToolTip ToolTip1;
        internal GroupBox uiTextEditorGroup;
        public Button uiTextEditorBrowseButton;
        /// <summary>
        /// Read-only, so its text comes only from Load, Browse or Default.
        /// </summary>
        internal TextBox uiTextEditorPathTextBox;
        public Button uiDefaultButton;

        /// <summary>
        /// Components holds only the tooltip; controls in the Controls tree are disposed by the
        /// base Form call that follows.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every control, sets its place, size and tab order, and nests the groups and
        /// layout panels. It also wires the Click, CheckedChanged, Load and Shown handlers, so none
        /// of the handlers above runs without these hookups. Layout is suspended while properties
        /// are set and resumed at the end, so each container is laid out once rather than after
        /// every change. The form uses a fixed tool-window border with no minimize or maximize box
        /// and opens centred on its parent.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.FolderBrowserDialog1 = new FolderBrowserDialog();
            this.ButtonBrowse = new Button();
            this.TextBoxOptionalIllustrationFolder = new TextBox();
            this.GroupBoxOptionIllustrationsFolder = new GroupBox();
            this.CheckBoxOptionIllustrationsFolder = new CheckBox();
            this.label2 = new Label();
            this.uiProxyHost = new TextBox();
            this.label3 = new Label();
            this.uiProxyPort = new TextBox();
            this.label4 = new Label();
            this.uiProxyUsername = new TextBox();
            this.label5 = new Label();
            this.uiProxyPassword = new TextBox();
            this.flowLayoutPanel2 = new FlowLayoutPanel();
            this.groupBox1 = new GroupBox();
            this.tableLayoutPanel3 = new TableLayoutPanel();
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.cmdClose = new Button();
            this.chkValidateHeadersWhenValidatingPage = new CheckBox();
            this.chkValidateAfterShrinkExpand = new CheckBox();
            this.chkUpdateGutterRuleWhenValidating = new CheckBox();
            this.chkUpdateHeaderWhenValidating = new CheckBox();
            this.chkAutoAdjustImages = new CheckBox();
            this.chkPreferShrinkFirst = new CheckBox();
            this.chkAutoColBalance = new CheckBox();
            this.Frame1 = new GroupBox();
            this.ToolTip1 = new ToolTip(this.components);
            this.uiTextEditorGroup = new GroupBox();
            this.uiTextEditorBrowseButton = new Button();
            this.uiTextEditorPathTextBox = new TextBox();
            this.uiDefaultButton = new Button();
            this.GroupBoxOptionIllustrationsFolder.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.Frame1.SuspendLayout();
            this.uiTextEditorGroup.SuspendLayout();
            this.SuspendLayout();
            // 
            // ButtonBrowse
            // 
            this.ButtonBrowse.BackColor = SystemColors.Control;
            this.ButtonBrowse.Cursor = Cursors.Default;
            this.ButtonBrowse.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.ButtonBrowse.ForeColor = SystemColors.ControlText;
            this.ButtonBrowse.Location = new Point(130, 76);
            this.ButtonBrowse.Name = "ButtonBrowse";
            this.ButtonBrowse.Size = new Size(98, 23);
            this.ButtonBrowse.TabIndex = 21;
            this.ButtonBrowse.Text = "Browse";
            this.ButtonBrowse.UseVisualStyleBackColor = false;
            this.ButtonBrowse.Click += new EventHandler(this.ButtonBrowse_Click);
            // 
            // TextBoxOptionalIllustrationFolder
            // 
            this.TextBoxOptionalIllustrationFolder.Location = new Point(13, 37);
            this.TextBoxOptionalIllustrationFolder.Name = "TextBoxOptionalIllustrationFolder";
            this.TextBoxOptionalIllustrationFolder.ReadOnly = true;
            this.TextBoxOptionalIllustrationFolder.Size = new Size(215, 20);
            this.TextBoxOptionalIllustrationFolder.TabIndex = 10;
            // 
            // GroupBoxOptionIllustrationsFolder
            // 
            this.GroupBoxOptionIllustrationsFolder.Controls.Add(this.ButtonBrowse);
            this.GroupBoxOptionIllustrationsFolder.Controls.Add(this.CheckBoxOptionIllustrationsFolder);
            this.GroupBoxOptionIllustrationsFolder.Controls.Add(this.TextBoxOptionalIllustrationFolder);
            this.GroupBoxOptionIllustrationsFolder.Location = new Point(9, 250);
            this.GroupBoxOptionIllustrationsFolder.Name = "GroupBoxOptionIllustrationsFolder";
            this.GroupBoxOptionIllustrationsFolder.Size = new Size(242, 111);
            this.GroupBoxOptionIllustrationsFolder.TabIndex = 13;
            this.GroupBoxOptionIllustrationsFolder.TabStop = false;
            // 
            // CheckBoxOptionIllustrationsFolder
            // 
            this.CheckBoxOptionIllustrationsFolder.AutoSize = true;
            this.CheckBoxOptionIllustrationsFolder.Location = new Point(13, 14);
            this.CheckBoxOptionIllustrationsFolder.Name = "CheckBoxOptionIllustrationsFolder";
            this.CheckBoxOptionIllustrationsFolder.Size = new Size(152, 17);
            this.CheckBoxOptionIllustrationsFolder.TabIndex = 14;
            this.CheckBoxOptionIllustrationsFolder.Text = "Optional Illustrations Folder";
            this.CheckBoxOptionIllustrationsFolder.UseVisualStyleBackColor = true;
            this.CheckBoxOptionIllustrationsFolder.CheckedChanged += new EventHandler(this.CheckBoxOptionIllustrationsFolder_CheckedChanged);
            // 
            // label2
            // 
            this.label2.Anchor = AnchorStyles.Left;
            this.label2.AutoSize = true;
            this.label2.Location = new Point(3, 6);
            this.label2.Name = "label2";
            this.label2.Size = new Size(32, 13);
            this.label2.TabIndex = 0;
            this.label2.Text = "Host:";
            // 
            // uiProxyHost
            // 
            this.uiProxyHost.Anchor = AnchorStyles.Left;
            this.uiProxyHost.Location = new Point(41, 3);
            this.uiProxyHost.Name = "uiProxyHost";
            this.uiProxyHost.Size = new Size(182, 20);
            this.uiProxyHost.TabIndex = 12;
            // 
            // label3
            // 
            this.label3.Anchor = AnchorStyles.Left;
            this.label3.AutoSize = true;
            this.label3.Location = new Point(3, 32);
            this.label3.Name = "label3";
            this.label3.Size = new Size(114, 13);
            this.label3.TabIndex = 2;
            this.label3.Text = "Port (blank for default):";
            // 
            // uiProxyPort
            // 
            this.uiProxyPort.Anchor = AnchorStyles.Left;
            this.uiProxyPort.Location = new Point(123, 29);
            this.uiProxyPort.Name = "uiProxyPort";
            this.uiProxyPort.Size = new Size(96, 20);
            this.uiProxyPort.TabIndex = 13;
            // 
            // label4
            // 
            this.label4.Anchor = AnchorStyles.Left;
            this.label4.AutoSize = true;
            this.label4.Location = new Point(3, 6);
            this.label4.Name = "label4";
            this.label4.Size = new Size(58, 13);
            this.label4.TabIndex = 0;
            this.label4.Text = "Username:";
            // 
            // uiProxyUsername
            // 
            this.uiProxyUsername.Anchor = AnchorStyles.Left;
            this.uiProxyUsername.Location = new Point(67, 3);
            this.uiProxyUsername.Name = "uiProxyUsername";
            this.uiProxyUsername.Size = new Size(155, 20);
            this.uiProxyUsername.TabIndex = 14;
            // 
            // label5
            // 
            this.label5.Anchor = AnchorStyles.Left;
            this.label5.AutoSize = true;
            this.label5.Location = new Point(3, 32);
            this.label5.Name = "label5";
            this.label5.Size = new Size(56, 13);
            this.label5.TabIndex = 2;
            this.label5.Text = "Password:";
            // 
            // uiProxyPassword
            // 
            this.uiProxyPassword.Anchor = AnchorStyles.Left;
            this.uiProxyPassword.Location = new Point(65, 29);
            this.uiProxyPassword.Name = "uiProxyPassword";
            this.uiProxyPassword.PasswordChar = '*';
            this.uiProxyPassword.Size = new Size(154, 20);
            this.uiProxyPassword.TabIndex = 15;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
            this.flowLayoutPanel2.AutoSize = true;
            this.flowLayoutPanel2.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.flowLayoutPanel2.Controls.Add(this.label4);
            this.flowLayoutPanel2.Controls.Add(this.uiProxyUsername);
            this.flowLayoutPanel2.Controls.Add(this.label5);
            this.flowLayoutPanel2.Controls.Add(this.uiProxyPassword);
            this.flowLayoutPanel2.Location = new Point(3, 61);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new Size(235, 124);
            this.flowLayoutPanel2.TabIndex = 1;
            // 
            // groupBox1
            // 
            this.groupBox1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.groupBox1.Controls.Add(this.tableLayoutPanel3);
            this.groupBox1.Location = new Point(260, 250);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(247, 207);
            this.groupBox1.TabIndex = 12;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Proxy Settings (blank for none)";
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.AutoSize = true;
            this.tableLayoutPanel3.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel3.ColumnCount = 1;
            this.tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel3.Controls.Add(this.flowLayoutPanel2, 0, 1);
            this.tableLayoutPanel3.Controls.Add(this.flowLayoutPanel1, 0, 0);
            this.tableLayoutPanel3.Dock = DockStyle.Fill;
            this.tableLayoutPanel3.Location = new Point(3, 16);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 2;
            this.tableLayoutPanel3.RowStyles.Add(new RowStyle());
            this.tableLayoutPanel3.RowStyles.Add(new RowStyle());
            this.tableLayoutPanel3.Size = new Size(241, 188);
            this.tableLayoutPanel3.TabIndex = 1;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.flowLayoutPanel1.Controls.Add(this.label2);
            this.flowLayoutPanel1.Controls.Add(this.uiProxyHost);
            this.flowLayoutPanel1.Controls.Add(this.label3);
            this.flowLayoutPanel1.Controls.Add(this.uiProxyPort);
            this.flowLayoutPanel1.Location = new Point(3, 3);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new Size(235, 52);
            this.flowLayoutPanel1.TabIndex = 0;
            // 
            // cmdClose
            // 
            this.cmdClose.BackColor = SystemColors.Control;
            this.cmdClose.Cursor = Cursors.Default;
            this.cmdClose.DialogResult = DialogResult.OK;
            this.cmdClose.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cmdClose.ForeColor = SystemColors.ControlText;
            this.cmdClose.Location = new Point(399, 463);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new Size(105, 23);
            this.cmdClose.TabIndex = 10;
            this.cmdClose.Text = "&Close";
            this.cmdClose.UseVisualStyleBackColor = false;
            this.cmdClose.Click += new EventHandler(this.cmdClose_Click);
            // 
            // chkValidateHeadersWhenValidatingPage
            // 
            this.chkValidateHeadersWhenValidatingPage.BackColor = SystemColors.Control;
            this.chkValidateHeadersWhenValidatingPage.Cursor = Cursors.Default;
            this.chkValidateHeadersWhenValidatingPage.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chkValidateHeadersWhenValidatingPage.ForeColor = SystemColors.ControlText;
            this.chkValidateHeadersWhenValidatingPage.Location = new Point(13, 68);
            this.chkValidateHeadersWhenValidatingPage.Name = "chkValidateHeadersWhenValidatingPage";
            this.chkValidateHeadersWhenValidatingPage.RightToLeft = RightToLeft.No;
            this.chkValidateHeadersWhenValidatingPage.Size = new Size(229, 36);
            this.chkValidateHeadersWhenValidatingPage.TabIndex = 2;
            this.chkValidateHeadersWhenValidatingPage.Text = "Validate &headers whenever validating pages (highly recommended)";
            this.chkValidateHeadersWhenValidatingPage.UseVisualStyleBackColor = false;
            // 
            // chkValidateAfterShrinkExpand
            // 
            this.chkValidateAfterShrinkExpand.BackColor = SystemColors.Control;
            this.chkValidateAfterShrinkExpand.Cursor = Cursors.Default;
            this.chkValidateAfterShrinkExpand.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chkValidateAfterShrinkExpand.ForeColor = SystemColors.ControlText;
            this.chkValidateAfterShrinkExpand.Location = new Point(13, 19);
            this.chkValidateAfterShrinkExpand.Name = "chkValidateAfterShrinkExpand";
            this.chkValidateAfterShrinkExpand.RightToLeft = RightToLeft.No;
            this.chkValidateAfterShrinkExpand.Size = new Size(229, 36);
            this.chkValidateAfterShrinkExpand.TabIndex = 1;
            this.chkValidateAfterShrinkExpand.Text = "&Validate notes on page after every Shrink/Expand operation.";
            this.chkValidateAfterShrinkExpand.UseVisualStyleBackColor = false;
            // 
            // chkUpdateGutterRuleWhenValidating
            // 
            this.chkUpdateGutterRuleWhenValidating.BackColor = SystemColors.Control;
            this.chkUpdateGutterRuleWhenValidating.Cursor = Cursors.Default;
            this.chkUpdateGutterRuleWhenValidating.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chkUpdateGutterRuleWhenValidating.ForeColor = SystemColors.ControlText;
            this.chkUpdateGutterRuleWhenValidating.Location = new Point(269, 114);
            this.chkUpdateGutterRuleWhenValidating.Name = "chkUpdateGutterRuleWhenValidating";
            this.chkUpdateGutterRuleWhenValidating.RightToLeft = RightToLeft.No;
            this.chkUpdateGutterRuleWhenValidating.Size = new Size(229, 36);
            this.chkUpdateGutterRuleWhenValidating.TabIndex = 7;
            this.chkUpdateGutterRuleWhenValidating.Text = "Update gutter rule when validating a single page";
            this.chkUpdateGutterRuleWhenValidating.UseVisualStyleBackColor = false;
            // 
            // chkUpdateHeaderWhenValidating
            // 
            this.chkUpdateHeaderWhenValidating.BackColor = SystemColors.Control;
            this.chkUpdateHeaderWhenValidating.Cursor = Cursors.Default;
            this.chkUpdateHeaderWhenValidating.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chkUpdateHeaderWhenValidating.ForeColor = SystemColors.ControlText;
            this.chkUpdateHeaderWhenValidating.Location = new Point(269, 68);
            this.chkUpdateHeaderWhenValidating.Name = "chkUpdateHeaderWhenValidating";
            this.chkUpdateHeaderWhenValidating.RightToLeft = RightToLeft.No;
            this.chkUpdateHeaderWhenValidating.Size = new Size(229, 36);
            this.chkUpdateHeaderWhenValidating.TabIndex = 6;
            this.chkUpdateHeaderWhenValidating.Text = "Update header when validating a single page";
            this.chkUpdateHeaderWhenValidating.UseVisualStyleBackColor = false;
            // 
            // chkAutoAdjustImages
            // 
            this.chkAutoAdjustImages.BackColor = SystemColors.Control;
            this.chkAutoAdjustImages.Cursor = Cursors.Default;
            this.chkAutoAdjustImages.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chkAutoAdjustImages.ForeColor = SystemColors.ControlText;
            this.chkAutoAdjustImages.Location = new Point(269, 19);
            this.chkAutoAdjustImages.Name = "chkAutoAdjustImages";
            this.chkAutoAdjustImages.RightToLeft = RightToLeft.No;
            this.chkAutoAdjustImages.Size = new Size(229, 36);
            this.chkAutoAdjustImages.TabIndex = 5;
            this.chkAutoAdjustImages.Text = "Automatically make images snap to the baseline grid when validating pages";
            this.chkAutoAdjustImages.UseVisualStyleBackColor = false;
            // 
            // chkPreferShrinkFirst
            // 
            this.chkPreferShrinkFirst.BackColor = SystemColors.Control;
            this.chkPreferShrinkFirst.Cursor = Cursors.Default;
            this.chkPreferShrinkFirst.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chkPreferShrinkFirst.ForeColor = SystemColors.ControlText;
            this.chkPreferShrinkFirst.Location = new Point(13, 159);
            this.chkPreferShrinkFirst.Name = "chkPreferShrinkFirst";
            this.chkPreferShrinkFirst.RightToLeft = RightToLeft.No;
            this.chkPreferShrinkFirst.Size = new Size(229, 36);
            this.chkPreferShrinkFirst.TabIndex = 4;
            this.chkPreferShrinkFirst.Text = "Shrink paragraphs before expanding (unchecking only expands)";
            this.chkPreferShrinkFirst.UseVisualStyleBackColor = false;
            // 
            // chkAutoColBalance
            // 
            this.chkAutoColBalance.BackColor = SystemColors.Control;
            this.chkAutoColBalance.Cursor = Cursors.Default;
            this.chkAutoColBalance.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.chkAutoColBalance.ForeColor = SystemColors.ControlText;
            this.chkAutoColBalance.Location = new Point(13, 114);
            this.chkAutoColBalance.Name = "chkAutoColBalance";
            this.chkAutoColBalance.RightToLeft = RightToLeft.No;
            this.chkAutoColBalance.Size = new Size(229, 36);
            this.chkAutoColBalance.TabIndex = 3;
            this.chkAutoColBalance.Text = "Balance columns automatically - setting does not affect custom layout jobs";
            this.chkAutoColBalance.UseVisualStyleBackColor = false;
            // 
            // Frame1
            // 
            this.Frame1.BackColor = SystemColors.Control;
            this.Frame1.Controls.Add(this.chkUpdateGutterRuleWhenValidating);
            this.Frame1.Controls.Add(this.chkUpdateHeaderWhenValidating);
            this.Frame1.Controls.Add(this.chkAutoAdjustImages);
            this.Frame1.Controls.Add(this.chkPreferShrinkFirst);
            this.Frame1.Controls.Add(this.chkAutoColBalance);
            this.Frame1.Controls.Add(this.chkValidateHeadersWhenValidatingPage);
            this.Frame1.Controls.Add(this.chkValidateAfterShrinkExpand);
            this.Frame1.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Frame1.ForeColor = SystemColors.ControlText;
            this.Frame1.Location = new Point(9, 5);
            this.Frame1.Name = "Frame1";
            this.Frame1.Size = new Size(498, 218);
            this.Frame1.TabIndex = 11;
            this.Frame1.TabStop = false;
            // 
            // uiTextEditorGroup
            // 
            this.uiTextEditorGroup.Controls.Add(this.uiDefaultButton);
            this.uiTextEditorGroup.Controls.Add(this.uiTextEditorBrowseButton);
            this.uiTextEditorGroup.Controls.Add(this.uiTextEditorPathTextBox);
            this.uiTextEditorGroup.Location = new Point(9, 375);
            this.uiTextEditorGroup.Name = "uiTextEditorGroup";
            this.uiTextEditorGroup.Size = new Size(242, 96);
            this.uiTextEditorGroup.TabIndex = 22;
            this.uiTextEditorGroup.TabStop = false;
            this.uiTextEditorGroup.Text = "Text Editor";
            // 
            // uiTextEditorBrowseButton
            // 
            this.uiTextEditorBrowseButton.BackColor = SystemColors.Control;
            this.uiTextEditorBrowseButton.Cursor = Cursors.Default;
            this.uiTextEditorBrowseButton.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.uiTextEditorBrowseButton.ForeColor = SystemColors.ControlText;
            this.uiTextEditorBrowseButton.Location = new Point(130, 59);
            this.uiTextEditorBrowseButton.Name = "uiTextEditorBrowseButton";
            this.uiTextEditorBrowseButton.Size = new Size(98, 23);
            this.uiTextEditorBrowseButton.TabIndex = 21;
            this.uiTextEditorBrowseButton.Text = "Browse";
            this.uiTextEditorBrowseButton.UseVisualStyleBackColor = false;
            this.uiTextEditorBrowseButton.Click += new EventHandler(this.uiTextEditorBrowseButton_Click);
            // 
            // uiTextEditorPathTextBox
            // 
            this.uiTextEditorPathTextBox.Location = new Point(13, 29);
            this.uiTextEditorPathTextBox.Name = "uiTextEditorPathTextBox";
            this.uiTextEditorPathTextBox.ReadOnly = true;
            this.uiTextEditorPathTextBox.Size = new Size(215, 20);
            this.uiTextEditorPathTextBox.TabIndex = 10;
            // 
            // uiDefaultButton
            // 
            this.uiDefaultButton.BackColor = SystemColors.Control;
            this.uiDefaultButton.Cursor = Cursors.Default;
            this.uiDefaultButton.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.uiDefaultButton.ForeColor = SystemColors.ControlText;
            this.uiDefaultButton.Location = new Point(13, 59);
            this.uiDefaultButton.Name = "uiDefaultButton";
            this.uiDefaultButton.Size = new Size(97, 23);
            this.uiDefaultButton.TabIndex = 22;
            this.uiDefaultButton.Text = "Default";
            this.uiDefaultButton.UseVisualStyleBackColor = false;
            this.uiDefaultButton.Click += new EventHandler(this.uiDefaultButton_Click);
            // 
            // OptionsForm
            // 
            this.AcceptButton = this.cmdClose;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(516, 491);
            this.Controls.Add(this.uiTextEditorGroup);
            this.Controls.Add(this.GroupBoxOptionIllustrationsFolder);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.cmdClose);
            this.Controls.Add(this.Frame1);
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OptionsForm";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Publishing Assistant Options";
            this.Load += new EventHandler(this.OptionsForm_Load);
            this.Shown += new EventHandler(this.OptionsForm_Shown);
            this.GroupBoxOptionIllustrationsFolder.ResumeLayout(false);
            this.GroupBoxOptionIllustrationsFolder.PerformLayout();
            this.flowLayoutPanel2.ResumeLayout(false);
            this.flowLayoutPanel2.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.Frame1.ResumeLayout(false);
            this.uiTextEditorGroup.ResumeLayout(false);
            this.uiTextEditorGroup.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
