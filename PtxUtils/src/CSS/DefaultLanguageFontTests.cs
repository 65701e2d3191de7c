/*
 * Checks the font settings DefaultLanguageFont.GetDefaultFont returns for language tags, first
 * with an empty known-font list and then with lists that limit which fonts may be picked. Sldr is
 * initialized once for the fixture, and SetUp empties the known fonts before each test so that one
 * test's list cannot leak into the next. Every result goes through CheckFontSettings, which
 * compares name, size, features and HTML language.
 */
using System.Linq;
using NUnit.Framework;
using SIL.WritingSystems;

namespace PtxUtils.CSS
{
	[TestFixture]
	public class DefaultLanguageFontTests
	{
		[OneTimeSetUp]
		public void FixtureSetup()
		{
			Sldr.Initialize(true);
		}

		[SetUp]
		public void TestSetup()
		{
			DefaultLanguageFont.SetKnownFonts(Enumerable.Empty<string>());
		}

		[TestCase("dyo-Arab", "Scheherazade", 14, "", "")]
		[TestCase("dyo", "Times New Roman", 12, "\"cv43\" 0", "")]
		[TestCase("en", "Charis SIL", 12, "", "")]
		[TestCase("ajz-Latn", "Charis SIL", 12, "", "")]
		public void GetDefaultFont(string languageId, string fontName, int fontSize, string fontFeatures, string htmlLanguage)
		{
			CheckFontSettings(DefaultLanguageFont.GetDefaultFont(languageId), fontName, fontSize, fontFeatures, htmlLanguage);
		}

		[Test]
		public void GetDefaultFont_LimitedByKnownFonts()
		{
			CheckFontSettings(DefaultLanguageFont.GetDefaultFont("abi"), "Times New Roman", 12, "\"cv46\" 1", "");
			// With an empty list "abi" gets Times New Roman, and listing only Charis SIL switches
			// the name to it. A list that holds neither font gives an empty name and no features,
			// while the size stays 12.
			DefaultLanguageFont.SetKnownFonts(new[] { "Charis SIL" });
			CheckFontSettings(DefaultLanguageFont.GetDefaultFont("abi"), "Charis SIL", 12, "\"cv46\" 1", "");
			DefaultLanguageFont.SetKnownFonts(new[] { "Some Font" });
			CheckFontSettings(DefaultLanguageFont.GetDefaultFont("abi"), "", 12, "", "");

			DefaultLanguageFont.SetKnownFonts(new[] { "Tai Heritage Pro" });
			CheckFontSettings(DefaultLanguageFont.GetDefaultFont("tdd"), "Tai Heritage Pro", 14, "", "");

			// second call
			DefaultLanguageFont.SetKnownFonts(new[] { "Tai Heritage Pro" });
			CheckFontSettings(DefaultLanguageFont.GetDefaultFont("tdd"), "Tai Heritage Pro", 14, "", "");
		}

		private static void CheckFontSettings(FontSettings settings, string fontName, int fontSize,
			string fontFeatures, string htmlLanguage)
		{
			Assert.NotNull(settings, "font settings not found");
			Assert.AreEqual(fontName, settings.FontName);
			Assert.AreEqual(fontSize, settings.FontSize);
			Assert.AreEqual(fontFeatures, settings.FontFeatures);
			Assert.AreEqual(htmlLanguage, settings.HtmlLanguage);
		}
	}
}
