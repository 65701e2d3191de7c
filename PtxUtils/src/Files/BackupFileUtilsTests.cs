using System;
using System.IO;
using NUnit.Framework;
using SIL.IO;

namespace PtxUtils.Files
{
	/// <summary>
	/// Tests for <see cref="BackupFileUtils"/>
	/// </summary>
	[TestFixture]
	public class BackupFileUtilsTests
	{
		/// <summary>
		/// This runs once, before any test in this fixture. Path.GetTempFileName creates files that
		/// start with "tmp", and this clears ones left over in the temp folder. Any failure, such
		/// as a file still in use, is ignored so that setup cannot fail the fixture.
		/// </summary>
		[OneTimeSetUp]
		// Delete any temp files from previous tests
		// use a silly try..catch because temp files are getting created in the same directory for no obvious reason
		public void FixtureSetup()
		{
			try
			{
				foreach (var filePath in Directory.EnumerateFiles(Path.GetTempPath(), "tmp*.*"))
				{
					File.Delete(filePath);
				}
			}
			catch (Exception)
			{
			}
		}

		#region SafeWriteFile Tests

		[Test]
		public void SafeWriteFile_NullPath_ThrowsArgumentNullException()
		{
			// A null target path is checked before either action is used.
			Assert.Throws<ArgumentNullException>(() => BackupFileUtils.WriteFileCreatingBackup(null, null, validateWriteAction: null));
		}

		[Test]
		public void SafeWriteFile_SuccessfullWriteWithNullValidation_OldFileRenamedToBackupFileAndNewFileCreated()
		{
			// Setup
			string tempFilePath = Path.GetTempFileName();
			// The backup is expected at the target path with ".BAK" appended.
			string backupPath = tempFilePath + ".BAK";
			try
			{
				// EXERCISE
				string internalTempFileName = null;
				// The write action is given a separate temporary path. The target is replaced only
				// after this write succeeds, and that path is gone by the time the call returns.
				BackupFileUtils.WriteFileCreatingBackup(tempFilePath, newTempPath => {
						internalTempFileName = newTempPath;
						SIL.IO.RobustFile.WriteAllText(newTempPath, "hello word");
					},
					validateWriteAction: null);

				// VERIFY (in-progress artifacts are cleared up)
				Assert.IsFalse(File.Exists(internalTempFileName));

				//VERIFY (a backup file is created)
				Assert.IsTrue(File.Exists(backupPath));
				// original file is zero bytes (empty)
				var backupFileInfo = new FileInfo(backupPath);
				// GetTempFileName creates an empty file. A zero-length backup therefore shows that
				// the old content was moved into the backup.
				Assert.AreEqual(0, backupFileInfo.Length);

				// Verify original file is updated
				Assert.IsTrue(File.Exists(tempFilePath));
				// original file is greater than zero bytes
				var origFileInfo = new FileInfo(tempFilePath);
				Assert.Greater(origFileInfo.Length, 0, "Expected non empty file containing hello world");
			}
			finally
			{
				SIL.IO.RobustFile.Delete(tempFilePath);
				SIL.IO.RobustFile.Delete(tempFilePath + ".BAK");
			}
		}

		[Test]
		public void SafeWriteFile_WriteThrowsException_OriginalFileIsUnmodifiedAndBackupFileIsNotCreated()
		{
			// Setup
			string tempFilePath = Path.GetTempFileName();
			string backupPath = tempFilePath + ".BAK";
			try
			{
				// EXERCISE
				TestDelegate exerciseAction = () => BackupFileUtils.WriteFileCreatingBackup(tempFilePath,
					newTempPath => { throw new FileWriteException(newTempPath, null); },
					validateWriteAction: null);

				// The exception from the write action passes through unchanged. Neither the target
				// nor the backup is touched.
				Assert.Throws<FileWriteException>(exerciseAction);

				// VERIFY
				//VERRIFY (no backup file was created)
				Assert.False(File.Exists(backupPath));
				// Original file still exists
				Assert.IsTrue(File.Exists(tempFilePath));
				// original file is still zero bytes (empty)
				var origFileInfo = new FileInfo(tempFilePath);
				Assert.AreEqual(origFileInfo.Length, 0, "Original File should not be modified");
			}
			finally
			{
				SIL.IO.RobustFile.Delete(tempFilePath);
			}
		}

		[Test]
		public void SafeWriteFile_ValidationThrowsException_OriginalFileIsUnmodifiedAndBackupFileIsNotCreated()
		{
			// Setup
			string tempFilePath = Path.GetTempFileName();
			string backupPath = tempFilePath + ".BAK";
			try
			{
				// EXERCISE
				TestDelegate exerciseAction = () => BackupFileUtils.WriteFileCreatingBackup(tempFilePath,
					newTempPath => SIL.IO.RobustFile.WriteAllText(newTempPath, "hello word"),
					validateWriteAction: newTempPath => { throw new ApplicationException(); });

				// A failure in validation also stops the swap. This shows that validation runs on
				// the temporary file before the original is renamed.
				Assert.Throws<ApplicationException>(exerciseAction);

				// VERIFY
				// no backup file was created
				Assert.False(File.Exists(backupPath));
				// Original file still exists
				Assert.IsTrue(File.Exists(tempFilePath));
				// original file is still zero bytes (empty)
				var origFileInfo = new FileInfo(tempFilePath);
				Assert.AreEqual(origFileInfo.Length, 0, "Original File should not be modified");
			}
			finally
			{
				SIL.IO.RobustFile.Delete(tempFilePath);
			}
		}

		[Test]
		public void SafeWriteFile_InvalidWriteFileAction_ThrowsArgumentException()
		{
			// Setup
			string tempFilePath = Path.GetTempFileName();
			string backupPath = tempFilePath + ".BAK";
			try
			{
				// EXERCISE
				TestDelegate exerciseAction = () => BackupFileUtils.WriteFileCreatingBackup(tempFilePath,
					(string _) => { },
					validateWriteAction: null);

				Assert.Throws<ArgumentException>(exerciseAction);

				// VERIFY
				// no backup file was created
				Assert.False(File.Exists(backupPath));
				// Original file still exists
				Assert.IsTrue(File.Exists(tempFilePath));
				// original file is still zero bytes (empty)
				var origFileInfo = new FileInfo(tempFilePath);
				Assert.AreEqual(origFileInfo.Length, 0, "Original File should not be modified");
			}
			finally
			{
				SIL.IO.RobustFile.Delete(tempFilePath);
			}
		}

		[Test]
		public void SafeWriteFile_ReadOnlyBackup()
		{
			//Setup
			string tempFilePath = Path.GetTempFileName();
			string backupPath = tempFilePath + ".BAK";
			SIL.IO.RobustFile.WriteAllText(backupPath, "Some data");
			var origAttributes = File.GetAttributes(backupPath);
			// The read-only flag is set so that the existing backup would block a plain overwrite.
			File.SetAttributes(backupPath, origAttributes | FileAttributes.ReadOnly);

			try
			{
				// EXERCISE
				BackupFileUtils.WriteFileCreatingBackup(tempFilePath,
					newTempPath => SIL.IO.RobustFile.WriteAllText(newTempPath, "Different data"),
					validateWriteAction: null);

				//VALIDATE
				//Should have created a backup (empty file), overwriting the existing backup (that still has read-only permissions).
				Assert.IsTrue(File.Exists(backupPath));
				Assert.IsTrue(File.Exists(tempFilePath));
				var origFileInfo = new FileInfo(backupPath);
				// The read-only backup was replaced by the empty original, so the old "Some data"
				// content is gone.
				Assert.AreEqual(origFileInfo.Length, 0, "Backup file should match the original empty file");
			}
			finally
			{
				SIL.IO.RobustFile.Delete(tempFilePath);
				SIL.IO.RobustFile.Delete(backupPath);
			}
		}

		#endregion // SafeWriteFile Tests
	}
}
