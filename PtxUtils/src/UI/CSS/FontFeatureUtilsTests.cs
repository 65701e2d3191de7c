/*
 * Checks that FontFeatureUtils.Convert turns comma-separated name=value pairs such as "wtri=1"
 * into the CSS form "\"wtri\" 1", keeping their order and commas, and passes empty and null input
 * through unchanged.
 */
using NUnit.Framework;
using PtxUtils.CSS;

namespace PtxUtils.UI.CSS
{
	[TestFixture]
	public class FontFeatureUtilsTests
	{
		[Test]
		public void Convert_SingleFontFeature_CorrectNewPostFirefox14FontFeatureSyntaxReturned()
		{
			Assert.AreEqual("\"wtri\" 1",
				FontFeatureUtils.Convert("wtri=1"));
		}

		[Test]
		public void Convert_MultipleFontFeatures_CorrectNewPostFirefox14FontFeatureSyntaxReturned()
		{
			// Five pairs give five quoted entries, joined by commas with no spaces.
			Assert.AreEqual("\"wtri\" 1,\"ulon\" 0,\"utal\" 0,\"hsln\" 2,\"nnya\" 1",
				FontFeatureUtils.Convert("wtri=1,ulon=0,utal=0,hsln=2,nnya=1"));
		}

		[Test]
		public void Convert_EmptyString_EmptyStringReturned()
		{
			Assert.AreEqual(string.Empty, FontFeatureUtils.Convert(string.Empty));
		}

		[Test]
		public void Convert_Null_NullReturned()
		{
			Assert.AreEqual(null, FontFeatureUtils.Convert(null));
		}
	}
}
