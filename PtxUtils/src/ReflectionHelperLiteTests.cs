/*
 * Exercises Paratext.ReflectionHelperLite against AccessViaReflectionInTestsOnly, an internal
 * class whose state is one private field and one private property. Each test first creates an
 * instance from an assembly path and a type name. It then reads, writes or invokes members by
 * name, so the class and member names must stay in step with the strings passed here.
 */
using System.IO;
using System.Reflection;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class ReflectionHelperLiteTests
	{
		[Test]
		public void CreateObject_FullLocation()
		{
			Assert.NotNull(Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location, "PtxUtils.AccessViaReflectionInTestsOnly"));
		}

		[Test]
		public void CreateObject_JustDllNameSoFallbackPathIsUsed()
		{
			// Only the bare file name is passed, so the test relies on CreateObject finding it
			// through the running test assembly's directory, given as the last argument.
			string currentPath = new FileInfo(Assembly.GetExecutingAssembly().Location).Directory.FullName;
			Assert.NotNull(Paratext.ReflectionHelperLite.CreateObject(
				"PtxUtils.Tests.dll", "PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public, new object[0], currentPath));
		}

		[Test]
		public void GetPropertyIfExists_ItExists_PropertyValueIsReturned()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			Assert.AreEqual("The vexation of a fool is known at once...", Paratext.ReflectionHelperLite.GetPropertyIfExists(obj, "MyProp"));
		}

		[Test]
		public void GetProperty_ItExists_PropertyValueIsReturned()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			Assert.AreEqual("The vexation of a fool is known at once...", Paratext.ReflectionHelperLite.GetProperty(obj, "MyProp"));
		}

		[Test]
		public void SetProperty_ItExists_PropertyValueIsReturned()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			// Overwrites the value the constructor set; reading it back shows the setter was
			// reached.
			Paratext.ReflectionHelperLite.SetProperty(obj, "MyProp", "...but the prudent ignores an insult");
			Assert.AreEqual("...but the prudent ignores an insult", Paratext.ReflectionHelperLite.GetProperty(obj, "MyProp"));
		}

		[Test]
		public void GetPropertyIfExists_DoesNotExistExists_ReturnsNull()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			// A name with no matching property is expected to give null rather than throw.
			Assert.AreEqual(null, Paratext.ReflectionHelperLite.GetPropertyIfExists(obj, "MissingProp"));
		}

		[Test]
		public void GetField_Exists_ReturnsValue()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			// The field starts at 0 and the constructor increments it once, hence 1.
			Assert.AreEqual(1, Paratext.ReflectionHelperLite.GetField(obj, "somthing"));
		}

		[Test]
		public void SetField()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			Paratext.ReflectionHelperLite.SetField(obj, "somthing", 23);
			Assert.AreEqual(23, Paratext.ReflectionHelperLite.GetField(obj, "somthing"));
		}

		[Test]
		public void CallMethod()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			// No return value is checked; the test passes as long as the call does not throw.
			Paratext.ReflectionHelperLite.CallMethod(obj, "CalcSecondBestYearError");
		}

		[Test]
		public void GetResult()
		{
			object obj = Paratext.ReflectionHelperLite.CreateObject(Assembly.GetExecutingAssembly().Location,
				"PtxUtils.AccessViaReflectionInTestsOnly", BindingFlags.Public);
			Assert.AreEqual(1966, Paratext.ReflectionHelperLite.GetResult(obj, "CalcSecondBestYearError"));
		}
	}

	/// <summary>
	/// Its members are private, so the tests reach them only through the reflection helper.
	/// Renaming any of them breaks the string lookups above.
	/// </summary>
	internal class AccessViaReflectionInTestsOnly
	{
		private int somthing;
		private string MyProp { get; set; }

		public AccessViaReflectionInTestsOnly()
		{
			// The property tests compare against this exact string, so a change here needs the
			// same change in them.
			MyProp = "The vexation of a fool is known at once...";
			somthing++;
		}

		public int CalcSecondBestYearError()
		{
			return 1966;
		}
	}
}
