using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using PtxUtils;
using NetLoc;

namespace HelpSystem
{
	/// <summary>
	/// A usercontrol that manages the positioning of a circle with a guide step number in it, in a way that it is
	/// portable among various hosting forms and is visible to the user in the proper context.
	/// </summary>
	public partial class GuideStepControl : UserControl
	{
		private readonly Control guidedControl;
		private readonly Form owningForm;
		private Control owningControl;
		private readonly string label;

		/// <summary>
		/// A usercontrol that manages the positioning of a circle with a guide step number in it, in a way that it is
		/// portable among various hosting forms and is visible to the user in the proper context.
		/// </summary>
		/// <param name="owningForm"></param>
		/// <param name="guidedControl"></param>
		/// <param name="label"></param>
		public GuideStepControl(Form owningForm, Control guidedControl, string label)
		{
			InitializeComponent();
			// On Mono the width follows the label's width plus 2 instead of auto-sizing.
			if (Platform.IsMono)
			{
				AutoSize = false;
				uiLabel.TextAlign = ContentAlignment.MiddleCenter;
				uiLabel.SizeChanged += (sender, e) => Width = uiLabel.Width + 2;
			}
			ParatextLocalizer.Ctrl(this);

			this.owningForm = owningForm;
			this.guidedControl = guidedControl;
			this.label = label;

			// The label text is reapplied whenever the localization refreshes.
			Localizer.Default.RegisterAndUpdateLocUpdater(new ActionLocUpdater<GuideStepControl>(this, (obj, loc) =>
			{
				obj.uiLabel.Text = obj.label;
			}));
		}

		/// <summary>
		/// Attaches the GuideStepControl to the Control that will contain it.
		/// </summary>
		public void Attach()
		{
			// Find the nearest parent that is managing its own scroll region.
			owningControl = guidedControl.Parent;
			// Climbing stops at the form, an auto-scrolling container or a tab page, so the marker
			// scrolls and hides with the guided control. With no parent, nothing is attached and
			// UpdatePosition does nothing.
			while (owningControl != owningForm && owningControl != null
				&& !(owningControl is ScrollableControl && ((ScrollableControl)owningControl).AutoScroll)
				&& !(owningControl is TabPage))
			{
				owningControl = owningControl.Parent;
			}

			if (owningControl != null)
			{
				// Link the GuideStepControl into the owning control.
				owningControl.Controls.Add(this);
				// Keeps the marker drawn above its siblings, including the guided control.
				BringToFront();

				UpdatePosition();

				if (owningControl is ScrollableControl)
					((ScrollableControl)owningControl).ClientSizeChanged += GuideStepControl_ClientSizeChanged;
				guidedControl.Move += guidedControl_Move;
				guidedControl.VisibleChanged += (s, e) => { Visible = guidedControl.Visible; };
				Visible = guidedControl.Visible;
			}
		}

		void guidedControl_Move(object sender, EventArgs e)
		{
			UpdatePosition();
		}

		void GuideStepControl_ClientSizeChanged(object sender, EventArgs e)
		{
			UpdatePosition();
		}

		/// <summary>
		/// Detach the guide step control from the owning control (but keep the guided control still attached)
		/// </summary>
		public void Detach()
		{
			// Does nothing if Attach found no owning control.
			if (owningControl == null)
				return;
			owningControl.Controls.Remove(this);
			if (owningControl is ScrollableControl)
				((ScrollableControl)owningControl).ClientSizeChanged -= GuideStepControl_ClientSizeChanged;
			guidedControl.Move -= guidedControl_Move;
		}

		/// <summary>
		/// Computes the position of this control given its anchor control and where it lives. Will reposition it in its owning control
		/// client area (e.g. scrollable region).
		/// </summary>
		public void UpdatePosition()
		{
			if (owningControl == null)
				return;

			// The marker overlaps the guided control's top-right corner by 4 pixels and sits 6
			// pixels above it. For right-to-left layouts it moves to the top-left corner.
			int adjustmentRight = 4;
			int adjustmentTop = 6;

			Point loc;
			if ((HelpManager.Default.RightToLeft && !owningForm.RightToLeftLayout)
				|| guidedControl.RightToLeft == RightToLeft.Yes)
			{
				loc =
					new Point(
						guidedControl.Bounds.Left - uiLabel.Width + adjustmentRight,
						guidedControl.Bounds.Top - adjustmentTop);
			}
			else
			{
				loc =
					new Point(
						guidedControl.Bounds.Right - adjustmentRight,
						guidedControl.Bounds.Top - adjustmentTop);
			}

			// Bounds are relative to the guided control's parent. Adding each ancestor's Location
			// converts them to owningControl coordinates. Example: (106,14) inside a panel at
			// (5,5) becomes (111,19).
			for (Control current = guidedControl.Parent; current != owningControl; current = current.Parent)
				loc.Offset(current.Location);

			// Set first, so that Right, Left, Bottom and Top reflect the unclamped position for
			// the checks below. Example: display right 300, marker right 310, so X drops by 10.
			Location = loc;

			// If part of the control falls off the right of its owning control display area, push the control
			// back into its owning control display area.
			if (Right > owningControl.DisplayRectangle.Right)
				loc.X -= Right - owningControl.DisplayRectangle.Right;

			// If part of the control falls off the left of its owning control display area, push the control
			// back into its owning control display area.
			if (Left < owningControl.DisplayRectangle.Left)
				loc.X += (owningControl.DisplayRectangle.Left - Left);

			// If part of the control falls off the bottom of its owning control display area, push the control
			// back into its owning control display area.
			if (Bottom > owningControl.DisplayRectangle.Bottom)
				loc.Y -= Bottom - owningControl.DisplayRectangle.Bottom;

			// If part of the control falls off the top of its owning control display area, push the control
			// back into its owning control display area.
			if (Top < owningControl.DisplayRectangle.Top)
				loc.Y += (owningControl.DisplayRectangle.Top - Top);

			Location = loc;
		}

		/// <summary>
		/// Takes a control, its parent and an empty dictionary and populates the dictionary of controls accessible
		/// recursively from the parent control.
		/// </summary>
		/// <param name="controlMap">Dictionary to populate.</param>
		/// <param name="parent">Parent container to retrieve from.</param>
		/// <param name="prefix">User control name prefix for recursion.</param>
		public static void GetAllControlsByName(Dictionary<string, Control> controlMap, Control parent, string prefix)
		{
			// A later control with the same key replaces an earlier one. Unnamed controls are not
			// added, but their children are still searched.
			foreach (Control control in parent.Controls)
			{
				if (control.Name != "")
					controlMap[prefix + control.Name] = control;
				// Only UserControl names become prefixes, so a button "ok" inside a user control
				// "footer" maps as "footer.ok".
				if (control is UserControl)
				{
					GetAllControlsByName(controlMap, control, prefix + control.Name + ".");
				}
				else
				{
					GetAllControlsByName(controlMap, control, prefix);
				}
			}
		}
	}
}
