/*
 * Checks that Add and AddFormat each append a line, and that ToString ends every line with CRLF.
 */
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class StringListTests
	{
		[Test]
		public void Add()
		{
			StringList sl = new StringList();
			sl.Add("Line1");
			sl.AddFormat("{0}", "Line2");
			Assert.AreEqual("Line1\r\nLine2\r\n", sl.ToString());
		}
	}
}
