using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using JetBrains.Annotations;
using NetLoc;
using PtxUtils;
using PtxUtils.Extensions;
using PtxUtils.Progress;
using PtxUtils.UI.Winforms;

namespace HelpSystem
{
	public class HelpBoxControl : UserControl
	{
		private string helpText = "";
		private bool guideAvailable;
		private readonly HelpManager helpManager;
		private GuideForm guideForm;
		private string overrideFormName = "";
		private bool pollVisibility;
		private bool allowResizeGuidedForm = true;
		private bool shown;

		public HelpBoxControl()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
			uiTextBox.Text = helpText;
			helpManager = HelpManager.Default;
			uiShowGuide.Visible = false;
		}

		public static bool IsGuideHidden(string parentFormName)
		{
			// Settings may hold no collection before first use, so one is created before any
			// lookup.
			if(Properties.Settings.Default.HiddenGuides == null)
				Properties.Settings.Default.HiddenGuides = new System.Collections.Specialized.StringCollection();

			return Properties.Settings.Default.HiddenGuides.Contains(parentFormName);
		}

		public static void SetGuideHidden(string parentFormName, bool state)
		{
			if(Properties.Settings.Default.HiddenGuides == null)
				Properties.Settings.Default.HiddenGuides = new System.Collections.Specialized.StringCollection();

			var coll = Properties.Settings.Default.HiddenGuides;
			if (state)
			{
				if (!coll.Contains(parentFormName))
					coll.Add(parentFormName);
			}
			else
			{
				if (coll.Contains(parentFormName))
					coll.Remove(parentFormName);
			}
			// Every change is saved at once, so hidden guides persist per form name across
			// sessions.
			Properties.Settings.Default.SafeSave();
		}

		#region Properties
		[Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, " +
			"Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", typeof(System.Drawing.Design.UITypeEditor))]
		[Localize]
		[Browsable(true)]
		[DefaultValue("")]
		public string HelpText
		{
			get { return helpText; }
			set
			{
				helpText = value;
				// Splitting on '\n' lets text from the designer or localization fill separate
				// lines; any '\r' left before a newline stays in the line.
				if (value != null)
					uiTextBox.Lines = value.Split('\n');
				else
					uiTextBox.Text = helpText;
			}
		}

		[Browsable(true), DefaultValue(true), PublicAPI]
		public bool AllowResizeGuidedForm
		{
			get { return allowResizeGuidedForm; }
			set { allowResizeGuidedForm = value; }
		}

		[Browsable(true), DefaultValue(typeof(Color), "0xFFFFC0"), PublicAPI]
		public Color OverrideBackgroundColor
		{
			get { return uiTextBox.BackColor; }
			set
			{
				uiTextBox.BackColor = value;
				tableLayoutPanel1.BackColor = value;
				uiMoreHelp.BackColor = value;
				uiShowGuide.BackColor = value;
			}
		}

		[Browsable(false)]
		[DefaultValue("")]
		public string OverrideFormName
		{
			set
			{
				if (overrideFormName == value)
					return;

				overrideFormName = value;

				// Let's not worry about this if the control is not shown yet as that's
				// an situation that will be resolved when the parent form is shown.
				if (shown)
					ProgressUtils.InvokeLaterOnIdle(() =>
					{
						HideGuide();
						UpdateShowGuide();
					});
			}
		}

		[Browsable(true), DefaultValue(false), PublicAPI]
		public bool PollVisibility
		{
			get { return pollVisibility; }
			set
			{
				pollVisibility = value;
				uiVisiblePoller.Enabled = pollVisibility;
			}
		}

		private string ParentFormName
		{
			get
			{
				if (overrideFormName == "")
				{
					// LT-9894 The form will be null if this is a floating panel which is not
					// yet floating.
					return ParentForm == null ? "" : ParentForm.Name;
				}
				return overrideFormName;
			}
		}

		private bool Hidden
		{
			get { return IsGuideHidden(ParentFormName); }
			set { SetGuideHidden(ParentFormName, value); }
		}

		private string[] MoreHelpTags
		{
			get
			{
				return new[]
					{
						"form:" + ParentFormName,
					};
			}
		}
		#endregion

		#region Event Handlers
		private void uiMoreHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// Show the HelpBrowserForm
			HelpBrowserForm helpForm = new HelpBrowserForm("", "",
				ParentForm, ParentFormName, MoreHelpTags);
			helpForm.Show(ParentForm);
			helpForm.FormClosed += form_FormClosed;
		}

		private void form_FormClosed(object sender, FormClosedEventArgs e)
		{
			UpdateShowGuide();
		}

		private void uiShowGuide_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			ShowGuide();
		}

		private void ShowGuide()
		{
			guideForm = new GuideForm(ParentForm, ParentFormName, allowResizeGuidedForm);
			guideForm.FormClosed += guideForm_FormClosed;
			uiShowGuide.Visible = false;
			// Opening the guide explicitly clears the remembered hidden state and saves settings.
			Hidden = false;

			if (Platform.IsMono)
			{
				// LT-12487: There seems to be an issue with the window manager in Linux where
				// both the parent form and the guide can be active towards the same time so we
				// need to ensure that the parent form is the active one if it happens.
				EventHandler ensureParentFormIsTheDefaultActiveOne = null;
				ensureParentFormIsTheDefaultActiveOne = (sender, e) =>
				{
					// The handler removes itself so the parent is reactivated only on the guide's
					// first activation.
					guideForm.Activated -= ensureParentFormIsTheDefaultActiveOne;
					ParentForm.Activate();
				};
				guideForm.Activated += ensureParentFormIsTheDefaultActiveOne;
			}

			guideForm.Show(this);
		}

		/// <summary>
		/// When the guide disappears (e.g., user closes it), display the "Show Guide" link,
		/// which can be used to bring it back.
		/// </summary>
		private void guideForm_FormClosed(object sender, FormClosedEventArgs e)
		{
			// Only a user close is remembered as hidden; closes caused by the parent form or
			// application shutting down leave the guide set to reopen next time.
			if (e.CloseReason == CloseReason.UserClosing)
			{
				Hidden = true;
				UpdateShowGuide();
				// Force a global redraw of the parent form, especially to remove parts of the HelpBoxControl that
				// stick out beyond the right edge of its border.
				if (ParentForm != null)
					ParentForm.Refresh();
				// Cause the "Show Guide" link to blink, to keep the user from
				// wondering where the form went.
				Color backColor = uiShowGuide.BackColor;
				// Five blinks of 240 ms each block the UI thread for about 1.2 seconds; Refresh is
				// needed because no paint messages are processed while sleeping.
				for (int i = 0; i < 5; i++)
				{
					uiShowGuide.BackColor = Color.LightBlue;
					uiShowGuide.Refresh();
					System.Threading.Thread.Sleep(120);
					uiShowGuide.BackColor = backColor;
					uiShowGuide.Refresh();
					System.Threading.Thread.Sleep(120);
				}
			}
			guideForm = null;
		}

		private void HelpBoxControl_Load(object sender, EventArgs e)
		{
			// LT-9894 The form will be null if this is a floating panel which is not yet floating.
			if (ParentForm != null)
				ParentForm.Shown += ParentForm_Shown;
		}

		private void ParentForm_Shown(object sender, EventArgs e)
		{
			UpdateShowGuide();

			// Set after the first update so OverrideFormName changes before this point are left
			// for this handler to resolve.
			shown = true;

			if (helpManager == null)
				return;
			var results = helpManager.Search("", MoreHelpTags);
			// The link shows only when some help topic is tagged for this form, or Shift is held
			// as the form is shown.
			uiMoreHelp.Visible = (results != null && results.Count > 0)
				|| ControlExtensions.PortableModifierKeys == Keys.Shift;	// Allows Ctrl+Shift+F12 to force display.
		}

		private void uiVisiblePoller_Tick(object sender, EventArgs e)
		{
			// Polling stops for good once the control loses its form; it restarts only when
			// PollVisibility is set again.
			if (ParentForm == null)
			{
				uiVisiblePoller.Enabled = false;
				return;
			}

			UpdateShowGuide();
		}
		#endregion

		#region Private methods
		private void UpdateShowGuide()
		{
			if (helpManager == null)
			{
				uiShowGuide.Visible = false;
				return;
			}

			// A guide opens automatically only when the control is truly on screen, guides are
			// enabled and one exists for this form; otherwise the link shows whether a guide
			// exists and any open guide is closed.
			guideAvailable = IsVisible(this) && ParentForm != null
				&& helpManager.GuidesEnabled
				&& helpManager.FindGuide(ParentFormName) != null;

			if (guideAvailable && !Hidden)
			{
				uiShowGuide.Visible = false;
				// Guards against opening a second guide when this runs again from the poller or a
				// closed help browser.
				if (guideForm == null)
					ShowGuide();
			}
			else
			{
				uiShowGuide.Visible = guideAvailable;
				HideGuide();
			}
		}

		private void HideGuide()
		{
			// The handler is detached before Close so that closing from code is not taken as the
			// user dismissing the guide, which would mark it hidden and blink the link.
			if (guideForm != null && guideForm.Visible)
			{
				GuideForm form = guideForm;
				guideForm = null;
				form.FormClosed -= guideForm_FormClosed;
				form.Close();
				if (Platform.IsMono)
				{
					// Under Linux, the window is actually destroyed when closed, so we have to
					// also dispose the form instance completely. (LT-13047)
					form.Dispose();
				}
			}
			guideForm = null;
		}

		/// <summary>
		/// We currently check visibility down the chain of parent controls for the whole form.
		/// What we want to do is check visibility all the way to the root parent
		/// to ensure that it hasnt been removed from being displayed by another control -- for instance,
		/// in a TabControl, HelpBoxControls will have a Visible property of True in every tab,
		/// only one of which is a member of the Controls list of the TabControl.
		/// </summary>
		private static bool IsVisible(Control c)
		{
			// A control detached from any form, or not in its parent's Controls list, counts as
			// not visible; reaching a Form returns that form's own Visible.
			while (c != null)
			{
				if (!c.Visible)
					return false;
				if (c.Parent == null)
					return false;
				if (c.Parent as Form != null)
					return (c.Parent as Form).Visible;
				// A control can remain Visible while its parent no longer lists it, so membership
				// is checked as well.
				if (!c.Parent.Controls.Contains(c))
					return false;		// See above comment.
				c = c.Parent;
			}
			return false;
		}

		public override Size GetPreferredSize(Size proposedSize)
		{
			// Decrease area available to the preferred size calculation of the text box, but
			// not one of its dimensions, to allow for the links below it.
			int linkHeight = uiMoreHelp.Height + 15;
			// Math.Max keeps the height from going negative when the proposed height is smaller
			// than the link area.
			Size preferredOuterSize = new Size(proposedSize.Width, Math.Max(0, proposedSize.Height - linkHeight));
			// Get the text box preferred size to base the whole thing on, but add on extra height for links.
			Size preferredInnerSize = uiTextBox.GetPreferredSize(preferredOuterSize);
			return new Size(preferredInnerSize.Width, preferredInnerSize.Height + linkHeight);
		}
		#endregion

		#region Windows Form Designer generated code
		protected override void Dispose(bool disposing)
		{
			// This runs even when disposing is false, so on Mono the guide is disposed on the
			// finalizer path too.
			if (Platform.IsMono)
			{
				// On Linux, we really have to ensure that the guide form object is dispsed of
				// as well as merely hidden! (LT-13047)
				if (guideForm != null && !guideForm.IsDisposed)
				{
					guideForm.Dispose();
					guideForm = null;
				}
			}

			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.uiMoreHelp = new System.Windows.Forms.LinkLabel();
			this.uiTextBox = new System.Windows.Forms.TextBox();
			this.emptyContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.uiShowGuide = new System.Windows.Forms.LinkLabel();
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.uiVisiblePoller = new System.Windows.Forms.Timer(this.components);
			this.tableLayoutPanel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// uiMoreHelp
			// 
			this.uiMoreHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.uiMoreHelp.AutoSize = true;
			this.uiMoreHelp.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.uiMoreHelp.Location = new System.Drawing.Point(2, 189);
			this.uiMoreHelp.Margin = new System.Windows.Forms.Padding(2);
			this.uiMoreHelp.Name = "uiMoreHelp";
			this.uiMoreHelp.Size = new System.Drawing.Size(63, 13);
			this.uiMoreHelp.TabIndex = 5;
			this.uiMoreHelp.TabStop = true;
			this.uiMoreHelp.Text = "More help...";
			this.uiMoreHelp.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			this.uiMoreHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.uiMoreHelp_LinkClicked);
			// 
			// uiTextBox
			// 
			this.uiTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.uiTextBox.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.uiTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.tableLayoutPanel1.SetColumnSpan(this.uiTextBox, 2);
			this.uiTextBox.ContextMenuStrip = this.emptyContextMenu;
			this.uiTextBox.Location = new System.Drawing.Point(2, 2);
			this.uiTextBox.Margin = new System.Windows.Forms.Padding(2);
			this.uiTextBox.Multiline = true;
			this.uiTextBox.Name = "uiTextBox";
			this.uiTextBox.ReadOnly = true;
			this.uiTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.uiTextBox.Size = new System.Drawing.Size(410, 183);
			this.uiTextBox.TabIndex = 4;
			this.uiTextBox.TabStop = false;
			// 
			// emptyContextMenu
			// 
			this.emptyContextMenu.Name = "emptyContextMenu";
			this.emptyContextMenu.Size = new System.Drawing.Size(61, 4);
			// 
			// uiShowGuide
			// 
			this.uiShowGuide.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.uiShowGuide.AutoSize = true;
			this.uiShowGuide.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.uiShowGuide.Location = new System.Drawing.Point(347, 189);
			this.uiShowGuide.Margin = new System.Windows.Forms.Padding(2);
			this.uiShowGuide.Name = "uiShowGuide";
			this.uiShowGuide.Size = new System.Drawing.Size(65, 13);
			this.uiShowGuide.TabIndex = 6;
			this.uiShowGuide.TabStop = true;
			this.uiShowGuide.Text = "Show Guide";
			this.uiShowGuide.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			this.uiShowGuide.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.uiShowGuide_LinkClicked);
			// 
			// tableLayoutPanel1
			// 
			this.tableLayoutPanel1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.tableLayoutPanel1.ColumnCount = 2;
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanel1.Controls.Add(this.uiTextBox, 0, 0);
			this.tableLayoutPanel1.Controls.Add(this.uiShowGuide, 1, 1);
			this.tableLayoutPanel1.Controls.Add(this.uiMoreHelp, 0, 1);
			this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(2);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.tableLayoutPanel1.RowCount = 2;
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanel1.Size = new System.Drawing.Size(414, 204);
			this.tableLayoutPanel1.TabIndex = 7;
			// 
			// uiVisiblePoller
			// 
			this.uiVisiblePoller.Tick += new System.EventHandler(this.uiVisiblePoller_Tick);
			// 
			// HelpBoxControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tableLayoutPanel1);
			this.Margin = new System.Windows.Forms.Padding(2);
			this.Name = "HelpBoxControl";
			this.Size = new System.Drawing.Size(414, 204);
			this.Load += new System.EventHandler(this.HelpBoxControl_Load);
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		#region Data members

		private System.Windows.Forms.LinkLabel uiMoreHelp;
		private System.Windows.Forms.TextBox uiTextBox;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private System.Windows.Forms.LinkLabel uiShowGuide;
		private System.Windows.Forms.Timer uiVisiblePoller;
		private System.Windows.Forms.ContextMenuStrip emptyContextMenu;
		private System.ComponentModel.IContainer components;
		#endregion

	}
}
