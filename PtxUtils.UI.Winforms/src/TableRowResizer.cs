using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace PtxUtils.UI.Winforms
{
	/// <summary>
	/// Keeps a control's TableLayoutPanel row at the control's preferred height.
	/// </summary>
	public class TableRowResizer
	{
		private readonly Control control;
		private readonly TableLayoutPanel table;

		private int rowIndex;
		bool resizeTableToo;

		private TableRowResizer(Control control)
		{
			this.control = control;
			table = control.Parent as TableLayoutPanel;
		}

		private void Setup()
		{
			control.Resize += control_Resize;
			control.Disposed += control_Disposed;
			rowIndex = table.GetRow(control);
			resizeTableToo = true;
			// If any row is percent-sized, that row absorbs changes, so the table height itself is
			// left alone.
			for (int i = 0; i < table.RowCount; i++)
			{
				if (table.RowStyles[i].SizeType == SizeType.Percent)
				{
					resizeTableToo = false;
			}
			}

			// Sizes the row once right away, not just on the first resize.
			control_Resize(control, new EventArgs());
		}
		/// <summary>
		/// Registers the specified control to have its row in the parent
		/// <see cref="TableLayoutPanel"/> resized to match the control's preferred size.
		/// </summary>
		/// <param name="control">The control.</param> 
		public static void Register(Control control)
		{
			var tableRowResizer = new TableRowResizer(control);
			// Controls not hosted directly in a TableLayoutPanel are ignored.
			if (tableRowResizer.table == null)
				return;

			tableRowResizer.Setup();
		}

		private void control_Disposed(object sender, EventArgs e)
		{
			// Unhooks the handlers so the resizer does not keep acting on a disposed control.
			control.Resize -= control_Resize;
			control.Disposed -= control_Disposed;
		}

		private void control_Resize(object sender, EventArgs e)
		{
			table.RowStyles[rowIndex] =
				new RowStyle(SizeType.Absolute, control.GetPreferredSize(new Size(0, 0)).Height);
			if (resizeTableToo)
			{
				var totalRequestedHeight = table.GetRowHeights().Sum();
				if (totalRequestedHeight == table.Height)
				{
					// The squishy little row is the only thing that can expand, so if that's been reduced in size, we must change the
					// height of the entire table to avoid leaving a gap at the end.
					table.Size = new System.Drawing.Size(table.Width, totalRequestedHeight + 1);
				}

				table.Size = new System.Drawing.Size(table.Width, totalRequestedHeight);
			}
		}
	}
}
