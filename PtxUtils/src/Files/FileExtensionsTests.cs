/*
 * Checks ReadAllBytesShared, a string extension that reads a file's bytes from its path. It must
 * return the content of an ordinary file and of a file that a LogTraceListener holds open, yet
 * still raise IOException when another handle opened the file with FileShare.None. Cleanup ignores
 * delete errors.
 */
using System.IO;
using NUnit.Framework;

namespace PtxUtils.Files
{
	[TestFixture]
	public class FileExtensionsTests
	{
		[Test]
		public void ReadAllBytesShared_NotShared_DoesNotThrowSharingException()
		{
			var tempfile = Path.GetTempFileName();
			try
			{
				var someBytes = new byte[] { 1, 2, 3, 4, 5 };
				File.WriteAllBytes(tempfile, someBytes);
				// exercise and verify
				Assert.AreEqual(someBytes, tempfile.ReadAllBytesShared());
			}
			finally
			{
				ErrorUtils.IgnoreErrors("file might not exist", () => File.Delete(tempfile));
			}
		}

		[Test]
		public void ReadAllBytesShared_ReadingLogfile_DoesNotThrowSharingException()
		{
			var tempfile = Path.GetTempFileName();
			try
			{
				using (new LogTraceListener(tempfile, 2000))
				{
					Assert.NotNull(tempfile.ReadAllBytesShared());
				}
			}
			finally
			{
				ErrorUtils.IgnoreErrors("file might not exist", () => File.Delete(tempfile));
			}
		}

		[Test]
		public void ReadAllBytesShared_FileIsOpenExclusive_ThrowsException()
		{
			var tempfile = Path.GetTempFileName();
			try
			{
				// FileShare.None denies any other open, so the read has to fail while this handle
				// is alive.
				using (File.Open(tempfile, FileMode.Append, FileAccess.Write, FileShare.None))
				{
					Assert.Throws(typeof(IOException),
						() => tempfile.ReadAllBytesShared());
				}
			}
			finally
			{
				ErrorUtils.IgnoreErrors("file might not exist", () => File.Delete(tempfile));
			}
		}
	}
}
