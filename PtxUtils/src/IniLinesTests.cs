/*
 * Tests IniLines against a real temporary file that SetUp writes before each test, holding one
 * section, "section", with key=value, and that TearDown deletes afterwards. Each test loads that
 * file through LoadIfChanged, whose true result confirms a first read, then checks section
 * listing, whole-section reads and writes, key removal, and single-value reads with and without a
 * default.
 */
using System.Collections.Generic;
using System.Linq;

using System.IO;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class IniLinesTests
	{
		private string _testIniFile;

		[SetUp]
		public void BeforeEachTest()
		{
			// Appending .ini to the temp name gives a fresh path for the file that Save then
			// writes.
			_testIniFile = Path.GetTempFileName() + ".ini";
			var iniLines = new IniLines();
			iniLines.Write("section", "key", "value");
			iniLines.Save(_testIniFile);
		}

		[TearDown]
		public void AfterEachTest()
		{
			// Wrapped in IgnoreErrors so a file that cannot be deleted does not turn a passing
			// test into a failure.
			ErrorUtils.IgnoreErrors("Tear down", () => File.Delete(_testIniFile));
		}

		[Test]
		public void LoadIfChanged_FirstLoad_ReturnsTrue()
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			Assert.AreEqual("section", inilines.GetSections().First());
		}

		[Test]
		public void LoadIfChanged_SecondLoadNoChange_ReturnsFalse()
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			// The file has not changed since the first call, so the second load reports false.
			Assert.IsFalse(inilines.LoadIfChanged(_testIniFile));
		}

		[Test]
		public void ReadSection_SectionExists_ReturnsExpectedSection()
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			var section = inilines.ReadSection("section");
			Assert.AreEqual("key",section.First().Key);
		}

		[Test]
		public void ReadSection_SectionDoesNotExist_ReturnsEmptyCollection()
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			Assert.IsEmpty(inilines.ReadSection("sectionDoesnotExist"));
		}

		[Test]
		public void WriteSection_SectionDoesNotExist_CreatesANewSection()
		{
			var inilines = new IniLines();
			// No file is loaded here, so the section starts out missing and WriteSection must
			// create it.
			Assert.IsEmpty(inilines.ReadSection("mysection"));
			inilines.WriteSection("mysection", new []{new KeyValuePair<string,string>("a","b")});
			Assert.IsNotEmpty(inilines.ReadSection("mysection"));
		}

		[Test]
		public void WriteSection_SectionDoesAlreadyExists_OverwritesSection()
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			Assert.AreEqual(1, inilines.ReadSection("section").Count());
			// WriteSection replaces the whole section: the original key is gone and only "a"
			// remains, giving a count of 1, not 2.
			inilines.WriteSection("section", new[] { new KeyValuePair<string, string>("a", "b") });
			var writtenSection = inilines.ReadSection("section").ToArray();
			Assert.AreEqual(1, writtenSection.Count());
			Assert.AreEqual("a",writtenSection.First().Key);
		}

		[Test]
		public void Remove_RemovingAnExistingItem_ItemsIsRemoved()
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			inilines.Remove("section", "key");
			// Removing the only key leaves the section as an empty collection rather than null.
			Assert.IsEmpty(inilines.ReadSection("section"));
		}

		/// <summary>
		/// A missing section and a missing key both give null when no default is passed.
		/// </summary>
		[TestCase("section", "key", "value")]
		[TestCase("asection", "key", null)]
		[TestCase("section", "akey", null)]
		public void Read(string section, string key, string expectedValue)
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			Assert.AreEqual(expectedValue, inilines.Read(section, key));
		}

		/// <summary>
		/// The same cases with a default give the default wherever the plain overload gave null.
		/// </summary>
		[TestCase("section", "key", "value")]
		[TestCase("asection", "key", "defaultValue")]
		[TestCase("section", "akey", "defaultValue")]

		public void Read_DefaultValueProvided(string section, string key, string expectedValue)
		{
			var inilines = new IniLines();
			Assert.IsTrue(inilines.LoadIfChanged(_testIniFile));
			Assert.AreEqual(expectedValue, inilines.Read(section, key, "defaultValue"));
		}
	}
}
