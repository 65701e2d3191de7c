using System;
using System.Windows.Forms;

namespace PtxUtils.UI.Winforms
{
	public static class SplitContainerExtensions
	{
		/// <summary>
		/// Keeps the splitter from taking the focus when the form opens (as it does under Mono): it
		/// is left out of the tab order, and focus that lands on it goes on to the first control of its panels.
		/// </summary>
		public static void FixInitalFocus(this SplitContainer splitContainer)
		{
			splitContainer.TabStop = false;
			EventHandler handler = null;
			handler = (sender, e) =>
			{
				splitContainer.GotFocus -= handler;
				splitContainer.SelectNextControl(splitContainer.Panel1, true, true, true, true);
			};
			splitContainer.GotFocus += handler;
		}

		/// <summary>
		/// Sets the splitter distance, brought within the range the panels' minimum sizes allow;
		/// nothing when the container is too small to have such a range.
		/// </summary>
		public static void SafeSetSplitterDistance(this SplitContainer splitContainer, int distance)
		{
			int size = splitContainer.Orientation == Orientation.Vertical ? splitContainer.Width : splitContainer.Height;
			int max = size - splitContainer.Panel2MinSize - splitContainer.SplitterWidth;
			if (max < splitContainer.Panel1MinSize)
				return;
			splitContainer.SplitterDistance = Math.Max(splitContainer.Panel1MinSize, Math.Min(distance, max));
		}
	}
}
