/*
 * Places a small numbered label next to a control on a guided form and keeps it there as that
 * control moves or resizes. GuideForm builds a name-to-control map with GetAllControlsByName,
 * creates one instance per matched control, and calls Attach. Attach inserts the label into the
 * nearest auto-scrolling, tab-page or group-box ancestor, or else the form, and subscribes to
 * move, size and visibility events. Those events schedule UpdatePosition on idle, which picks a
 * corner by reading direction and clamps the label inside its parent.
 */
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;
using Paratext.Data.Themes;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using PtxUtils.UI;
using Color = System.Drawing.Color; // Disambiguate from System.Windows.Media.Color when run from Paratext app
using Point = System.Drawing.Point;
using Rectangle = System.Drawing.Rectangle;
using Control = System.Windows.Forms.Control;

namespace HelpSystem.Internal
{
	internal class GuideStepControl : UserControl
	{
		private readonly Control guidedControl;
		private readonly Form owningForm;
		/// <summary>
		/// Ancestor the label lives in. It stays null when Attach finds none, and then
		/// UpdatePosition and Detach return at once.
		/// </summary>
		private Control owningControl;
		private readonly string label;

		/// <summary>
		/// Rectangle from the last Attach, reused by deferred updates because event handlers have
		/// no rectangle of their own.
		/// </summary>
		private Rectangle lastAttachedClientRect;

		/// <summary>
		/// Pending idle callback, handed back to InvokeLaterOnIdle so a burst of events can share
		/// one scheduled update.
		/// </summary>
		private EventHandler updatePositionEventHandler;
		/// <summary>
		/// Set only while Location is assigned, so any update triggered by that assignment returns
		/// immediately.
		/// </summary>
		private bool updatePositionInProgress;
		private System.ComponentModel.IContainer components;
		private Label uiLabel;

		public GuideStepControl(Form owningForm, Control guidedControl, string label)
		{
			InitializeComponent();
			uiLabel.BackColor = Color.FromArgb(Theme.Current.GetColorInfo("background_dark_purple").Color.ARGB);

			if (Platform.IsMono)
			{
				// In Mono, we have to manage the size of the control rather than automatically.
				this.AutoSize = false;
				uiLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

				// The size of the label text changes after it is realised.
				uiLabel.SizeChanged += (sender, e) =>
				{
					this.Width = uiLabel.Width + 2;
				};
			}

			ParatextLocalizer.Ctrl(this);

			this.owningForm = owningForm;
			this.guidedControl = guidedControl;
			this.label = label;

			// Runs now and again on each language change, reapplying the fixed label text passed
			// to the constructor.
			Localizer.Default.RegisterAndUpdateLocUpdater(new ActionLocUpdater<GuideStepControl>(this, (obj, loc) =>
			{
				obj.uiLabel.Text = obj.label;
			}));

		}

		public void Attach(Rectangle originalClientRect)
		{
			lastAttachedClientRect = originalClientRect;
			owningControl = guidedControl.Parent;
			// Climbs past plain containers. For example, a button in a Panel inside a TabPage is
			// owned by the TabPage.
			while (owningControl != owningForm && owningControl != null && !IsGoodParent(owningControl))
			{
				owningControl = owningControl.Parent;
			}

			if (owningControl != null)
			{
				// BringToFront keeps the label drawn over its siblings, including the guided
				// control itself.
				owningControl.Controls.Add(this);
				BringToFront();
				UpdatePosition(originalClientRect);

				// Hook up the size changed event
				if (owningControl is ScrollableControl scrollableControl)
				{
					scrollableControl.ClientSizeChanged += GuideStepControl_ClientSizeChanged;
				}

				guidedControl.Move += guidedControl_Move;
				// Size changes reuse the move handler because both only need a new position.
				guidedControl.SizeChanged += guidedControl_Move;
				guidedControl.VisibleChanged += (s, e) => Visible = guidedControl.Visible;

				Visible = guidedControl.Visible;
			}
		}

		public void Detach()
		{
			if (owningControl == null)
			{
				return;
			}

			owningControl.Controls.Remove(this);
			if (owningControl is ScrollableControl)
			{
				(owningControl as ScrollableControl).ClientSizeChanged -= GuideStepControl_ClientSizeChanged;
			}

			guidedControl.Move -= guidedControl_Move;
		}

		public void UpdatePosition(Rectangle originalClientRect)
		{
			if (updatePositionInProgress || owningControl == null)
			{
				return;
			}

			Point bestLocation;
			// && binds tighter than ||, so a right-to-left UI language alone is enough to make
			// this true.
			bool rtl = HelpSystemAccess.HelpManager.RightToLeft && !owningForm.RightToLeftLayout || Localizer.RightToLeft;

			if (owningControl is Form && rtl)
			{
				// Get padding on the right of the control
				int rightPadding = owningControl.Margin.Left +
					owningControl.Margin.Right +
					guidedControl.Margin.Left +
					guidedControl.Margin.Right;

				// Align right.
				bestLocation = new Point(
					originalClientRect.Width - guidedControl.Left - rightPadding - 4,
					guidedControl.Bounds.Top - 6);
				if (guidedControl is RadioButton)
				{
					bestLocation.X -= 40;
				}
			}
			else if (rtl)
			{
				// Align with the bottom left corner of the control to the right of this suggestion
				bestLocation = new Point(
					guidedControl.Bounds.Left - uiLabel.Width + 4,
					guidedControl.Bounds.Top - 6);
			}
			else
			{
				// Align with the bottom right corner of the control to the left of this suggestion
				bestLocation = new Point(
					guidedControl.Bounds.Right - 4,
					guidedControl.Bounds.Top - 6);
			}

			// Compute relative location from guidedControl to owningControl.
			Point compensatingOffset = Point.Empty;
			// Sums the locations of the containers between the guided control and the owner. For
			// example, a Panel at (10,20) inside the owning GroupBox adds (10,20).
			for (var parent = guidedControl.Parent; parent != owningControl && parent != null; parent = parent.Parent)
			{
				compensatingOffset.Offset(parent.Location);
			}

			// Add compensating offset to the location to get the location relative to owningControl.
			bestLocation.Offset(compensatingOffset);

			// Keep the step within the bounds of its parent
			Rectangle displayRectangle = owningControl is Form && rtl ?
				originalClientRect : owningControl.DisplayRectangle;
			// Example: X=250, Width=30 and Right=264 gives X=234, so the label sits flush with the
			// right edge.
			if (bestLocation.X + this.Width > displayRectangle.Right)
			{
				bestLocation.X -= (bestLocation.X + this.Width - displayRectangle.Right);
			}

			// The left and top checks run after the right and bottom ones, so when the label is
			// larger than the area it sticks to the left and top edges.
			if (bestLocation.X < displayRectangle.Left)
			{
				bestLocation.X -= (bestLocation.X - displayRectangle.Left);
			}

			if (bestLocation.Y + this.Height > displayRectangle.Bottom)
			{
				bestLocation.Y -= (bestLocation.Y + this.Height - displayRectangle.Bottom);
			}

			if (bestLocation.Y < displayRectangle.Top)
			{
				bestLocation.Y -= bestLocation.Y - displayRectangle.Top;
			}

			updatePositionInProgress = true;
			Location = bestLocation;
			updatePositionInProgress = false;
		}

		public static void GetAllControlsByName(Dictionary<string, Control> controlMap, Control parent, string prefix)
		{
			foreach (Control control in parent.Controls)
			{
				if (control.Name != "")
				{
					// Later duplicates overwrite earlier entries. Controls nested in a UserControl
					// get its name as a prefix, such as "panelA.okButton".
					controlMap[prefix + control.Name] = control;
				}

				if (control is UserControl)
				{
					// Only a UserControl adds a level to the prefix. Other containers pass the
					// prefix through unchanged.
					GetAllControlsByName(controlMap, control, prefix + control.Name + ".");
				}
				else
				{
					GetAllControlsByName(controlMap, control, prefix);
				}
			}
		}

		private void guidedControl_Move(object sender, EventArgs e)
		{
			UpdatePositionAsync();
		}

		private void GuideStepControl_ClientSizeChanged(object sender, EventArgs e)
		{
			UpdatePositionAsync();
		}

		private void UpdatePositionAsync()
		{
			// Events raised off the UI thread, or during a position update, schedule nothing.
			if (updatePositionInProgress || !ProgressUtils.OnMainUiThread)
			{
				return;
			}

			updatePositionEventHandler = ProgressUtils.InvokeLaterOnIdle(() =>
				{
					UpdatePosition(lastAttachedClientRect);
					updatePositionEventHandler = null;
				},
				updatePositionEventHandler,
				500);
		}

		private static bool IsGoodParent(Control cntrl)
		{
			ScrollableControl scrollableControl = cntrl as ScrollableControl;
			// Auto-scrolling containers, tab pages and group boxes clip their children, so the
			// label has to live inside them to stay aligned.
			return (scrollableControl != null && scrollableControl.AutoScroll || cntrl is TabPage || cntrl is GroupBox);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.uiLabel = new System.Windows.Forms.Label();
			this.SuspendLayout();
			//
			// uiLabel
			//
			this.uiLabel.AutoSize = true;
			this.uiLabel.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.uiLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.uiLabel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.uiLabel.ForeColor = System.Drawing.Color.White;
			this.uiLabel.Location = new System.Drawing.Point(0, 0);
			this.uiLabel.Name = "uiLabel";
			this.uiLabel.Size = new System.Drawing.Size(19, 20);
			this.uiLabel.TabIndex = 0;
			this.uiLabel.Text = "1";
			//
			// GuideStepControl
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.AutoSize = true;
			this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.Controls.Add(this.uiLabel);
			this.Name = "GuideStepControl";
			this.Size = new System.Drawing.Size(19, 20);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion
	}
}
