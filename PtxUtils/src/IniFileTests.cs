/*
 * Tests EscapedIniFile's escaping and its reading and writing of keys, reaching Unescape, Escape
 * and Load through the ReflectedIniFile subclass, which wraps them in static and internal helpers.
 * Sections and keys are loaded from in-memory line arrays rather than from disk.
 */
using System.Linq;
using NUnit.Framework;

namespace PtxUtils
{
	class ReflectedIniFile: EscapedIniFile
	{
		public ReflectedIniFile(): base("") { }
		public static string ReflectedUnescape(string s)
		{
			return new ReflectedIniFile().Unescape(s);
		}
		public static string ReflectedEscape(string s)
		{
			return new ReflectedIniFile().Escape(s);
		}

		internal void ReflectedLoad(System.Collections.Generic.IEnumerable<string> iniLines)
		{
			base.Load(iniLines);
		}
	}

	[TestFixture]
	class IniFileTests
	{
		[Test]
		public void T00_TestUnescape()
		{
			Assert.AreEqual("abc", ReflectedIniFile.ReflectedUnescape("abc"));
			Assert.AreEqual(@"\", ReflectedIniFile.ReflectedUnescape(@"\\"));
			Assert.AreEqual(" ", ReflectedIniFile.ReflectedUnescape(@"\u0020"));
			Assert.AreEqual("—", ReflectedIniFile.ReflectedUnescape(@"\u2014"));
			Assert.AreEqual(@" \ \—", ReflectedIniFile.ReflectedUnescape(@" \\\u0020\u005c\u2014"));
		}

		[Test]
		public void T01_TestEscape()
		{
			Assert.AreEqual(@"\s", ReflectedIniFile.ReflectedEscape(" "));
			Assert.AreEqual(@"\r", ReflectedIniFile.ReflectedEscape("\r"));
			Assert.AreEqual(@"\n", ReflectedIniFile.ReflectedEscape("\n"));
			Assert.AreEqual(@"\t", ReflectedIniFile.ReflectedEscape("\t"));
			Assert.AreEqual(@"\u005c", ReflectedIniFile.ReflectedEscape(@"\"));
			Assert.AreEqual(@"\u0300", ReflectedIniFile.ReflectedEscape("\u0300"));
			Assert.AreEqual("abc", ReflectedIniFile.ReflectedEscape("abc"));
		}

		[Test]
		public void T02_TestRead()
		{
			var lines = new[] { "[Settings]", "key=value" };
			var ini = new ReflectedIniFile();
			ini.ReflectedLoad(lines);

			Assert.AreEqual("value", ini.Read("Settings", "key", "default"));
			// A key missing from an existing section yields the supplied default.
			Assert.AreEqual("default", ini.Read("Settings", "key2", "default"));
		}

		[Test]
		public void T03_TestWrite()
		{
			var lines = new[] { "[Settings]", "key=value" };
			var ini = new ReflectedIniFile();
			ini.ReflectedLoad(lines);

			ini.Write("Settings", "key2", "value2");

			Assert.IsTrue(ini.ToString().Contains("key2=value2"));
		}
	}
}
