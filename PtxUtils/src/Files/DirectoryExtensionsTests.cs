#region // Register Resharper Annotations
// ReSharper disable InconsistentNaming
// ReSharper restore InconsistentNaming
#endregion

using System.IO;
using NUnit.Framework;
using SIL.IO;

namespace PtxUtils.Files
{
	[TestFixture]
	public class DirectoryExtensionsTests
	{
		#region Test Methods

		/// <summary>
		/// These cases show that GetFiles matches the extension exactly: "*.ssf" finds only
		/// temp.ssf, "*.htm" skips temp.html, and "*.*" counts all three. The last case counts
		/// A.HTM and b.htm, so the match ignores case, but c.HTML is still left out.
		/// </summary>
		[Test]
		[TestCase("temp.ssf", "temp.ssf~", "temp.ssff", "*.ssf", 1)]
		[TestCase("temp.ssf", "temp.ssf~", "temp.ssff", "*.*", 3)]
		[TestCase("temp.ss", "temp.ss~", "temp.ssf","*.ss", 1)]
		[TestCase("temp.htm", "temp.html", "temp.html~", "*.htm", 1)]
		[TestCase("temp.htm", "temp.html", "temp.html~", "*.html", 1)]
		[TestCase("a.htm", "b.htm", "c.htm", "*.htm", 3)]
		[TestCase("A.HTM", "b.htm", "c.HTML", "*.htm", 2)]
		public void GetFilesExact(string file1Name, string file2Name, string file3Name, string searchPattern, int expectedMatches)
		{
			string tempDirectory = Path.Combine(Path.GetTempPath(), "GetFilesTest");
			Directory.CreateDirectory(tempDirectory);
			try
			{
				string file1 = Path.Combine(tempDirectory, file1Name);
				string file2 = Path.Combine(tempDirectory, file2Name);
				string file3 = Path.Combine(tempDirectory, file3Name);

				RobustFile.WriteAllText(file1, "hello world");
				RobustFile.WriteAllText(file2, "hello world");
				RobustFile.WriteAllText(file3, "hello world");
				string [] files = tempDirectory.GetFiles(searchPattern);
				Assert.AreEqual(expectedMatches, files.Length);
			}
			finally
			{
				// The recursive delete removes the fixed-name folder, so the next test case starts
				// from an empty directory.
				Directory.Delete(tempDirectory, true);
			}
		}


		#endregion
	}
}
