/*
 * Exercises the SearchFiles extension on DirectoryInfo, which takes a search pattern and a depth.
 * The tests cover a negative depth, which must throw, and depth zero, which searches only the
 * given folder. They also cover larger depths reaching into subfolders, files nested past the
 * depth limit being left out, and a root folder that may hold subfolders the user cannot read.
 * Each test writes its own files with RobustFile, mostly under a new GUID-named subfolder, and
 * deletes them in finally blocks.
 */
using System;
using System.IO;
using System.Linq;
using NUnit.Framework;
using SIL.IO;

namespace PtxUtils.Files
{
	[TestFixture]
	public class DirectoryInfoExtensionsTests
	{
		[Test]
		public void SearchFiles_InvalidDepth_ThrowsArgumentOutOfRangeException()
		{
			// create an argument that will task ourselves to recall the definition of a valid depth search depth argument
			var dir = new DirectoryInfo(Path.GetTempPath());
			// -23 is just some negative depth; the other tests accept depth 0, so values below
			// zero are the out-of-range case.
			Assert.Throws<ArgumentOutOfRangeException>(() => dir.SearchFiles("*.sillFileExtension", -23));
		}

		[Test]
		public void SearchFiles_ZeroDepthAndFilesDoNotExist_ReturnsEmptyArray()
		{
			// create a random extension unlikely to exist in the user's temp directory
			var fileInfoAry = new DirectoryInfo(Path.GetTempPath()).SearchFiles("*.sillyFileExtension", 0);
			Assert.NotNull(fileInfoAry);
			Assert.AreEqual(0, fileInfoAry.Count());
		}

		[Test]
		public void SearchFiles_NonZeroDepthAndFilesDoNotExist_ReturnsEmpryArray()
		{
			var tmpDir = new DirectoryInfo(Path.GetTempPath());
			try
			{
				// A new GUID folder is empty, so zero matches shows that stray files in the shared
				// temp folder are not counted. Reassigning tmpDir makes the finally block delete
				// this subfolder.
				tmpDir = tmpDir.CreateSubdirectory(Guid.NewGuid().ToString());
				var fileInfoAry = tmpDir.SearchFiles("*.sillyFileExtension", 2);
				Assert.NotNull(fileInfoAry);
				Assert.AreEqual(0, fileInfoAry.Count());
			}
			finally
			{
				tmpDir.Delete();
			}
		}

		[Test]
		public void SearchFiles_ZeroDepthAndFilesExist_ReturnsExpectedNumberOfFiles()
		{
			// Setup
			var testDir = Path.GetTempPath();
			var file1Loc = Path.Combine(testDir, "myfile1.abcdext");
			var file2Loc = Path.Combine(testDir, "myfile2.abcdext");
			var dirInfo = new DirectoryInfo(testDir);
			try
			{
				RobustFile.WriteAllText(file1Loc, "sometext");
				RobustFile.WriteAllText(file2Loc, "sometext");

				// Exercise
				var fileInfoAry = dirInfo.SearchFiles("*.abcdext", 0);

				// Verify
				Assert.NotNull(fileInfoAry);
				// Both files are written straight into the shared temp folder, so the count of 2
				// assumes no other *.abcdext file is already there.
				Assert.AreEqual(2, fileInfoAry.Count());
			}
			finally
			{
				RobustFile.Delete(file1Loc);
				RobustFile.Delete(file2Loc);
			}
		}

		[Test]
		public void SearchFiles_NonZeroDepthAndfilesExist_ReturnsExpectedNumberOfFiles()
		{
			// Setup
			var testDir = new DirectoryInfo(Path.GetTempPath()).CreateSubdirectory(Guid.NewGuid().ToString());
			var testDirPath = testDir.FullName;
            
			var file1Loc = Path.Combine(testDirPath, "myfile1.abcdext");
			var file2Loc = Path.Combine(testDirPath, "myfile2.abcdext");

			var guid = Guid.NewGuid();
			var subDirectory = testDir.CreateSubdirectory(guid.ToString());
			var file3Loc = Path.Combine(subDirectory.FullName, "myfile3.abcdext");

			try
			{
				RobustFile.WriteAllText(file1Loc, "sometext");
				RobustFile.WriteAllText(file2Loc, "sometext");
				RobustFile.WriteAllText(file3Loc, "sometext");


				// Exercise
				var fileInfoAry = testDir.SearchFiles("*.abcdext", 5);

				// Verify
				Assert.NotNull(fileInfoAry);
				// Two files in testDir plus one in its direct subfolder give 3, since depth 5
				// reaches at least one level down.
				Assert.AreEqual(3, fileInfoAry.Count());
			}
			finally
			{
				RobustFile.Delete(file1Loc);
				RobustFile.Delete(file2Loc);
				RobustFile.Delete(file3Loc);
				subDirectory.Delete();
				testDir.Delete();
			}
		}

		[Test]
		public void SearchFiles_NonZeroDepthWithFilesBelowDepthCutOff_ReturnsZeroFileMatches()
		{
			//Setup
			var testDir = new DirectoryInfo(Path.GetTempPath()).CreateSubdirectory(Guid.NewGuid().ToString());

			var guid = Guid.NewGuid();
			var subDirectory = testDir.CreateSubdirectory(guid.ToString());
			// The GUID folder plus five nested "a" folders put the file six folder levels below
			// testDir, deeper than the depth of 4 used below.
			for (int i = 0; i < 5; i++)
				subDirectory = subDirectory.CreateSubdirectory("a");
			var file3Loc = Path.Combine(subDirectory.FullName, "myfile3.abcdext");
			try
			{
				RobustFile.WriteAllText(file3Loc, "sometext");

				var fileInfoAry = testDir.SearchFiles("*.abcdext", 4);
				Assert.NotNull(fileInfoAry);
				Assert.AreEqual(0, fileInfoAry.Count());
			}
			finally
			{
				RobustFile.Delete(file3Loc);
				testDir.Delete(true);
			}
		}

		[Test]
		public void SearchFiles_OnAFolderWithoutPermissions_DoesNotThrowException()
		{
			// A depth of 1 from the filesystem root reaches folders the user may not be allowed to
			// list; the test only requires no exception and zero matches.
			var fileInfoAry = new DirectoryInfo (Platform.IsWindows ? @"c:\" : "/").SearchFiles("*.doesntmatter", 1);
			Assert.NotNull(fileInfoAry);
			Assert.AreEqual(0, fileInfoAry.Count());
		}

	}
}
