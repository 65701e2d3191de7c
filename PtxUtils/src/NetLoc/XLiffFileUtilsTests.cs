/*
 * Writes XLIFF files with XLiffFileUtils.SaveXLiffFile to temporary paths and compares the text
 * read back with fixed expected documents. Each test gets a fresh path from GetTempXLiffName,
 * saves a list of LocKey entries for a default LocLanguage, and deletes the file in a finally
 * block. Line breaks are stripped from both sides before comparing, so only elements, attributes
 * and indentation spaces must match.
 */
using System.Collections.Generic;
using System.IO;
using NetLoc;
using NUnit.Framework;
using PtxUtils.UnitTestHelpers;

namespace PtxUtils.NetLoc
{
    [TestFixture]
    public class XLiffFileUtilsTests
    {
        /// <summary>
        /// Expected output when no keys are given: the product name and version passed to
        /// SaveXLiffFile appear as the original and product-version attributes, and body is
        /// self-closed.
        /// </summary>
        private const string Empty =
            "<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n"
            + "<xliff xmlns:sil=\"http://sil.org/software/XLiff\" version=\"1.2\" xmlns=\"urn:oasis:names:tc:xliff:document:1.2\">\r\n"
            + "  <file source-language=\"en\" product-version=\"1.0\" original=\"Paratext Tests\" datatype=\"plaintext\">\r\n"
            + "    <header>\r\n"
            + "      <note>Name: </note>\r\n"
            + "    </header>\r\n"
            + "    <body />\r\n"
            + "  </file>\r\n"
            + "</xliff>";

        /// <summary>
        /// Expected output for one key: the key's first constructor argument becomes the trans-unit
        /// id and its second becomes the English source text.
        /// </summary>
        private const string SingleTransUnit =
            "<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n"
            + "<xliff xmlns:sil=\"http://sil.org/software/XLiff\" version=\"1.2\" xmlns=\"urn:oasis:names:tc:xliff:document:1.2\">\r\n"
            + "  <file source-language=\"en\" product-version=\"1.0\" original=\"Paratext Tests\" datatype=\"plaintext\">\r\n"
            + "    <header>\r\n"
            + "      <note>Name: </note>\r\n"
            + "    </header>\r\n"
            + "    <body>\r\n"
            + "      <trans-unit id=\"hello\">\r\n"
            + "        <source xml:lang=\"en\">world</source>\r\n"
            + "      </trans-unit>\r\n"
            + "    </body>\r\n"
            + "  </file>\r\n"
            + "</xliff>";

        [Test]
        public void SaveXLiffFile_Empty_WritesEmptyXLF()
        {
            var tempFile = GetTempXLiffName();
            try
            {
                var language = new LocLanguage();
                var locKeys = new List<LocKey>();
                XLiffFileUtils.SaveXLiffFile(tempFile, language, locKeys, "Paratext Tests", "1.0");

                var xml = File.ReadAllText(tempFile);
                Assert.AreEqual(Empty.RemoveNewLines(), xml.RemoveNewLines());
            }
            finally
            {
                // Errors from the delete are ignored because SaveXLiffFile may have thrown before
                // the file was created.
                ErrorUtils.IgnoreErrors("file may not exist", () => File.Delete(tempFile));
            }
        }

        [Test]
        public void SaveXLiffFile_SingleLocKey_WritesSingleEntry()
        {
            var tempFile = GetTempXLiffName();
            try
            {
                var language = new LocLanguage();
                var locKeys = new List<LocKey> {new LocKey("hello", "world")};
                XLiffFileUtils.SaveXLiffFile(tempFile, language, locKeys, "Paratext Tests", "1.0");

                var xml = File.ReadAllText(tempFile);
                Assert.AreEqual(SingleTransUnit.RemoveNewLines(), xml.RemoveNewLines());
            }
            finally
            {
                ErrorUtils.IgnoreErrors("file may not exist", () => File.Delete(tempFile));
            }
        }

        [Test]
        public void SaveXLiffFile_DuplicateLocKey_StillWritesSingleEntry()
        {
            var tempFile = GetTempXLiffName();
            try
            {
                var language = new LocLanguage();
                // The same key given twice must still produce a single trans-unit, matching
                // SingleTransUnit.
                var locKeys = new List<LocKey> { new LocKey("hello", "world"), new LocKey("hello", "world") };
                XLiffFileUtils.SaveXLiffFile(tempFile, language, locKeys, "Paratext Tests", "1.0");

                var xml = File.ReadAllText(tempFile);
                Assert.AreEqual(SingleTransUnit.RemoveNewLines(), xml.RemoveNewLines());
            }
            finally
            {
                ErrorUtils.IgnoreErrors("file may not exist", () => File.Delete(tempFile));
            }
        }

        /// <summary>
        /// Returns a path that does not exist yet. GetTempFileName creates an empty file to reserve
        /// a unique name; that file is deleted at once so it is not left behind, and .xlf is
        /// appended to the name.
        /// </summary>
        private string GetTempXLiffName()
        {
            var tempFile = Path.GetTempFileName();
            File.Delete(tempFile);
            return tempFile + ".xlf";
        }
    }
}
