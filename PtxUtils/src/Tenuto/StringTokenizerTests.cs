/*
 * Checks that StringTokenizer.Tokenize splits a space-separated string into its words, in their
 * original order.
 */
using NUnit.Framework;

namespace PtxUtils.Tenuto
{
	[TestFixture]
	public class StringTokenizerTests
	{
		[TestCase("hello world", new[] { "hello", "world" })]
		public void Tokenize(string str, string[] expectedTokens)
		{
			Assert.AreEqual(expectedTokens, StringTokenizer.Tokenize(str));
		}
	}
}
