/*
 * NUnit cases for two static HtmlUtils routines: RemoveInvalidCharacters, which the cases show
 * replacing disallowed characters with spaces, and CleanHtml, which repairs malformed markup. Each
 * test passes its input straight to the routine and compares the whole returned string.
 */
using NUnit.Framework;

namespace PtxUtils.Html
{
	[TestFixture]
	public class HtmlUtilsTests
	{
		#region Setup	
		#endregion

		#region RemoveInvalidCharacters tests
		/// <summary>
		/// Test RemoveInvalidCharacters with specified string
		/// </summary>
		/// <param name="str">The string.</param>
		/// <param name="expected">The expected string.</param>
		[TestCase("", "")]
		[TestCase("no invalid chars", "no invalid chars")]
		[TestCase("a" + "\u0019" + "b", "a" + "\x20" + "b")]
		[TestCase("a" + "\r" + "b", "a" + "\r" + "b")]
		[TestCase("a" + "\u000C" + "b", "a" + "\x20" + "b")]
		public void RemoveInvalidCharacters_SpecifiedString_InvalidCharsAreRemovedFromReturnedString(string str, string expected)
		{
			// Each disallowed control character becomes one space, so the string keeps its length,
			// while a carriage return passes through unchanged.
			Assert.AreEqual(expected, HtmlUtils.RemoveInvalidCharacters(str));
		}

        /// <summary>
        /// Test RemoveInvalidCharacters with invalid surrogate pairs.
        /// </summary>
	    [Test]
	    public void RemoveInvalidCharacters_Invalidsurrogates_InvalidSurrogateAreRemoved()
        {
            char surrogate1 = '\xd800';
            char surrogate2 = '\xdc00';

            // A surrogate with no valid partner becomes one space, so two lone high surrogates
            // give two spaces.
            Assert.AreEqual("a  b", HtmlUtils.RemoveInvalidCharacters("a" + surrogate1 + surrogate1 + "b"));
            Assert.AreEqual("a  b", HtmlUtils.RemoveInvalidCharacters("a" + surrogate2 + surrogate2 + "b"));
            // Only a high surrogate followed by a low one forms a valid pair, and it survives
            // unchanged, here as U+10000.
            Assert.AreEqual("a\U00010000b", HtmlUtils.RemoveInvalidCharacters("a" + surrogate1 + surrogate2 + "b"));
            // Low followed by high is not a pair, so both halves become spaces.
            Assert.AreEqual("a  b", HtmlUtils.RemoveInvalidCharacters("a" + surrogate2 + surrogate1 + "b"));
        }
		#endregion

		#region CleanTags tests
		/// <summary>
		/// Test HtmlUtils.CleanHtml
		/// </summary>
		/// <param name="str">The string.</param>
		/// <param name="expected">The expected string.</param>
		[TestCase("", "")]
		[TestCase("<span>hi</span>", "<span>hi</span>")]
        [TestCase("hello<br>world", "hello<br/>world")]
        [TestCase("<span>hi", "<span>hi</span>")]
        [TestCase("<span><div>hi", "<span><div>hi</div></span>")]
        [TestCase("<span><div>hi</span>", "<span><div>hi</div></span>")]
        [TestCase("<span>hi</div></span>", "<span>hi</span>")]
		public void CleanTags_OnSpecifiedValue_ReturnsExpectedResult(string str, string expected)
		{
			// The cases show a void element written self-closed, unclosed tags closed innermost
			// first, and a closing tag with no open match dropped.
			Assert.AreEqual(expected, HtmlUtils.CleanHtml(str));
		}		
		#endregion
	}
}
