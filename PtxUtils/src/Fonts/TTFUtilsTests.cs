using NUnit.Framework;

namespace PtxUtils.Fonts
{
	[TestFixture]
	public class TTFUtilsTests
	{
		[Test]
		[Platform(Exclude="Linux", Reason="TTF won't be present at specified on Linux machines")]
		public void ReadTTF_FromFileIExpectWillBeAllWindowsMachines()
		{
			// go with a font that's present on every Windows machine by default
			var font = FontFileReader.ReadTTF(@"C:\Windows\Fonts\arial.ttf");
			// FullName and the first family name are both expected to be plain "Arial" for the
			// regular face.
			Assert.AreEqual("Arial", font.FullName);
			Assert.AreEqual("Arial", font.FamilyNames[0]);
		}
	}
}
