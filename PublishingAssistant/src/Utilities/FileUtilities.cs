using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Threading;
using Paratext.Data;
using Paratext.Data.Encodings;
using PtxUtils;


namespace PublishingAssistant.Utilities
{
	public static partial class FileUtilities
	{
		public static bool MyReadFile(string fileSpecification, out string returnText, StringEncoder fileEncoding)
		{
			returnText = "";
			if (File.Exists(fileSpecification))
			{
				if (!FileUtils.ReadFile(fileSpecification, out returnText, fileEncoding))
					return false;
				// Strips a leading byte order mark only when more text follows it; a file holding
				// just the mark keeps it.
				if (returnText.Length > 1 && returnText[0] == 0xFEFF)
					returnText = returnText.Substring(1);	// remove The Unicode byte order mark

				return true;
			}
			return false;
		}
		public static long GetFileSize(string filename)
		{
			var info = new FileInfo(filename);
			return info.Length;
		}

		public static void SafeDelete(string filePath)
		{
			if (File.Exists(filePath))
			{
				// Clearing the attributes first allows read-only files to be deleted.
				File.SetAttributes(filePath, FileAttributes.Normal);
				File.Delete(filePath);
			}
		}

		[DebuggerNonUserCode]
		public static void DeleteWithDelays(string fileName)
		{
			// Retries with a doubling wait, for example 100, 200, 400 ms; a file that stays
			// locked makes it rethrow once the wait would exceed 6400 ms.
			var delayMs = 100;
			while (true)
			{
				try
				{
					if (File.Exists(fileName))
					{
						File.Delete(fileName);
					}
					break;
				}
				catch (IOException)
				{
					if (delayMs > 6400)
						throw;
					// The file is likely in use by another program or thread. 
					// Retry after an increasing delay.
					Thread.Sleep(delayMs);
					delayMs *= 2;
				}
			}
		}

		[DebuggerNonUserCode]
		public static void DeleteFolderWithDelays(string fileName)
		{
			var delayMs = 100;
			// Same bounded doubling retry, driven by the return value instead of an exception.
			while (!FileUtils.DeleteDirectory_ErrorMasked(fileName))
			{
				if (delayMs > 6400)
					throw new IOException("Unable to delete folder " + fileName);
				// The file is likely in use by another program or thread. 
				// Retry after an increasing delay.
				Thread.Sleep(delayMs);
				delayMs *= 2;
			}
		}

		public static void ConcatFiles(string input1, string input2, string output)
		{
			using (var outStream = new FileStream(output, FileMode.Create))
			using (var inStream1 = new FileStream(input1, FileMode.Open))
			using (var inStream2 = new FileStream(input2, FileMode.Open))
			{
				int bytesRead;
				// Uses a 1 MiB buffer (16 times 64 KiB); the output is created or truncated before
				// the inputs are opened.
				byte[] buffer = new byte[16 * 0x10000];
				while ((bytesRead = inStream1.Read(buffer, 0, 16 * 0x10000)) > 0)
				{
					outStream.Write(buffer, 0, bytesRead);
				}
				while ((bytesRead = inStream2.Read(buffer, 0, 16 * 0x10000)) > 0)
				{
					outStream.Write(buffer, 0, bytesRead);
				}
			}
		}
		public static string ChooseExistingFileName(string name1, string name2)
		{
			// Returns name2 without checking that it exists.
			if (!File.Exists(name1))
				return name2;
			return name1;
		}

		public static string HashFile(string filePath)
		{
			using (var md5 = MD5.Create())
			{
				using (var stream = File.OpenRead(filePath))
				{
					return BitConverter.ToString(md5.ComputeHash(stream))
									   .Replace("-", "");
				}
			}
		}

		public static System.Collections.Generic.Dictionary<string, string> GetAllFilePathsAsDict(string rootFolderPath, string[] includePaths, string[] excludePaths)
		{
			// Exclude prefixes are tested before include prefixes, so exclusion wins; the match is
			// case-sensitive, and the root folder itself is not listed.
			var filePathsForDb = System.IO.Directory.GetDirectories(rootFolderPath, "*.*", SearchOption.AllDirectories)
				.Where(directory =>
				{
					foreach (string path in excludePaths)
						if (directory.StartsWith(path, StringComparison.InvariantCulture))
							return false;
					foreach (string path in includePaths)
						if (directory.StartsWith(path, StringComparison.InvariantCulture))
							return true;
					return false;
				});

			var output = new System.Collections.Generic.Dictionary<string, string>();
			foreach (string directory in filePathsForDb)
			{
				foreach (string path in System.IO.Directory.GetFiles(directory, "*.*", SearchOption.TopDirectoryOnly))
					output.Add(path.ToLower(), path);
			}

			return output;
		}

		/// <summary>
		/// Set the modification date of a file to the current time.
		/// </summary>
		/// <param name="filePath">Includes the file name.</param>
		public static void Touch(string filePath)
		{
			DateTime dtNow = DateTime.Now;
			var info = new FileInfo(filePath);
			info.LastWriteTime = dtNow;
		}
	}
}
