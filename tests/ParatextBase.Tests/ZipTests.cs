/*
 * Round-trips files through the Zip and Unzip wrappers around DotNetZip in a fresh temp folder per
 * test. Covered: recursive and flat folder zipping, stripping configured path prefixes from entry
 * names, extracting single members into memory or by name filter onto disk, reading entry names in
 * a given encoding, and refusing entries that would land outside the target folder.
 */
using System;
using System.IO;
using Ionic.Zip;
using NUnit.Framework;
using Paratext.Base;

namespace ParatextBase.Tests
{
	[TestFixture]
	public class ZipTests
	{
		private string folder;

		[SetUp]
		public void SetUp()
		{
			folder = Path.Combine(Path.GetTempPath(), "PBZip" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
		}

		[TearDown]
		public void TearDown()
		{
			Directory.Delete(folder, true);
		}

		[Test]
		public void ZipFolder_ThenExtractToBaseFolder_GivesBackTheFilesAndSubfolders()
		{
			var source = Path.Combine(folder, "Styles");
			Directory.CreateDirectory(Path.Combine(source, "Templates"));
			File.WriteAllText(Path.Combine(source, "a.txt"), "first");
			// Binary content including 0 and 255 checks bytes are stored unchanged, not as text.
			File.WriteAllBytes(Path.Combine(source, "Templates", "b.bin"), new byte[] { 0, 1, 2, 255 });
			var zipFile = Path.Combine(folder, "styles.zip");

			// The third argument asks for subfolders; the later test omits it and gets only
			// top-level files.
			Zip.ZipFolder(source, zipFile, true);
			var target = Path.Combine(folder, "out");
			Unzip.ExtractToBaseFolder(zipFile, target);

			Assert.AreEqual("first", File.ReadAllText(Path.Combine(target, "a.txt")));
			CollectionAssert.AreEqual(new byte[] { 0, 1, 2, 255 }, File.ReadAllBytes(Path.Combine(target, "Templates", "b.bin")));
		}

		[Test]
		public void ZipFolder_NotRecursive_LeavesSubfoldersOut()
		{
			var source = Path.Combine(folder, "src");
			Directory.CreateDirectory(Path.Combine(source, "sub"));
			File.WriteAllText(Path.Combine(source, "top.txt"), "t");
			File.WriteAllText(Path.Combine(source, "sub", "inner.txt"), "i");
			var zipFile = Path.Combine(folder, "flat.zip");

			Zip.ZipFolder(source, zipFile);

			using (var unzip = new Unzip())
			{
				unzip.Load(zipFile);
				// Only top.txt appears: sub/inner.txt was never added without the recursive flag.
				CollectionAssert.AreEquivalent(new[] { "top.txt" }, unzip.ListAll().ConvertAll(m => m.FileName));
				unzip.releaseZip();
			}
		}

		[Test]
		public void ZipFiles_StoresEachFileUnderItsLongestIgnoredPath()
		{
			var sep = Path.DirectorySeparatorChar;
			Directory.CreateDirectory(Path.Combine(folder, "job", "deep"));
			var top = Path.Combine(folder, "job", "top.txt");
			var deep = Path.Combine(folder, "job", "deep", "inner.txt");
			File.WriteAllText(top, "t");
			File.WriteAllText(deep, "d");
			var zipFile = Path.Combine(folder, "bundle.zip");

			using (var zip = new Zip())
			{
				zip.Load(zipFile, System.Text.Encoding.UTF8);
				zip.AddFilesToBeZipped(new System.Collections.Generic.List<string> { top, deep });
				// The separator is appended so each prefix ends at a folder boundary.
				zip.AddPathToIgnore(Path.Combine(folder, "job") + sep);
				// inner.txt matches both prefixes; the longer one (job/deep/) is removed, so it is
				// stored as "inner.txt" instead of "deep/inner.txt".
				zip.AddPathToIgnore(Path.Combine(folder, "job", "deep") + sep);
				// The return value 2 is the number of files added to the archive.
				Assert.AreEqual(2, zip.ZipFiles(new System.Collections.Generic.List<string>(), new System.Collections.Generic.List<string>()));
			}

			using (var unzip = new Unzip())
			{
				unzip.Load(zipFile);
				CollectionAssert.AreEquivalent(new[] { "top.txt", "inner.txt" }, unzip.ListAll().ConvertAll(m => m.FileName));
			}
		}

		[Test]
		public void Extract_MemberMissingFromTheZip_Throws()
		{
			var zipFile = Path.Combine(folder, "one.zip");
			using (var zip = new ZipFile())
			{
				zip.AddEntry("one.txt", new byte[] { (byte)'1' });
				zip.Save(zipFile);
			}
			var unzip = new Unzip();
			unzip.Load(zipFile);
			try
			{
				var member = new ZipMember { FileName = "two.txt" };
				// Asking for an entry that is not in the archive throws a plain Exception rather
				// than returning empty data.
				Assert.Throws<Exception>(() => unzip.Extract(member));
				var found = new ZipMember { FileName = "one.txt" };
				// Extracting a found member fills its Data property in memory; nothing is written
				// to disk.
				unzip.Extract(found);
				Assert.AreEqual("1", System.Text.Encoding.UTF8.GetString(found.Data));
			}
			finally
			{
				// releaseZip is called in finally because this Unzip is not in a using block.
				unzip.releaseZip();
			}
		}

		[Test]
		public void Extract_IntoEmptyFolderName_WritesTopLevelEntryToCurrentDirectory()
		{
			var zipFile = Path.Combine(folder, "top.zip");
			using (var zip = new ZipFile())
			{
				zip.AddEntry("top.txt", "t");
				zip.Save(zipFile);
			}
			var oldDirectory = Environment.CurrentDirectory;
			// The current directory is switched to the temp folder so that an empty target folder
			// name resolves there and not in the test runner's directory.
			Environment.CurrentDirectory = folder;
			try
			{
				using (var unzip = new Unzip())
				{
					unzip.Load(zipFile);
					// The predicate selects entries by name, and the returned 1 is the count
					// extracted.
					Assert.AreEqual(1, unzip.Extract(name => name == "top.txt", ""));
				}
			}
			finally
			{
				// Restored before the assertion, so a failure cannot leave the process in the temp
				// folder that TearDown deletes.
				Environment.CurrentDirectory = oldDirectory;
			}
			Assert.AreEqual("t", File.ReadAllText(Path.Combine(folder, "top.txt")));
		}

		[Test]
		public void Load_WithEncoding_ReadsEntryNamesOfAnExistingZipInThatEncoding()
		{
			var zipFile = Path.Combine(folder, "names.zip");
			var westernEuropean = System.Text.Encoding.GetEncoding(1252);
			// Entry names are written in code page 1252 rather than UTF-8, so reading them back
			// correctly depends on Load using the same encoding.
			using (var zip = new ZipFile(westernEuropean))
			{
				zip.AddEntry("Genèse.txt", "g");
				zip.Save(zipFile);
			}
			using (var unzip = new Unzip())
			{
				unzip.Load(zipFile, westernEuropean);
				CollectionAssert.AreEqual(new[] { "Genèse.txt" }, unzip.ListAll().ConvertAll(m => m.FileName));
			}
		}

		[Test]
		public void ExtractToBaseFolder_EntryLeavingTheFolder_IsRefused()
		{
			var zipFile = Path.Combine(folder, "evil.zip");
			using (var zip = new ZipFile())
			{
				// An entry name that climbs out of the extraction folder with "..".
				zip.AddEntry("../escaped.txt", "x");
				zip.Save(zipFile);
			}
			var target = Path.Combine(folder, "out");

			Assert.Throws<Exception>(() => Unzip.ExtractToBaseFolder(zipFile, target));
			// Besides the exception, nothing was written to the parent folder.
			Assert.IsFalse(File.Exists(Path.Combine(folder, "escaped.txt")));
		}
	}
}
