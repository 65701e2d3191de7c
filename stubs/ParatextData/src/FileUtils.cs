// Replacement of outside code: the file helpers of the project-data library, written from the callers in
// this repo (FileUtils.CopyFile, GetFilesInFolder, DeleteFiles, ReadFile, CalculateFileMD5, ...).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using Paratext.Data.Encodings;

namespace Paratext.Data
{
	public static class FileUtils
	{
		/// <summary>Copies a file, making the destination folder; false when it could not be copied.</summary>
		public static bool CopyFile(string source, string destination, bool overwrite = true)
		{
			try
			{
				CopyFileWithException(source, destination, overwrite);
				return true;
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				return false;
			}
		}

		public static void CopyFileWithException(string source, string destination, bool overwrite = true)
		{
			string dir = Path.GetDirectoryName(destination);
			if (!string.IsNullOrEmpty(dir))
				Directory.CreateDirectory(dir);
			File.Copy(source, destination, overwrite);
		}

		/// <summary>Copies the files of a folder that match the pattern (not its sub-folders).</summary>
		public static void CopyFiles(string sourceFolder, string destinationFolder, string pattern = "*", bool overwrite = false)
		{
			Directory.CreateDirectory(destinationFolder);
			foreach (string file in Directory.GetFiles(sourceFolder, pattern))
				File.Copy(file, Path.Combine(destinationFolder, Path.GetFileName(file)), overwrite);
		}

		/// <summary>Copies a folder with its sub-folders.</summary>
		public static void CopyFolder(string sourceFolder, string destinationFolder, bool overwrite = true)
		{
			CopyTreeWithException(sourceFolder, destinationFolder, "*", overwrite);
		}

		public static void CopyTreeWithException(string sourceFolder, string destinationFolder, string pattern = "*", bool overwrite = true)
		{
			CopyFiles(sourceFolder, destinationFolder, pattern, overwrite);
			foreach (string dir in Directory.GetDirectories(sourceFolder))
				CopyTreeWithException(dir, Path.Combine(destinationFolder, Path.GetFileName(dir)), pattern, overwrite);
		}

		/// <summary>Copies a text file, first keeping the old destination as a numbered version (name.1, name.2, ...).</summary>
		public static void CopyVersionedTextFile(string source, string destination, bool keepVersion = true)
		{
			if (keepVersion && File.Exists(destination))
			{
				int n = 1;
				while (File.Exists(destination + "." + n))
					n++;
				File.Copy(destination, destination + "." + n);
			}
			CopyFileWithException(source, destination, true);
		}

		public static void CreateFolder(string folder) => Directory.CreateDirectory(folder);

		/// <summary>Deletes a file; false when it could not be deleted (a missing file counts as deleted).</summary>
		public static bool DeleteFile(string path)
		{
			try
			{
				if (File.Exists(path))
				{
					File.SetAttributes(path, FileAttributes.Normal);
					File.Delete(path);
				}
				return true;
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				return false;
			}
		}

		/// <summary>Deletes the files of a folder that match the pattern.</summary>
		public static void DeleteFiles(string folder, string pattern = "*")
		{
			if (Directory.Exists(folder))
				foreach (string file in Directory.GetFiles(folder, pattern))
					DeleteFile(file);
		}

		public static void SHDeleteFiles(string folder, string pattern = "*") => DeleteFiles(folder, pattern);

		/// <summary>Deletes a folder with its contents; false when it could not be deleted.</summary>
		public static bool DeleteFolder(string folder)
		{
			try
			{
				if (Directory.Exists(folder))
				{
					foreach (string file in Directory.GetFiles(folder, "*", SearchOption.AllDirectories))
						File.SetAttributes(file, FileAttributes.Normal);
					Directory.Delete(folder, true);
				}
				return true;
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				return false;
			}
		}

		public static bool DeleteDirectory(string folder) => DeleteFolder(folder);

		/// <summary>Deletes a folder; any error only makes the answer false.</summary>
		public static bool DeleteDirectory_ErrorMasked(string folder) => DeleteFolder(folder);

		/// <summary>Deletes a folder with its contents, trying no other way; false when it could not be deleted.</summary>
		public static bool SHDeleteFolderNoFallback(string folder) => DeleteFolder(folder);

		public static bool FilesExistInFolder(string folder, string pattern = "*") =>
			Directory.Exists(folder) && Directory.EnumerateFiles(folder, pattern).Any();

		/// <summary>The files of a folder that match the pattern (with its sub-folders' files unless told otherwise); none when it is missing.</summary>
		public static List<FileInfo> GetFilesInFolder(string folder, string pattern = "*", bool recursive = true)
		{
			if (!Directory.Exists(folder))
				return new List<FileInfo>();
			return new DirectoryInfo(folder).GetFiles(pattern, recursive ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly).ToList();
		}

		public static IEnumerable<DirectoryInfo> GetFolders(string folder, string pattern = "*")
		{
			if (!Directory.Exists(folder))
				return Enumerable.Empty<DirectoryInfo>();
			return new DirectoryInfo(folder).GetDirectories(pattern);
		}

		public static string GetFileName(string path) => Path.GetFileName(path);

		/// <summary>The folder part of a path.</summary>
		public static string GetFolderName(string path) => Path.GetDirectoryName(path);

		public static DateTime GetModificationDate(string path) => File.GetLastWriteTime(path);

		/// <summary>Reads a text file; false (and "") when it is missing or unreadable.</summary>
		public static bool ReadFile(string path, out string text, StringEncoder encoder = null)
		{
			text = "";
			try
			{
				if (!File.Exists(path))
					return false;
				text = (encoder ?? StringEncoders.UTF8).Convert(File.ReadAllBytes(path));
				return true;
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				return false;
			}
		}

		/// <summary>Writes a text file, making its folder; false when it could not be written.</summary>
		public static bool WriteTextToFile(string text, string path, StringEncoder encoder = null)
		{
			try
			{
				string dir = Path.GetDirectoryName(path);
				if (!string.IsNullOrEmpty(dir))
					Directory.CreateDirectory(dir);
				File.WriteAllBytes(path, (encoder ?? StringEncoders.UTF8).Convert(text));
				return true;
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				return false;
			}
		}

		/// <summary>Whether two files hold the same bytes.</summary>
		public static bool CompareFiles(string a, string b)
		{
			if (!File.Exists(a) || !File.Exists(b))
				return false;
			return File.ReadAllBytes(a).SequenceEqual(File.ReadAllBytes(b));
		}

		/// <summary>The MD5 hash of a file, as lower-case hex digits.</summary>
		public static string CalculateFileMD5(string path)
		{
			using (var md5 = MD5.Create())
			using (var stream = File.OpenRead(path))
				return ConvertHashToString(md5.ComputeHash(stream));
		}

		/// <summary>The MD5 hash of each block of blockSize bytes of a stream, then (last) the MD5 hash of the whole stream.</summary>
		public static IEnumerable<byte[]> CalculateMd5PerBlockAndTotal(Stream stream, long blockSize)
		{
			using (var total = MD5.Create())
			{
				var buffer = new byte[blockSize];
				int read;
				while ((read = ReadBlock(stream, buffer)) > 0)
				{
					using (var md5 = MD5.Create())
						yield return md5.ComputeHash(buffer, 0, read);
					total.TransformBlock(buffer, 0, read, null, 0);
				}
				total.TransformFinalBlock(new byte[0], 0, 0);
				yield return total.Hash;
			}
		}

		private static int ReadBlock(Stream stream, byte[] buffer)
		{
			int filled = 0, read;
			while (filled < buffer.Length && (read = stream.Read(buffer, filled, buffer.Length - filled)) > 0)
				filled += read;
			return filled;
		}

		public static string ConvertHashToString(byte[] hash) => string.Concat(hash.Select(b => b.ToString("x2")));
	}
}
