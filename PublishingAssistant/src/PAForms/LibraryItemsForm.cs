/*
 * Shows a dialog warning that a sidebar or illustration library item, referenced on this page or
 * an earlier one, has not been used in the document yet. The public constructor builds a localized
 * message and an untranslated title through CalculateMessage, traces the title, shows the message
 * and plays the asterisk sound. Two buttons record a status on the stored asset. Every button
 * closes the dialog with a DialogResult: Yes for placing the item, Cancel for cancel, OK for the
 * rest.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using NetLoc;
using InDesign;
using Font = System.Drawing.Font;

namespace PublishingAssistant.PAForms
{
    public class LibraryItemsForm : Form
    {
        private readonly Asset asset;

        /// <summary>
        /// Runs designer setup and then localization, so the public constructor, which chains here,
        /// sets the message text after localization.
        /// </summary>
        private LibraryItemsForm()
        {
            InitializeComponent();

            ParatextLocalizer.Ctrl(this); // NetLoc
        }

        // NetLoc: Marks this form to be localized (localized strings in the designer aren't found)
        public LibraryItemsForm(Asset asset)
            : this()
        {
            Icon = ResourceUtilities.GetIconResource("PA7");

            // Kept for the two click handlers, which change this asset's status.
            this.asset = asset;

            // Update the data on the form.
            var (title, message) = CalculateMessage(asset);

            // Only the untranslated title goes to the trace log, so log text stays the same in
            // every UI language.
            Trace.TraceInformation("~~~ " + title);

            Label1.Text = message;

            System.Media.SystemSounds.Asterisk.Play();
        }

        /// <summary>
        /// Builds two parallel texts: a localized message joined with blank lines, and an
        /// unlocalized title joined with spaces. The prefix test is ordinal and case-sensitive:
        /// "sbar12" gives Sidebar, while "SBar12" or "fig3" gives Illustration.
        /// </summary>
        public static (string title, string message) CalculateMessage(Asset asset)
        {
            string assetType, assetName;
            if (asset.Name.StartsWith("sbar", StringComparison.Ordinal))
            {
                assetType = Localizer.Str("Sidebar");
                assetName = asset.Name;
            }
            else
            {
                assetType = Localizer.Str("Illustration");
                assetName = asset.Name;
            }
            string message = String.Format(Localizer.Str("There is a \"{0}\" library item referenced on this page (or a preceding page)."), assetType);
            string title = String.Format("There is a \"{0}\" library item referenced on this page (or a preceding page).", assetType);
            message += "\r\n\r\n" + assetName + " - " + asset.IdentifyingTextGet();
            title += " " + assetName + " - " + asset.IdentifyingTextGet();
            message += "\r\n\r\n" + Localizer.Str("It has not been used in the document yet.");
            title += " It has not been used in the document yet.";
            return (title, message);
        }

        /// <summary>
        /// Sets the status only; the button's OK DialogResult then closes the form.
        /// </summary>
        private void ButtonDoNotWarnAgain_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Mark this asset to those that shouldn't cause a warning
                asset.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NoWarning);
            });
        }

        private void ButtonNotUsingItem_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Mark this asset as not used
                asset.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NotUsing);
            });
        }

        /// <summary>
        /// The components container owns toolTip2, so disposing it here releases the tooltip too.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is not null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <remarks>Required by the Windows Form Designer</remarks>
        private System.ComponentModel.IContainer components;

        /// <remarks>NOTE: The following procedure is required by the Windows Form Designer It can be modified using the Windows Form Designer.  Do not modify it using the code editor.</remarks>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.Label1 = new System.Windows.Forms.Label();
            this.ButtonOK = new System.Windows.Forms.Button();
            this.ButtonDoNotWarnAgain = new System.Windows.Forms.Button();
            this.ButtonNotUsingItem = new System.Windows.Forms.Button();
            this.toolTip2 = new System.Windows.Forms.ToolTip(this.components);
            this.ButtonPlaceOnPage = new System.Windows.Forms.Button();
            this.uiCancelButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            //
            //Label1
            //
            this.Label1.Location = new System.Drawing.Point(6, 12);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(275, 118);
            this.Label1.TabIndex = 11;
            this.Label1.Text = "###Do not replace";
            //
            //ButtonOK
            //
            this.ButtonOK.Anchor = AnchorStyles.Right | AnchorStyles.Top;
            this.ButtonOK.BackColor = System.Drawing.SystemColors.Control;
            this.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ButtonOK.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ButtonOK.Location = new System.Drawing.Point(287, 108);
            this.ButtonOK.Name = "ButtonOK";
            this.ButtonOK.Size = new System.Drawing.Size(145, 26);
            this.ButtonOK.TabIndex = 10;
            this.ButtonOK.Text = "&OK";
            this.ButtonOK.UseVisualStyleBackColor = false;
            //
            //ButtonDoNotWarnAgain
            //
            this.ButtonDoNotWarnAgain.Anchor = AnchorStyles.Right | AnchorStyles.Top;
            this.ButtonDoNotWarnAgain.BackColor = System.Drawing.SystemColors.Control;
            this.ButtonDoNotWarnAgain.Cursor = System.Windows.Forms.Cursors.Default;
            this.ButtonDoNotWarnAgain.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ButtonDoNotWarnAgain.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonDoNotWarnAgain.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ButtonDoNotWarnAgain.Location = new System.Drawing.Point(287, 44);
            this.ButtonDoNotWarnAgain.Name = "ButtonDoNotWarnAgain";
            this.ButtonDoNotWarnAgain.Size = new System.Drawing.Size(145, 26);
            this.ButtonDoNotWarnAgain.TabIndex = 8;
            this.ButtonDoNotWarnAgain.Text = "&Don't Warn Again";
            this.ButtonDoNotWarnAgain.UseVisualStyleBackColor = false;
            this.ButtonDoNotWarnAgain.Click += new System.EventHandler(this.ButtonDoNotWarnAgain_Click);
            //
            //ButtonNotUsingItem
            //
            this.ButtonNotUsingItem.Anchor = AnchorStyles.Right | AnchorStyles.Top;
            this.ButtonNotUsingItem.BackColor = System.Drawing.SystemColors.Control;
            this.ButtonNotUsingItem.Cursor = System.Windows.Forms.Cursors.Default;
            this.ButtonNotUsingItem.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ButtonNotUsingItem.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonNotUsingItem.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ButtonNotUsingItem.Location = new System.Drawing.Point(287, 76);
            this.ButtonNotUsingItem.Name = "ButtonNotUsingItem";
            this.ButtonNotUsingItem.Size = new System.Drawing.Size(145, 26);
            this.ButtonNotUsingItem.TabIndex = 9;
            this.ButtonNotUsingItem.Text = "&Not Using Item";
            this.ButtonNotUsingItem.UseVisualStyleBackColor = false;
            this.ButtonNotUsingItem.Click += new System.EventHandler(this.ButtonNotUsingItem_Click);
            //
            //ButtonPlaceOnPage
            //
            this.ButtonPlaceOnPage.Anchor = AnchorStyles.Right | AnchorStyles.Top;
            this.ButtonPlaceOnPage.BackColor = System.Drawing.SystemColors.Control;
            this.ButtonPlaceOnPage.Cursor = System.Windows.Forms.Cursors.Default;
            this.ButtonPlaceOnPage.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.ButtonPlaceOnPage.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonPlaceOnPage.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ButtonPlaceOnPage.Location = new System.Drawing.Point(287, 12);
            this.ButtonPlaceOnPage.Name = "ButtonPlaceOnPage";
            this.ButtonPlaceOnPage.Size = new System.Drawing.Size(145, 26);
            this.ButtonPlaceOnPage.TabIndex = 7;
            this.ButtonPlaceOnPage.Text = "&Place Item On Page";
            this.ButtonPlaceOnPage.UseVisualStyleBackColor = false;
            //
            //uiCancelButton
            //
            this.uiCancelButton.Anchor = AnchorStyles.Right | AnchorStyles.Top;
            this.uiCancelButton.BackColor = System.Drawing.SystemColors.Control;
            this.uiCancelButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.uiCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.uiCancelButton.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.uiCancelButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uiCancelButton.Location = new System.Drawing.Point(287, 140);
            this.uiCancelButton.Name = "uiCancelButton";
            this.uiCancelButton.Size = new System.Drawing.Size(145, 26);
            this.uiCancelButton.TabIndex = 12;
            this.uiCancelButton.Text = "Cancel";
            this.uiCancelButton.UseVisualStyleBackColor = false;
            //
            //LibraryItemsForm
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.CancelButton = this.uiCancelButton;
            this.ClientSize = new Size(438, 178);
            this.Controls.Add(this.uiCancelButton);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this.ButtonOK);
            this.Controls.Add(this.ButtonDoNotWarnAgain);
            this.Controls.Add(this.ButtonNotUsingItem);
            this.Controls.Add(this.ButtonPlaceOnPage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(93, 315);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LibraryItemsForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Publishing Assistant";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Its designer text is replaced by the calculated message in the public constructor.
        /// </summary>
        internal System.Windows.Forms.Label Label1;
        public System.Windows.Forms.Button ButtonOK;
        public System.Windows.Forms.Button ButtonDoNotWarnAgain;
        public System.Windows.Forms.Button ButtonNotUsingItem;
        public System.Windows.Forms.ToolTip toolTip2;
        public System.Windows.Forms.Button ButtonPlaceOnPage;
        public System.Windows.Forms.Button uiCancelButton;
    }
}
