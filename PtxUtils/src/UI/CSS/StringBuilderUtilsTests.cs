#region // Register Resharper Annotations
// ReSharper disable InconsistentNaming
// ReSharper restore InconsistentNaming
#endregion

using System;
using System.Linq;
using System.Text;
using NUnit.Framework;
using PtxUtils.CSS;

namespace PtxUtils.UI.CSS
{
	[TestFixture]
	public class StringBuilderUtilsTests
	{
		#region Test Methods

		/// <summary>
		/// Every test asserts AreSame on the return value, so both methods append to the caller's
		/// builder and return it for chaining; a null or empty font name appends nothing.
		/// </summary>
		[Test]
		public void AppendCssFontFace_Null_Noop()
		{
			var sb = new StringBuilder();
			Assert.AreSame(sb, sb.AppendCssFontFace(null, Enumerable.Empty<string>()));
			Assert.AreEqual(string.Empty, sb.ToString());
		}

		[Test]
		public void AppendCssFontFace_EmptyString_Noop()
		{
			var sb = new StringBuilder();
			Assert.AreSame(sb, sb.AppendCssFontFace(string.Empty, Enumerable.Empty<string>()));
			Assert.AreEqual(string.Empty, sb.ToString());
		}

		[Test]
        public void AppendCssFontFace_WithInvalidFontTestName_ExpectedCssFontFaceBlockProduced()
		{
			var sb = new StringBuilder();
			// With no installed fonts listed, a single normal-weight block is written, and its src
			// falls back to local names made from the family name plus Regular, Normal and Bold.
			Assert.AreSame(sb, sb.AppendCssFontFace("my font", Enumerable.Empty<string>()));
            // Line breaks are stripped before comparing, so only the text and the spacing within
            // lines are checked.
            Assert.AreEqual(
                "@font-face {" +
                "    font-family: \"my font\";" +
                "    src: local(\"my font\"), local(\"my font Regular\"), local(\"my font Normal\"), local(\"my font Bold\");" +
                "    font-weight: normal;" +
                "}",
				sb.ToString().Replace("\r", string.Empty).Replace("\n", string.Empty));
		}

		[Test]
		[Platform(Exclude="Linux", Reason="This really just tests behaviour needed on Windows. Not worth the effort to make this run on Linux.")]
		[Category("NoBuildMachine")]
		public void AppendCssFontFace_WithFontThatLikelyToExistOnSystem_ExpectedCssFontFaceBlockProduced()
		{
			var sb = new StringBuilder();
			// Because Arial is among the listed installed fonts, the first block gains a url to
			// arial.ttf in the Fonts folder, and separate blocks follow for the bold, italic and
			// bold-italic faces.
			Assert.AreSame(sb, sb.AppendCssFontFace("Arial", new []{ "Arial", "Arial Black", "Arial Unicode MS" }));
			// Windows uses back slashes in font paths.
			// Also names uses lower case "arial"
			var folderPath = Environment.GetFolderPath(Environment.SpecialFolder.Fonts)
				.Replace(@"\", "/");
			Assert.AreEqual(
				@"@font-face {" +
				@"    font-family: ""Arial"";" +
				@"    src: local(""Arial""), local(""Arial Bold""), local(""Arial Italic""), local(""Arial Bold Italic""), url(""file:///" + folderPath + @"/arial.ttf"");" +
				@"    font-weight: normal;" +
				@"}" +
				@"@font-face {" +
				@"    font-family: ""Arial"";" +
				@"    src: local(""Arial Bold"");" +
				@"    font-weight: bold;" +
				@"}" +
				@"@font-face {" +
				@"    font-family: ""Arial"";" +
				@"    src: local(""Arial Italic"");" +
				@"    font-style: italic;" +
				@"}" +
				@"@font-face {" +
				@"    font-family: ""Arial"";" +
				@"    src: local(""Arial Bold Italic"");" +
				@"    font-weight: bold;" +
				@"    font-style: italic;" +
				@"}",
				sb.ToString().Replace("\r", string.Empty).Replace("\n", string.Empty));
		}

		[Test]
		public void AppendCssFontDetails_SpecifingFontAndSize_FontFamilyAndFontSizeCssAppended()
		{
			var sb = new StringBuilder();
			Assert.AreSame(sb, sb.AppendCssFontDetails("myfont", 12));
			// Name and size alone give only a family and a point size, each with a leading space.
			Assert.AreEqual(" font-family:\"myfont\"; font-size:12pt;",
				sb.ToString().Replace("\r", string.Empty).Replace("\n", string.Empty));
		}

		[Test]
		public void AppendCssFontDetails_SpecifyingFontFeatureAndLang_ExpectedCssIsAppended()
		{
			var sb = new StringBuilder();
			// The list "fea1=2,fea2=6,fea3" is converted the way FontFeatureUtils does it, and a
			// feature with no value stays a bare quoted name. The language goes into
			// -moz-font-language-override before the size.
			Assert.AreSame(sb, sb.AppendCssFontDetails("myfont", 12, "fea1=2,fea2=6,fea3", "somelang"));
			Assert.AreEqual(
				" font-family:\"myfont\"; -moz-font-feature-settings:\"fea1\" 2,\"fea2\" 6,\"fea3\"; -moz-font-language-override:\"somelang\"; font-size:12pt;",
				sb.ToString().Replace("\r", string.Empty).Replace("\n", string.Empty));
		}
		#endregion
	}
}
