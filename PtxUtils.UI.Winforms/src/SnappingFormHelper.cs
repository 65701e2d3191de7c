using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

// This class is intended to be added to the WndProc function of an applicable form. That function should call HandleWndProc.
namespace PtxUtils.UI.Winforms
{
	/// <summary>
	/// Snaps the owner form's edges to the screen working area and to other open top-level forms
	/// while it is moved or resized. The owner form's WndProc must pass each message to
	/// HandleWndProc.
	/// </summary>
	public class SnappingFormHelper
	{
		/// <summary>
		/// Width of the invisible resize border on each side and the bottom when OS border
		/// adjustment is on.
		/// </summary>
		private const int win10BorderOffset = 7;
		/// <summary>
		/// Edges within this many pixels of a target snap to it.
		/// </summary>
		public const int snapThreshold = 15;

		private const int WM_WINDOWPOSCHANGING = 0x0046;
		private const int WM_WINDOWPOSCHANGED = 0x0047;
		private const int SWP_NOSIZE = 0x0001;
		private const int SWP_NOMOVE = 0x0002;

		private readonly Form owner;
		private readonly bool adjustForWin10Borders;

		public SnappingFormHelper(Form owner, bool adjustForOSBorders = true)
		{
			this.owner = owner;
			// Border adjustment applies only on Windows with major OS version 10, and only if the
			// caller allows it.
			adjustForWin10Borders = adjustForOSBorders && Platform.IsWindows && Environment.OSVersion.Version.Major == 10;
		}

		protected virtual List<Rectangle> OtherFormBounds
		{
			get
			{
				// Skips the owner, child forms, maximized forms and any form named "GuideForm".
				// Bounds are reduced to the visible frame when border adjustment is on.
				return
					Application.OpenForms.Cast<Form>()
						.Where(f => !f.IsDisposed && f != owner && f.Parent == null && f.WindowState != FormWindowState.Maximized && f.Name != "GuideForm")
						.Select(f => AdjustForWin10Borders(FormScreenBounds(f))).ToList();
			}
		}

		protected virtual Rectangle ParentBounds
		{
			get { return Screen.FromControl(owner).WorkingArea; }
		}

		public void HandleWndProc(ref Message m)
		{
			if (owner.IsDisposed)
				return;
			if (m.LParam != IntPtr.Zero)
			{
				// Minimized and maximized states are left alone so only free-floating placement is
				// snapped.
				if (owner.WindowState == FormWindowState.Normal)
				{
					if (m.Msg == WM_WINDOWPOSCHANGING || // Whenver the form is moved OR resized
						m.Msg == WM_WINDOWPOSCHANGED && Platform.IsLinux && DataSettings<IPtxUtilsSettings>.Default.EnableFormSnapping) // Occasionally, Mono sends this one instead.
					{
						var r = (WINDOWPOS)Marshal.PtrToStructure(m.LParam, typeof(WINDOWPOS));
						// Flags equal to exactly NOSIZE|NOMOVE mean neither position nor size is
						// changing. A change counts only if it differs from the current bounds.
						bool moved = r.flags != (SWP_NOSIZE | SWP_NOMOVE) && (owner.Left != r.x || owner.Top != r.y);
						bool resized = r.flags != (SWP_NOSIZE | SWP_NOMOVE) && (owner.Width != r.cx || owner.Height != r.cy);
						if (!moved && !resized)
							return;
						// A zero-size request carries no real bounds to snap.
						if (r.cx == 0 && r.cy == 0)
							return;
						var newBounds = new Rectangle(r.x, r.y, r.cx, r.cy);

						// Non-short-circuit | so all four sides are checked even after one snaps.
						// Top/Left run before Bottom/Right, so later checks see the earlier
						// results.
						if (CheckForTopSnapping(ref newBounds, resized) | CheckForBottomSnapping(ref newBounds, resized) |
							CheckForLeftSnapping(ref newBounds, resized) | CheckForRightSnapping(ref newBounds, resized))
						{
							r.x = newBounds.X;
							r.y = newBounds.Y;
							r.cx = newBounds.Width;
							r.cy = newBounds.Height;
							// Writing into the message's WINDOWPOS makes the window manager apply
							// the snapped bounds instead of the requested ones.
							Marshal.StructureToPtr(r, m.LParam, true);
						}
					}
				}
			}
		}

		enum Side { Top, Bottom, Left, Right }

		private bool CheckForTopSnapping(ref Rectangle snappedNewBounds, bool resized)
		{
			int newValue;
			if (GetClosestValueInSnapRange(snappedNewBounds, Side.Top, out newValue))
			{
				if (resized)
				{
					// Height must be set before Y, because Bottom depends on Y. For example, with
					// Bottom 300 and a snap to 100, Height becomes 200 and then Y becomes 100,
					// keeping the bottom edge fixed.
					snappedNewBounds.Height = snappedNewBounds.Bottom - newValue;
					snappedNewBounds.Y = newValue;
				}
				else
				{
					snappedNewBounds.Y = newValue;
				}
				return true;
			}
			return false;
		}

		private bool CheckForBottomSnapping(ref Rectangle snappedNewBounds, bool resized)
		{
			int newValue;
			if (GetClosestValueInSnapRange(snappedNewBounds, Side.Bottom, out newValue))
			{
				// When resizing, the top stays put and the height changes. When moving, the whole
				// form shifts so its bottom lands on the target.
				if (resized)
					snappedNewBounds.Height = newValue - snappedNewBounds.Y;
				else
					snappedNewBounds.Y = newValue - snappedNewBounds.Height;
				return true;
			}
			return false;
		}

		private bool CheckForLeftSnapping(ref Rectangle snappedNewBounds, bool resized)
		{
			int newValue;
			if (GetClosestValueInSnapRange(snappedNewBounds, Side.Left, out newValue))
			{
				if (resized)
				{
					// Width is set before X for the same reason as the top edge: Right depends on
					// X.
					snappedNewBounds.Width = snappedNewBounds.Right - newValue;
					snappedNewBounds.X = newValue;
				}
				else
				{
					snappedNewBounds.X = newValue;
				}
				return true;
			}
			return false;
		}

		private bool CheckForRightSnapping(ref Rectangle snappedNewBounds, bool resized)
		{
			int newValue;
			if (GetClosestValueInSnapRange(snappedNewBounds, Side.Right, out newValue))
			{
				if (resized)
					snappedNewBounds.Width = newValue - snappedNewBounds.X;
				else
					snappedNewBounds.X = newValue - snappedNewBounds.Width;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Returns true with the nearest target coordinate within snapThreshold. Another form's
		/// opposite edge lines up the two forms side by side; the screen working area uses the same
		/// edge so the form lies flush inside it.
		/// </summary>
		private bool GetClosestValueInSnapRange(Rectangle snapperNewScreenBounds, Side side, out int newValue)
		{
			var otherBounds = OtherFormBounds;
			var newSnapperValue = GetValueFor(side, snapperNewScreenBounds);

			int smallestDelta = int.MaxValue;
			int newValueAdjusted = int.MaxValue;

			foreach (var otherRect in otherBounds)
			{
				// Top and bottom only snap to forms that overlap horizontally. Left and right only
				// snap to forms that overlap vertically.
				if ((side != Side.Top && side != Side.Bottom) || VerticallyInSamePlane(snapperNewScreenBounds, otherRect))
				{
					if ((side != Side.Left && side != Side.Right) || HorizontallyInSamePlane(snapperNewScreenBounds, otherRect))
					{
						var otherFormValueForOppositeSide = AdjustForWin10Borders(GetValueForOpposite(side, otherRect), side);
						int thisDelta = Math.Abs(newSnapperValue - otherFormValueForOppositeSide);
						if (thisDelta < smallestDelta && thisDelta <= snapThreshold)
						{
							smallestDelta = thisDelta;
							newValueAdjusted = otherFormValueForOppositeSide;
						}
					}
				}
			}
			// The screen edge is chosen only when it is strictly closer than every form edge
			// found.
			int parentFormValue = AdjustForWin10Borders(GetValueFor(side, ParentBounds), side);
			var delta = Math.Abs(newSnapperValue - parentFormValue);
			if (delta < smallestDelta && delta <= snapThreshold)
				newValueAdjusted = parentFormValue;
			newValue = newValueAdjusted;
			// int.MaxValue serves as the "nothing in range" marker.
			return newValueAdjusted < int.MaxValue;
		}

		private Rectangle AdjustForWin10Borders(Rectangle rect)
		{
			if (adjustForWin10Borders)
			{
				rect.X += win10BorderOffset;
				// Drops the border on the left, right and bottom. The top has no offset.
				rect.Width -= win10BorderOffset * 2;
				rect.Height -= win10BorderOffset;
			}
			return rect;
		}

		/// <summary>
		/// Top has no case because the top border has no offset.
		/// </summary>
		private int AdjustForWin10Borders(int value, Side side)
		{
			if (adjustForWin10Borders)
			{
				// the sides seem reversed because we're basically asking what value we'd need to set for the new rectangle if the old one were there instead
				// think of this as: we want to snap the edge to the old rect, so we have to adjust the top of the new rect until it's positioned so its border
				// lines up with the old rect's border, not so its top lines up with the old rect's top, but so its top lines up with thw old rect's bottom.
				switch (side)
				{
					case Side.Bottom:
						value += win10BorderOffset;
						break;
					case Side.Left:
						value -= win10BorderOffset;
						break;
					case Side.Right:
						value += win10BorderOffset;
						break;
				}
			}
			return value;
		}

		private static int GetValueFor(Side side, Rectangle r)
		{
			switch (side)
			{
				case Side.Top:
					return r.Top;
				case Side.Bottom:
					return r.Bottom;
				case Side.Left:
					return r.Left;
				case Side.Right:
					return r.Right;
				default:
					throw new ArgumentException("invalid side", "side");
			}
		}

		private static int GetValueForOpposite(Side side, Rectangle r)
		{
			// This does look backwards, but we are *matching* a value with an existing value,
			// so it's correct to pass in the original side to get the matching opposite.
			switch (side)
			{
				case Side.Top:
					return r.Bottom;
				case Side.Bottom:
					return r.Top;
				case Side.Left:
					return r.Right;
				case Side.Right:
					return r.Left;
				default:
					throw new ArgumentException("invalid side", "side");
			}
		}

		private static bool VerticallyInSamePlane(Rectangle r1, Rectangle r2)
		{
			// Inclusive comparisons mean forms that merely touch at an edge still count as
			// overlapping.
			return r1.Right >= r2.Left && r1.Left <= r2.Right;
		}

		private static bool HorizontallyInSamePlane(Rectangle r1, Rectangle r2)
		{
			return r1.Bottom >= r2.Top && r1.Top <= r2.Bottom;
		}

		private static Rectangle  FormScreenBounds(Form form)
		{
			// A form with a parent has Location relative to that parent, so it is converted to
			// screen coordinates.
			if (form.Parent != null)
				return new Rectangle(form.Parent.PointToScreen(form.Location), form.Size);
			return form.Bounds;
		}

		// http://msdn.microsoft.com/en-us/library/ms632612.aspx
		public struct WINDOWPOS {
			public IntPtr hwnd;
			public IntPtr hwndInsertAfter;
			public int x;
			public int y;
			public int cx;
			public int cy;
			public int flags;
		}
	}
}
