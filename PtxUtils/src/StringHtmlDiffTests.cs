/*
 * Checks that StringHtmlDiff.Diff writes a utf-16 XML fragment for each side, wrapping the before
 * text in a div and the after text in a diff element.
 */
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class StringHtmlDiffTests
	{
		/// <summary>
		/// "abc" versus "abbc" marks the whole old text diffremove and the whole new text diffadd,
		/// not single characters.
		/// </summary>
		[TestCase("a", "a", "<?xml version=\"1.0\" encoding=\"utf-16\"?><div>a</div>", "<?xml version=\"1.0\" encoding=\"utf-16\"?><diff>a</diff>")]
		[TestCase("abc", "abbc", "<?xml version=\"1.0\" encoding=\"utf-16\"?><div><span class=\"diffremove\">abc</span></div>", "<?xml version=\"1.0\" encoding=\"utf-16\"?><diff><span class=\"diffadd\">abbc</span></diff>")]
		public void Diff(string before, string after, string expectedOutBefore, string expectedOutAfter)
		{
			string outBefore, outAfter;
			new StringHtmlDiff().Diff(before, after, out outBefore, out outAfter);
			Assert.AreEqual(expectedOutBefore, outBefore);
			Assert.AreEqual(expectedOutAfter, outAfter);
		}
	}
}
