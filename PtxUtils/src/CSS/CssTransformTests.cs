#region // Register Resharper Annotations
// ReSharper disable InconsistentNaming
// ReSharper restore InconsistentNaming
#endregion
using NUnit.Framework;

namespace PtxUtils.CSS
{
	[TestFixture]
	public class CssTransformTests
	{
		[Test]
		[TestCase("body { color: red }", "#myid", "\n#myid body { color: red }")]
		[TestCase("\n\r\n\rbody { color: red }", "#myid", "\n#myid body { color: red }")]
		[TestCase("@font-face { font-family: \"Arial\" }", "#myid", "@font-face { font-family: \"Arial\" }",  Description = "At rules are not nested")]
		public void NestAllRules_(string css, string ancestor, string expected)
		{
			Assert.AreEqual(expected, CssTransform.NestAllRules(css, ancestor));
		}
	}
}
