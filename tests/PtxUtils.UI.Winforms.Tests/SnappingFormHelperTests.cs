/*
 * Tests that the helper snaps a move close to the screen's working area onto its edge and leaves a
 * far move alone. SnappingForm wraps a WINDOWPOS in unmanaged memory and sends it as a
 * WM_WINDOWPOSCHANGING message. The helper changes the struct in place, and the form reads it back
 * to see where the window would go.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NUnit.Framework;

namespace PtxUtils.UI.Winforms.Tests
{
	[TestFixture]
	public class SnappingFormHelperTests
	{
		/// <summary>
		/// Win32 message sent before a window's position or size changes; its lParam points at a
		/// WINDOWPOS.
		/// </summary>
		private const int WM_WINDOWPOSCHANGING = 0x0046;

		/// <summary>A form that hands its window messages to the helper, as the program's forms do.</summary>
		private class SnappingForm : Form
		{
			private readonly SnappingFormHelper helper;

			public SnappingForm()
			{
				// Manual start makes WinForms keep the Bounds that the test sets.
				StartPosition = FormStartPosition.Manual;
				helper = new SnappingFormHelper(this, true);
			}

			public SnappingFormHelper.WINDOWPOS Send(SnappingFormHelper.WINDOWPOS pos)
			{
				// The struct is copied back into managed memory before the finally block frees the
				// buffer.
				IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(pos));
				try
				{
					Marshal.StructureToPtr(pos, ptr, false);
					var m = Message.Create(IntPtr.Zero, WM_WINDOWPOSCHANGING, IntPtr.Zero, ptr);
					helper.HandleWndProc(ref m);
					return (SnappingFormHelper.WINDOWPOS)Marshal.PtrToStructure(ptr, typeof(SnappingFormHelper.WINDOWPOS));
				}
				finally
				{
					Marshal.FreeHGlobal(ptr);
				}
			}
		}

		[Test]
		public void MoveNearScreenEdge_SnapsToWorkingArea_FarMoveIsLeft()
		{
			using (var form = new SnappingForm { Bounds = new Rectangle(300, 300, 200, 150) })
			{
				Rectangle area = Screen.FromControl(form).WorkingArea;

				// 10 and 12 pixels from the top left corner is near enough to snap: the position
				// goes to the corner and the size stays.
				var near = form.Send(new SnappingFormHelper.WINDOWPOS { x = area.Left + 10, y = area.Top + 12, cx = 200, cy = 150 });
				Assert.That(new Point(near.x, near.y), Is.EqualTo(area.Location));
				Assert.That(new Size(near.cx, near.cy), Is.EqualTo(new Size(200, 150)));

				// 100 and 80 pixels away is too far, so the position passes through unchanged.
				var far = form.Send(new SnappingFormHelper.WINDOWPOS { x = area.Left + 100, y = area.Top + 80, cx = 200, cy = 150 });
				Assert.That(new Point(far.x, far.y), Is.EqualTo(new Point(area.Left + 100, area.Top + 80)));
			}
		}
	}
}
