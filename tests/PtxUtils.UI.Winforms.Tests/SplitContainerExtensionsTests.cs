/*
 * Tests SafeSetSplitterDistance, which keeps the distance between the two panels' minimum sizes
 * and leaves it unchanged when the container is too small for both.
 */
using System.Windows.Forms;
using NUnit.Framework;

namespace PtxUtils.UI.Winforms.Tests
{
	[TestFixture]
	public class SplitContainerExtensionsTests
	{
		[Test]
		public void SafeSetSplitterDistance_KeepsThePanelsMinimumSizes_AndSkipsWhenThereIsNoRoom()
		{
			using (var split = new SplitContainer { Orientation = Orientation.Horizontal, Height = 300, SplitterWidth = 4 })
			{
				split.Panel1MinSize = 50;
				split.Panel2MinSize = 60;
				split.SafeSetSplitterDistance(400);
				// Trace: 400 is clamped to 300 − 60 (Panel2's minimum) − 4 (the splitter) = 236.
				Assert.AreEqual(300 - 60 - 4, split.SplitterDistance);
				split.SafeSetSplitterDistance(10);
				Assert.AreEqual(50, split.SplitterDistance);
				split.SafeSetSplitterDistance(120);
				Assert.AreEqual(120, split.SplitterDistance);

				// At height 80, 50 + 60 + 4 = 114 does not fit, so the call below changes nothing.
				split.Height = 80;
				int before = split.SplitterDistance;
				split.SafeSetSplitterDistance(70);
				Assert.AreEqual(before, split.SplitterDistance);
			}
		}
	}
}
