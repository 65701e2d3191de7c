/*
 * Round-trips a small object through Memento's XML helpers: to a temp file, optionally under a
 * named section, gzipped, from raw bytes, to a string, and through Set and Get keyed by type. A
 * fresh temp file is created before each test and deleted after it, ignoring failures. A dummy
 * settings object is registered once so Set has settings to work with. DeepCompare and Clone are
 * checked against the field and property values.
 */
using System.IO;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class MementoTests
	{
		/// <summary>
		/// Temp file path for the current test, replaced in every SetUp.
		/// </summary>
		private string _filename;

		[OneTimeSetUp]
		public void FixtureSetup()
		{
			// Suppresses an exception in Memento.Set()
			DataSettings<IPtxUtilsSettings>.Initialize(new DummyPtxUtilsSettings());
		}

		[SetUp]
		public void BeforeEachTest()
		{
			_filename = Path.GetTempFileName();
		}

		[TearDown]
		public void AfterEachTest()
		{
			ErrorUtils.IgnoreErrors("File might not exist",
				() =>
				{
					File.Delete(_filename);
				});
		}

		[Test]
		public void GetXml_FileDoesNotExist_ReturnsNull()
		{
			// A missing file is expected to yield null rather than an exception.
			Assert.IsNull(Memento.GetXml<object>("/file/does/not/exist.xml"));
		}

		[Test]
		public void GetXml_AsByteArray()
		{
			Memento.SetXml(new TestClass { autoPropOne = 23, fieldOne = "hello world" }, _filename);
			var tc = Memento.GetXml<TestClass>(File.ReadAllBytes(_filename));
			Assert.IsNotNull(tc);
			Assert.AreEqual(23, tc.autoPropOne);
			Assert.AreEqual("hello world", tc.fieldOne);
		}

		[Test]
		public void GetXml_WrongType_ThrowsException()
		{
			Memento.SetXml(new TestClass { autoPropOne = 23, fieldOne = "hello world" }, _filename);
			// TestClassB shares no members with the written data, and reading the file as that
			// type is expected to raise CorruptXMLException.
			Assert.Throws<CorruptXMLException>(() => Memento.GetXml<TestClassB>(_filename));
		}

		[Test]
		public void SetXml_NoSection()
		{
			Memento.SetXml(new TestClass { autoPropOne = 23, fieldOne = "hello world" }, _filename);
			var tc = Memento.GetXml<TestClass>(_filename);
			Assert.IsNotNull(tc);
			Assert.AreEqual(23, tc.autoPropOne);
			Assert.AreEqual("hello world", tc.fieldOne);
		}

		[Test]
		public void SetXml_Section()
		{
			Memento.SetXml(new TestClass { autoPropOne = 23, fieldOne = "hello world" }, _filename, "mysection");
			var tc = Memento.GetXml<TestClass>(_filename, "mysection");
			Assert.IsNotNull(tc);
			Assert.AreEqual(23, tc.autoPropOne);
			Assert.AreEqual("hello world", tc.fieldOne);
		}

		[Test]
		public void Set()
		{
			// Set and Get use the same Type as their key, so the object stored here is the one
			// read back.
			Memento.Set(typeof(TestClass), new TestClass { autoPropOne = 23, fieldOne = "hello world" });
			var tc = Memento.Get<TestClass>(typeof(TestClass));
			Assert.IsNotNull(tc);
			Assert.AreEqual(23, tc.autoPropOne);
			Assert.AreEqual("hello world", tc.fieldOne);
		}

		[Test]
		public void SetGZipXml()
		{
			Memento.SetGZipXml(new TestClass { autoPropOne = 23, fieldOne = "hello world" }, _filename);
			var tc = Memento.GetGZipXml<TestClass>(_filename);
			Assert.IsNotNull(tc);
			Assert.AreEqual(23, tc.autoPropOne);
			Assert.AreEqual("hello world", tc.fieldOne);
		}

		[Test]
		public void ToXmlString()
		{
			// The expected text has no XML declaration, namespace attributes or whitespace, and
			// lists the public field before the auto property.
			Assert.AreEqual("<TestClass><fieldOne>hello world</fieldOne><autoPropOne>23</autoPropOne></TestClass>",
				Memento.ToXmlString(new TestClass { autoPropOne = 23, fieldOne = "hello world" }));
		}

		/// <summary>
		/// A single differing character in the string, or a differing int, makes the objects
		/// unequal, whichever argument holds the difference.
		/// </summary>
		[TestCase("hello world", 23, "hello world", 23, true)]
		[TestCase("hello world", 23, "hello world", 24, false)]
		[TestCase("hello world", 24, "hello world", 23, false)]
		[TestCase("ello world", 23, "hello world", 23, false)]
		[TestCase("hello world", 23, "hello worl", 23, false)]
		public void DeepCompare(string a1, int a2, string b1, int b2, bool expectedResult)
		{
			Assert.AreEqual(expectedResult,
				Memento.DeepCompare(new TestClass { autoPropOne = a2, fieldOne = a1 },
					new TestClass { autoPropOne = b2, fieldOne = b1 }));
		}

		[Test]
		public void Clone()
		{
			var tc = new TestClass { autoPropOne = 23, fieldOne = "hello world" };
			var tc2 = Memento.Clone(tc);
			Assert.AreEqual(tc.fieldOne, tc2.fieldOne);
			Assert.AreEqual(tc.autoPropOne, tc2.autoPropOne);
		}
	}

	public class TestClass
	{
		public string fieldOne;

		public int autoPropOne { get; set; }
	}

	public class TestClassB
	{
		public float f;
	}

	/// <summary>
	/// Minimal IPtxUtilsSettings for tests; SafeSave does nothing, so calling it writes nothing.
	/// </summary>
	public class DummyPtxUtilsSettings : IPtxUtilsSettings
	{
		public SerializableStringDictionary MementoData { get; set; }
		public bool UpgradeNeeded { get; set; }
		public bool EnableFormSnapping { get; set; }
		public void SafeSave()
		{
		}
	}
}
