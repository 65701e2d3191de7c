/*
 * Lets the user move assets between the document's available and used libraries and change their
 * warning status, and jump to where a used asset sits in the layout. The constructor stores the
 * document and reads both libraries once. Each button handler runs inside the click-exception
 * wrapper, logs an action key, checks the library it needs, and takes the selected asset through
 * SelectedAsset. It then sets or resets a status, or moves the asset with LibraryUtilities, and
 * refreshes the description and cycle statuses on the resulting asset. Load restores the saved
 * window position before the form is first shown.
 */
#region Imports
using System;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using NetLoc;
using InDesign;
using Font = System.Drawing.Font;
#endregion

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Non-modal manager for moving assets between the available and used libraries and setting
    /// their warning status; OK hides it instead of closing it, so the instance can be shown again.
    /// </summary>
    public class LibraryManagerForm : Form
    {
        /// <summary>
        /// Supplies the libraries, the refresh, description updates and the key lookups used by Go
        /// to Item Location.
        /// </summary>
        private readonly SBDocument sbDoc;
        /// <summary>
        /// Source for Reset 'Not Using' and Go to Item Location, and target when an asset is set to
        /// Not Using.
        /// </summary>
        private readonly Library usedItemsLib;
        /// <summary>
        /// Source for Set 'Not Using' and both Don't Warn actions, and target when Not Using is
        /// reset.
        /// </summary>
        private readonly Library avaiableItemsLib;

        /// <summary>
        /// Reached only by chaining from the public constructor, so the controls exist before the
        /// document fields are assigned.
        /// </summary>
        private LibraryManagerForm()
        {
            InitializeComponent();

            // Placed after InitializeComponent so the designer-created controls exist when they
            // are localized.
            ParatextLocalizer.Ctrl(this); // NetLoc // Marks this form to be localized (localized strings in the designer aren't found)
        }

        public LibraryManagerForm(SBDocument sbDoc)
            : this()
        {
            Icon = ResourceUtilities.GetIconResource("PA7");

            this.sbDoc = sbDoc;

            // Both libraries are read once here and kept for the life of the form; either may be
            // null, so each handler checks the one it needs before using it. Refresh Libraries
            // does not reassign these fields.
            usedItemsLib = this.sbDoc.UsedItemsLibrary(false);
            avaiableItemsLib = this.sbDoc.AvailableItemsLibrary(false);
        }

        /// <summary>
        /// Hiding rather than disposing keeps the instance and its cached library references for
        /// the next Show.
        /// </summary>
        private void OK_Button_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                this.Hide();
            });
        }

        /// <summary>
        /// Does nothing, so closing the form is never cancelled here.
        /// </summary>
        private void LibraryManagerForm_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void LibraryManagerForm_Load(object sender, System.EventArgs e)
        {
            // If restoring the saved position fails, the form closes at once rather than showing
            // in an unknown place.
            if (!DebugUtilities.CatchEventExceptions(() =>
            {
                PAGlobal.AppSettings.SetFormPosition(this, true);
            }))
            {
                this.Close();
                return;
            }
        }

        /// <summary>
        /// Asks the document to reload its libraries; the cached library fields read in the
        /// constructor are left as they were.
        /// </summary>
        private void ButtonRefreshLibraries_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Errors from the refresh are not logged; if it throws, the cursor stays as the
                // wait cursor, since the reset is not in a finally block.
                var opts = new OperationOptions().SetLogErrors(false);
                DebugUtilities.LogKeys("RefreshLibraries");
                Cursor = Cursors.WaitCursor;
                sbDoc.RefreshLibraries(opts);
                Cursor = Cursors.Default;
            });
        }

        /// <summary>
        /// Only an asset whose status is NotUsing is moved back; any other selected asset is
        /// silently left alone. avaiableItemsLib is not checked for null here.
        /// </summary>
        private void ButtonResetNotUsingStatus_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                DebugUtilities.LogKeys("ResetNotUsingStatus");
                if (usedItemsLib is null)
                {
                    throw new InvalidPADataException("There is no used asset library.", Localizer.Str("There is no used asset library."));
                }
                // SelectedAsset throws on an empty selection, so the status check below only runs
                // with a real asset.
                var a = SelectedAsset(usedItemsLib);
                // For example, an asset marked NoWarning fails this test and stays in the used
                // library with its status unchanged.
                if (a.StatusGet() == IDExtensionsForSBAssets.AssetStatusTypes.NotUsing)
                {
                    // Moving creates a new asset in the target library, so the description and
                    // status resets are applied to the returned asset, not to the old one.
                    var newA = Utilities.LibraryUtilities.MoveAssetByPlacing(a, usedItemsLib, avaiableItemsLib);
                    sbDoc.UpdateAssetDescription(newA);
                    newA.ResetAdjustCycleStatus();
                    newA.ResetInNoteFrameThreadingStatus();
                }
            });
        }

        /// <summary>
        /// Uses the first selected item in the library's panel when more than one is selected;
        /// throws when nothing is selected so the click wrapper can show the message.
        /// </summary>
        private static Asset SelectedAsset(Library l)
        {
            // Reads the selection from the InDesign panel tied to this library, so the user must
            // select items there, not in the document.
            var selObjs = (Objects)l.IDAssociatedPanel().Selection;
            if (selObjs.Count == 0)
            {
                throw new InvalidPADataException("You need to select a library item.", Localizer.Str("You need to select a library item."));
            }
            // When several items are selected, only the first is returned and the rest are
            // ignored.
            return (Asset)selObjs.FirstItem();
        }

        /// <summary>
        /// Order matters: the asset is moved into the used library first, then the returned copy
        /// gets the NotUsing status and updated description. usedItemsLib is not checked for null
        /// here.
        /// </summary>
        private void ButtonSetNotUsingStatus_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                DebugUtilities.LogKeys("SetNotUsingStatus");
                if (avaiableItemsLib is null)
                {
                    throw new InvalidPADataException("There is no available asset library.", Localizer.Str("There is no available asset library."));
                }
                // The wait cursor is set before SelectedAsset runs, so an empty selection throws
                // while the cursor is still the wait cursor.
                Cursor = Cursors.WaitCursor;
                // SelectedAsset is evaluated before the move starts, so nothing is moved when the
                // selection is empty.
                var newA = Utilities.LibraryUtilities.MoveAssetByPlacing(SelectedAsset(avaiableItemsLib), avaiableItemsLib, usedItemsLib);
                newA.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NotUsing);
                sbDoc.UpdateAssetDescription(newA);
                newA.ResetAdjustCycleStatus();
                newA.ResetInNoteFrameThreadingStatus();
                Cursor = Cursors.Default;
            });
        }

        /// <summary>
        /// The asset stays in the available library; unlike the other status actions, the
        /// note-frame threading status is not reset.
        /// </summary>
        private void ButtonSetDontWarnStatus_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                DebugUtilities.LogKeys("SetDontWarnStatus");
                if (avaiableItemsLib is null)
                {
                    throw new InvalidPADataException("There is no available asset library.", Localizer.Str("There is no available asset library."));
                }
                // As in the other handlers, this cursor is not restored if a later call throws.
                Cursor = Cursors.WaitCursor;
                // Nothing is moved here; the selected asset itself is changed in place.
                var newA = SelectedAsset(avaiableItemsLib);
                newA.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NoWarning);
                sbDoc.UpdateAssetDescription(newA);
                newA.ResetAdjustCycleStatus();
                Cursor = Cursors.Default;
            });
        }

        /// <summary>
        /// Unlike Reset 'Not Using', this acts on the selected available asset whatever its current
        /// status, with no status check first.
        /// </summary>
        private void ButtonResetDontWarnStatus_Click(System.Object sender, System.EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                DebugUtilities.LogKeys("ResetDontWarnStatus");
                if (avaiableItemsLib is null)
                {
                    throw new InvalidPADataException("There is no available asset library.", Localizer.Str("There is no available asset library."));
                }
                Cursor = Cursors.WaitCursor;
                var newA = SelectedAsset(avaiableItemsLib);
                // Status and description are reset together through the document, so no separate
                // UpdateAssetDescription call follows.
                newA.ResetStatusAndDescription(sbDoc);
                newA.ResetAdjustCycleStatus();
                newA.ResetInNoteFrameThreadingStatus();
                Cursor = Cursors.Default;
            });
        }

        /// <summary>
        /// A group is searched for first, then a text frame; if neither matches the asset's key,
        /// nothing is selected and no message is shown. The cast assumes the active window is a
        /// layout window.
        /// </summary>
        private void ButtonGotoItemLocation_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                DebugUtilities.LogKeys("GoToItemLocation");
                if (usedItemsLib is null)
                {
                    throw new InvalidPADataException("There is no used asset library.", Localizer.Str("There is no used asset library."));
                }
                var a = SelectedAsset(usedItemsLib);
                // The asset's key is what links the library item to the group or text frame placed
                // in the document.
                var g = sbDoc.FindGroupInDocument(a.KeyGet());
                if (g is object)
                {
                    // Replacing the selection leaves only the found group selected before the view
                    // is zoomed to fit its page.
                    g.Select(idSelectionOptions.idReplaceWith);
                    ((LayoutWindow)PAGlobal.IDApp.ActiveWindow).Zoom(idZoomOptions.idFitPage);
                }
                else
                {
                    // Reached only when no group carries the key, so a group always wins over a
                    // text frame with the same key.
                    IDTextFrame tf = sbDoc.FindTextFrameInDocument(a.KeyGet());
                    if (tf is object)
                    {
                        tf.Select();
                        ((LayoutWindow)PAGlobal.IDApp.ActiveWindow).Zoom(idZoomOptions.idFitPage);
                    }
                }
            });
        }

        /// <summary>
        /// The designer container is released only on explicit disposal; the base form then
        /// releases its own controls.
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
            this.ButtonClose = new System.Windows.Forms.Button();
            this.ButtonResetNotUsingStatus = new System.Windows.Forms.Button();
            this.ButtonRefreshLibraries = new System.Windows.Forms.Button();
            this.ButtonResetDontWarnStatus = new System.Windows.Forms.Button();
            this.GroupBoxAvailableLibraryItems = new System.Windows.Forms.GroupBox();
            this.ButtonSetDontWarnStatus = new System.Windows.Forms.Button();
            this.ButtonSetUsingStatus = new System.Windows.Forms.Button();
            this.GroupBoxUsedLibraryItems = new System.Windows.Forms.GroupBox();
            this.ButtonGotoItemLocation = new System.Windows.Forms.Button();
            this.GroupBoxAvailableLibraryItems.SuspendLayout();
            this.GroupBoxUsedLibraryItems.SuspendLayout();
            this.SuspendLayout();
            //
            //ButtonClose
            //
            this.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ButtonClose.Location = new System.Drawing.Point(118, 280);
            this.ButtonClose.Name = "ButtonClose";
            this.ButtonClose.Size = new System.Drawing.Size(93, 23);
            this.ButtonClose.TabIndex = 11;
            this.ButtonClose.Text = "Close";
            this.ButtonClose.Click += new System.EventHandler(this.OK_Button_Click);
            //
            //ButtonResetNotUsingStatus
            //
            this.ButtonResetNotUsingStatus.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonResetNotUsingStatus.Location = new System.Drawing.Point(13, 17);
            this.ButtonResetNotUsingStatus.Margin = new System.Windows.Forms.Padding(2);
            this.ButtonResetNotUsingStatus.Name = "ButtonResetNotUsingStatus";
            this.ButtonResetNotUsingStatus.Size = new System.Drawing.Size(175, 27);
            this.ButtonResetNotUsingStatus.TabIndex = 4;
            this.ButtonResetNotUsingStatus.Text = "Reset 'Not Using' Status";
            this.ButtonResetNotUsingStatus.UseVisualStyleBackColor = true;
            this.ButtonResetNotUsingStatus.Click += new System.EventHandler(this.ButtonResetNotUsingStatus_Click);
            //
            //ButtonRefreshLibraries
            //
            this.ButtonRefreshLibraries.Location = new System.Drawing.Point(23, 11);
            this.ButtonRefreshLibraries.Margin = new System.Windows.Forms.Padding(2);
            this.ButtonRefreshLibraries.Name = "ButtonRefreshLibraries";
            this.ButtonRefreshLibraries.Size = new System.Drawing.Size(175, 27);
            this.ButtonRefreshLibraries.TabIndex = 10;
            this.ButtonRefreshLibraries.Text = "Refresh Libraries";
            this.ButtonRefreshLibraries.UseVisualStyleBackColor = true;
            this.ButtonRefreshLibraries.Click += new System.EventHandler(this.ButtonRefreshLibraries_Click);
            //
            //ButtonResetDontWarnStatus
            //
            this.ButtonResetDontWarnStatus.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonResetDontWarnStatus.Location = new System.Drawing.Point(13, 79);
            this.ButtonResetDontWarnStatus.Margin = new System.Windows.Forms.Padding(2);
            this.ButtonResetDontWarnStatus.Name = "ButtonResetDontWarnStatus";
            this.ButtonResetDontWarnStatus.Size = new System.Drawing.Size(175, 27);
            this.ButtonResetDontWarnStatus.TabIndex = 3;
            this.ButtonResetDontWarnStatus.Text = "Reset 'Don't Warn' Status";
            this.ButtonResetDontWarnStatus.UseVisualStyleBackColor = true;
            this.ButtonResetDontWarnStatus.Click += new System.EventHandler(this.ButtonResetDontWarnStatus_Click);
            //
            //GroupBoxAvailableLibraryItems
            //
            this.GroupBoxAvailableLibraryItems.Controls.Add(this.ButtonSetDontWarnStatus);
            this.GroupBoxAvailableLibraryItems.Controls.Add(this.ButtonSetUsingStatus);
            this.GroupBoxAvailableLibraryItems.Controls.Add(this.ButtonResetDontWarnStatus);
            this.GroupBoxAvailableLibraryItems.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.GroupBoxAvailableLibraryItems.Location = new System.Drawing.Point(10, 52);
            this.GroupBoxAvailableLibraryItems.Margin = new System.Windows.Forms.Padding(2);
            this.GroupBoxAvailableLibraryItems.Name = "GroupBoxAvailableLibraryItems";
            this.GroupBoxAvailableLibraryItems.Padding = new System.Windows.Forms.Padding(2);
            this.GroupBoxAvailableLibraryItems.Size = new System.Drawing.Size(201, 120);
            this.GroupBoxAvailableLibraryItems.TabIndex = 12;
            this.GroupBoxAvailableLibraryItems.TabStop = false;
            this.GroupBoxAvailableLibraryItems.Text = "Available Library Items";
            //
            //ButtonSetDontWarnStatus
            //
            this.ButtonSetDontWarnStatus.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonSetDontWarnStatus.Location = new System.Drawing.Point(13, 48);
            this.ButtonSetDontWarnStatus.Margin = new System.Windows.Forms.Padding(2);
            this.ButtonSetDontWarnStatus.Name = "ButtonSetDontWarnStatus";
            this.ButtonSetDontWarnStatus.Size = new System.Drawing.Size(175, 27);
            this.ButtonSetDontWarnStatus.TabIndex = 2;
            this.ButtonSetDontWarnStatus.Text = "Set 'Don't Warn' Status";
            this.ButtonSetDontWarnStatus.UseVisualStyleBackColor = true;
            this.ButtonSetDontWarnStatus.Click += new System.EventHandler(this.ButtonSetDontWarnStatus_Click);
            //
            //ButtonSetUsingStatus
            //
            this.ButtonSetUsingStatus.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonSetUsingStatus.Location = new System.Drawing.Point(13, 17);
            this.ButtonSetUsingStatus.Margin = new System.Windows.Forms.Padding(2);
            this.ButtonSetUsingStatus.Name = "ButtonSetUsingStatus";
            this.ButtonSetUsingStatus.Size = new System.Drawing.Size(175, 27);
            this.ButtonSetUsingStatus.TabIndex = 1;
            this.ButtonSetUsingStatus.Text = "Set 'Not Using' Status";
            this.ButtonSetUsingStatus.UseVisualStyleBackColor = true;
            this.ButtonSetUsingStatus.Click += new System.EventHandler(this.ButtonSetNotUsingStatus_Click);
            //
            //GroupBoxUsedLibraryItems
            //
            this.GroupBoxUsedLibraryItems.Controls.Add(this.ButtonGotoItemLocation);
            this.GroupBoxUsedLibraryItems.Controls.Add(this.ButtonResetNotUsingStatus);
            this.GroupBoxUsedLibraryItems.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.GroupBoxUsedLibraryItems.Location = new System.Drawing.Point(10, 189);
            this.GroupBoxUsedLibraryItems.Margin = new System.Windows.Forms.Padding(2);
            this.GroupBoxUsedLibraryItems.Name = "GroupBoxUsedLibraryItems";
            this.GroupBoxUsedLibraryItems.Padding = new System.Windows.Forms.Padding(2);
            this.GroupBoxUsedLibraryItems.Size = new System.Drawing.Size(201, 86);
            this.GroupBoxUsedLibraryItems.TabIndex = 13;
            this.GroupBoxUsedLibraryItems.TabStop = false;
            this.GroupBoxUsedLibraryItems.Text = "Used Library Items";
            //
            //ButtonGotoItemLocation
            //
            this.ButtonGotoItemLocation.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ButtonGotoItemLocation.Location = new System.Drawing.Point(13, 48);
            this.ButtonGotoItemLocation.Margin = new System.Windows.Forms.Padding(2);
            this.ButtonGotoItemLocation.Name = "ButtonGotoItemLocation";
            this.ButtonGotoItemLocation.Size = new System.Drawing.Size(175, 27);
            this.ButtonGotoItemLocation.TabIndex = 5;
            this.ButtonGotoItemLocation.Text = "Go to Item Location";
            this.ButtonGotoItemLocation.UseVisualStyleBackColor = true;
            this.ButtonGotoItemLocation.Click += new System.EventHandler(this.ButtonGotoItemLocation_Click);
            //
            //LibraryManagerForm
            //
            this.AcceptButton = this.ButtonClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new Size(220, 315);
            this.Controls.Add(this.ButtonClose);
            this.Controls.Add(this.ButtonRefreshLibraries);
            this.Controls.Add(this.GroupBoxAvailableLibraryItems);
            this.Controls.Add(this.GroupBoxUsedLibraryItems);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "LibraryManagerForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Library Manager";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.LibraryManagerForm_FormClosing);
            this.Load += new System.EventHandler(this.LibraryManagerForm_Load);
            this.GroupBoxAvailableLibraryItems.ResumeLayout(false);
            this.GroupBoxUsedLibraryItems.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Wired to OK_Button_Click, which hides the form, and also serves as the AcceptButton, so
        /// Enter hides it too.
        /// </summary>
        internal System.Windows.Forms.Button ButtonClose;
        internal System.Windows.Forms.Button ButtonResetNotUsingStatus;
        internal System.Windows.Forms.Button ButtonRefreshLibraries;
        internal System.Windows.Forms.Button ButtonResetDontWarnStatus;
        internal System.Windows.Forms.GroupBox GroupBoxAvailableLibraryItems;
        internal System.Windows.Forms.Button ButtonSetDontWarnStatus;
        /// <summary>
        /// Its text reads Set 'Not Using' Status and its click runs ButtonSetNotUsingStatus_Click,
        /// so it moves the asset into the used library.
        /// </summary>
        internal System.Windows.Forms.Button ButtonSetUsingStatus;
        internal System.Windows.Forms.GroupBox GroupBoxUsedLibraryItems;
        /// <summary>
        /// Lives in the used-items group because it looks up only assets selected in the used
        /// library.
        /// </summary>
        internal System.Windows.Forms.Button ButtonGotoItemLocation;
    }
}
