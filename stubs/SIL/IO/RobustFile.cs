// Replacement of outside code (the general IO library's RobustFile), written from its callers in this repo.
using System;
using System.IO;
using System.Threading;

namespace SIL.IO
{
	/// <summary>
	/// File operations that try again for a short while when the file is held by another process (a virus
	/// scanner, a backup or sync program), instead of failing at the first sharing violation.
	/// </summary>
	public static class RobustFile
	{
		private const int Attempts = 10;
		private const int PauseMilliseconds = 100;

		public static void Delete(string path) => Retry(() => File.Delete(path));

		public static void Move(string sourceFileName, string destFileName) => Retry(() => File.Move(sourceFileName, destFileName));

		public static byte[] ReadAllBytes(string path)
		{
			byte[] bytes = null;
			Retry(() => bytes = File.ReadAllBytes(path));
			return bytes;
		}

		/// <summary>Runs the action, trying again after an IO or access error; the last failure is thrown.</summary>
		private static void Retry(Action action)
		{
			for (int attempt = 1; ; attempt++)
			{
				try
				{
					action();
					return;
				}
				catch (Exception e) when ((e is IOException || e is UnauthorizedAccessException) &&
					!(e is FileNotFoundException || e is DirectoryNotFoundException) && attempt < Attempts)
				{
					Thread.Sleep(PauseMilliseconds);
				}
			}
		}
	}
}
