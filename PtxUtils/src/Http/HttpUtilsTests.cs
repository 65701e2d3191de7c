/*
 * Checks HttpUtils.ParseQueryString and HtmlDecode against the System.Web HttpUtility versions,
 * taking HttpUtility's output as the expected value for every case. The query tests are excluded
 * on Linux, as their attribute states.
 */
using System.Web;
using NUnit.Framework;

namespace PtxUtils.Http
{
    [TestFixture]
    public class HttpUtilsTests
    {
        #region ParseQueryString tests

        /// <summary>
        /// Compares the output of ParseQueryString to the HttpUtility implementation.
        /// </summary>
        [TestCase("")]
        [TestCase("var1=1&var2=2+2%2f3&var1=3")]
        [Platform(Exclude = "Linux", Reason="mono's HttpUtility.ParseQueryString escaptes '&'s")]
        public void ParseQueryString(string query)
        {
            var result = HttpUtils.ParseQueryString(query);
            var expected = HttpUtility.ParseQueryString(query);

            // Compares the parsed collections first, then their serialized query strings with
            // letter case ignored, so escapes such as %2f and %2F count as equal.
            Assert.AreEqual(expected, result);
            Assert.AreEqual(expected.ToString().ToLowerInvariant(), result.ToString().ToLowerInvariant());
        }

        /// <summary>
        /// Compares the output of ParseQueryString to the HttpUtility implementation.
        /// </summary>
        [TestCase("", "username", "")]
        [TestCase("", "username", "mr blobby")]
        [TestCase("var1=1&var2=2+2%2f3&var1=3", "username", "mr blobby")]
        [TestCase("var1=1&var2=2+2%2f3&var1=3", "username", "")]
        [Platform(Exclude = "Linux", Reason="mono's HttpUtility.ParseQueryString escaptes '&'s")]
        public void ParseQueryString_ItemAddedToQueryResult(string query, string key, string value)
        {
            var result = HttpUtils.ParseQueryString(query);
            // After a key is set on both parsed collections, they must serialize the same way,
            // including when the query or the value is empty.
            result[key] = value;
            var expected = HttpUtility.ParseQueryString(query);
            expected[key] = value;
            Assert.AreEqual(expected.ToString().ToLowerInvariant(), result.ToString().ToLowerInvariant());
        }
        #endregion

        #region HtmlDecode tests
        [TestCase("")]
        [TestCase("hello+world")]
        [TestCase("&amp;&gt;&")]
        [TestCase("&amp;&gt;&")]
        [TestCase("&20;&#20;")]
        public void HtmlDecode(string test)
        {
            // The inputs include a plus sign, a bare ampersand and a malformed numeric entity; the
            // only check is equality with HttpUtility.
            Assert.AreEqual(HttpUtility.HtmlDecode(test), HttpUtils.HtmlDecode(test));
        }
        #endregion
    }
}
