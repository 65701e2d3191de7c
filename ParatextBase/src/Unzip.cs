using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Ionic.Zip;   // DotNetZip

namespace Paratext.Base
{
	/// <summary>
	/// UnZipper using DotNetZip.NET library
	/// </summary>
	public class Unzip : ZipBase
	{
		readonly string problemExtractingMsg = NetLoc.Localizer.Str("Problem extracting from zip file");

		/// <summary>
		/// List all the members in the zip
		/// </summary>
		/// <returns>List of ZipMember info. Data is null for each.</returns>
		public List<ZipMember> ListAll()
		{
			List<ZipMember> zipMembers = new List<ZipMember>();
			// list all the members in the zip
			try
			{
				foreach (ZipEntry entry in zip.Entries)
				{
					ZipMember zipMember = new ZipMember()
					{
						FileName = entry.FileName,
						ModificationDateTime = entry.LastModified,
						CRC = (uint)entry.Crc
					};
					zipMembers.Add(zipMember);
				}
			}
			catch (Exception e)
			{
				throw new Exception(problemExtractingMsg + " " + zip.Name + ".\n" + e.Message);
			}
			return zipMembers;
		}

        /// <summary>
        /// Extracts all the given members
        /// </summary>
        /// <param name="members"></param>
        /// <returns>List of zip members with Data added</returns>
        public List<ZipMember> Extract(List<ZipMember> members)
		{
			// Clearing Data first means a member left null afterwards was not found in this
			// archive, and any earlier contents cannot hide that.
			members.ForEach(m => m.Data = null);
			using (var f = zip.GetEnumerator())
            {
				while (f.MoveNext())
				{
					ZipEntry entry = (ZipEntry)f.Current;
					if (entry.UsesEncryption)
					{
						// Encrypted entries need a password set before they can be read.
						entry.Password = "ZIP_PASSWORD_PLACEHOLDER"; // meaningless password needed to satisfy dotnetzip
					}
					// Matching is by exact, case-sensitive name. If two members share a name, only
					// the first receives data and the other stays null, which makes the check
					// below throw.
					var zipMember = members.FirstOrDefault(m => m.FileName == entry.FileName);
					if (zipMember != null)
					{
						// extract member into byte array
						var data = new byte[entry.UncompressedSize];
						using (var strm = entry.OpenReader())
						{
							int offset = 0;
							int read;
							while (offset < data.Length && (read = strm.Read(data, offset, data.Length - offset)) > 0)
								offset += read;
						}
						zipMember.Data = data;
						// This is a hack since DotNetZip only allows access to this property after extraction.
						zipLibComment = entry.Comment;
					}
				}
            }
			// Every requested member must have been found, otherwise the whole call fails, even
			// though the found members already hold their data.
			foreach (var m2 in members)
			{
				if (m2.Data == null)
				{
					throw new Exception(problemExtractingMsg + " " + zip.Name + ".\n" + m2.FileName);
				}
			}
			return members;
		}

		/// <summary>
		/// Return a read/only stream for a zip entry.
		/// </summary>
		/// <param name="fileName"></param>
		/// <returns></returns>
		public Stream GetStream(string fileName)
		{
			foreach (var zipEntry in zip)
			{
				if (zipEntry.UsesEncryption)
				{
					// The password is set on each entry before the name test, including entries
					// that are not returned.
					zipEntry.Password = "ZIP_PASSWORD_PLACEHOLDER"; // meaningless password needed to satisfy dotnetzip
				}
				if (zipEntry.FileName == fileName)
				{
					return zipEntry.OpenReader();
				}
			}
			// Returns null when no entry has that name. The caller owns the returned stream and
			// must dispose it.
			return null;
		}

		public delegate bool StringFilter(string x);

		/// <summary>
		/// Extract all files that match a filter function into a folder
		/// </summary>
		/// <param name="filter">function that is true when a file should be extracted</param>
		/// <param name="destFolder">the folder to extract the files into</param>
		public int Extract(StringFilter filter, string destFolder)
		{
			List<ZipMember> members = new List<ZipMember>();
			List<ZipMember> extractedMembers;
			foreach (var member in ListAll())
			{
				if (filter(member.FileName))
				{
					members.Add(member);
				}
			}
			extractedMembers = Extract(members);
			foreach (var extractedMember in extractedMembers)
			{
				WriteMemberToFolder(extractedMember, destFolder);
			}
			// Returns how many entries matched the filter. Zero matches extracts and writes
			// nothing.
			return extractedMembers.Count;
		}

		public List<ZipMember> ExtractList(StringFilter filter, string destFolder)
		{
			List<ZipMember> members = new List<ZipMember>();
			List<ZipMember> returnMembers;
			foreach (var member in ListAll())
			{
				if (filter(member.FileName))
				{
					members.Add(member);
				}
			}
			returnMembers = Extract(members);
			foreach (var extractedMember in returnMembers)
			{
				WriteMemberToFolder(extractedMember, destFolder);
			}

			return returnMembers;
		}

		/// <summary>
		/// Write a zip member to the file indicated by fileName, directories are created as necessary
		/// </summary>
		/// <param name="zipMember"></param>
		/// <param name="fileName"></param>
		public static void WriteMember(ZipMember zipMember, string fileName)
		{
			string dirName = Path.GetDirectoryName(fileName);
			if (!string.IsNullOrEmpty(dirName) && !Directory.Exists(dirName))
				Directory.CreateDirectory(dirName);
			// FileMode.Create replaces any existing file with the member's data.
			using (var fileStrm = new FileStream(fileName, FileMode.Create))
			{
				fileStrm.Write(zipMember.Data, 0, zipMember.Data.Length);
			}
		}

		/// <summary>
		/// Check if a zip member with the same name and content is in a file
		/// </summary>
		/// <param name="zipMember"></param>
		/// <param name="fileName"></param>
		/// <returns>true if filename matches zipMember in content</returns>
		public static bool CompareMember(ZipMember zipMember, string fileName)
		{
			string dirName = Path.GetDirectoryName(fileName);
			// A missing folder or file counts as a mismatch rather than an error.
			if (!Directory.Exists(dirName))
				return false;
			if (!File.Exists(fileName))
				return false;
			byte[] existfile = File.ReadAllBytes(fileName);
			return existfile.SequenceEqual(zipMember.Data);
		}

		/// <summary>
		/// Write a zip member to the filesystem at the location indicated by destFolder and the path/filename embedded in the ZipMember directories are created as necessary
		/// </summary>
		/// <param name="zipMember"></param>
		/// <param name="destFolder"></param>
		public static void WriteMemberToFolder(ZipMember zipMember, string destFolder)
		{
			string name = CombineWithinFolder(destFolder, zipMember.FileName);
			WriteMember(zipMember, name);
		}

		/// <summary>
		/// Combine a folder with a zip entry name, requiring the result to lie inside the folder
		/// </summary>
		private static string CombineWithinFolder(string folder, string entryName)
		{
			string combined = Path.Combine(folder, entryName);
			// An empty folder stands for the current directory. Both paths are made absolute so
			// ".." segments are resolved before the test.
			string basePath = Path.GetFullPath(string.IsNullOrEmpty(folder) ? "." : folder);
			string fullPath = Path.GetFullPath(Path.Combine(basePath, entryName));
			// The trailing separator stops a sibling such as "out2" from passing as inside "out".
			string prefix = basePath.EndsWith(Path.DirectorySeparatorChar.ToString())
				? basePath
				: basePath + Path.DirectorySeparatorChar;
			// The comparison ignores case. Names that resolve outside the folder throw instead of
			// being written.
			if (!fullPath.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
				throw new Exception(NetLoc.Localizer.Str("Problem extracting from zip file") + " " + entryName);
			// The check uses the resolved path, but the unresolved combination is returned.
			return combined;
		}

		/// <summary>
		/// Extract given member using .NET Zip Library
		/// </summary>
		/// <param name="zipMember">zip member to extract</param>
		public void Extract(ZipMember zipMember)
		{
			List<ZipMember> members = new List<ZipMember>();
			members.Add(zipMember);
			Extract(members);
			if (zipMember.Data == null)
			{
				throw new Exception(problemExtractingMsg + " " + zip.Name + ".\n" + zipMember.FileName);
			}
		}
		string zipLibComment = "";

		/// <summary>
		/// Return the comment from DotNetZip library for the last member extracted
		/// </summary>
		public string ZipLibComment
		{
			get { return zipLibComment; }
		}

		/// <summary>
		/// Extracts a zip file to the indicated base folder
		/// </summary>
		public static void ExtractToBaseFolder(string zipFile, string baseFolder)
		{
			using (var zip = ZipFile.Read(zipFile))
				    ExtractToBaseFolder(zip, baseFolder);
		}

		/// <summary>
		/// Extracts a zip file to the indicated base folder
		/// </summary>
		public static void ExtractToBaseFolder(System.Collections.Generic.IEnumerable<ZipEntry> zipFile, string baseFolder)
		{
			foreach (var entry in zipFile)
			{
				// Skipping directory entries avoids extracting them; folders are created below
				// from each file's own path.
				if (!entry.IsDirectory) // dotnetzip always lists a directory item for each directory containing a file
				{
					// Each entry's name is checked against the base folder before anything is
					// written.
					var fullName = CombineWithinFolder(baseFolder, entry.FileName);
					var directoryName = Path.GetDirectoryName(fullName);
					if(!string.IsNullOrEmpty(directoryName) && !Directory.Exists(directoryName))
						Directory.CreateDirectory(directoryName);
					// The library builds the target from baseFolder and the entry name itself,
					// overwriting existing files.
					entry.Extract(baseFolder, ExtractExistingFileAction.OverwriteSilently);
				}
			}
		}
	}
}
