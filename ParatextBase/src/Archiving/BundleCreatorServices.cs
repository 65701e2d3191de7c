using System;
using System.Collections.Generic;
using System.IO;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// Helpers for bundle creators.
	/// </summary>
	public static class BundleCreatorServices
	{
		/// <summary>
		/// Makes the manifest resource of a staged file from the checksums gathered by
		/// Archiver.GatherFileChecksums.
		/// </summary>
		/// <param name="filePath">the staged file</param>
		/// <param name="bundleFolder">the folder the bundle is staged in, handed to makeUri</param>
		/// <param name="makeUri">makes the resource's uri from the file path and bundle folder</param>
		/// <param name="fileChecksums">file path to checksum of the whole file</param>
		/// <param name="atomChecksums">atom path to checksum of each block</param>
		/// <param name="getSize">size of the file</param>
		/// <param name="resourceIndex">the resource's number in the bundle, named in errors</param>
		public static ManifestResource CreateManifestResource(string filePath, string bundleFolder,
			Func<string, string, string> makeUri, IReadOnlyDictionary<string, string> fileChecksums,
			IReadOnlyDictionary<Archiver.AtomPath, string> atomChecksums, Func<string, long> getSize,
			int resourceIndex)
		{
			// A file of one block has the same checksum for the block as for the file.
			if (!fileChecksums.TryGetValue(filePath, out var checksum) &&
				!atomChecksums.TryGetValue(Archiver.AtomPath.Create(filePath, 0), out checksum))
				throw new InvalidOperationException($"No checksum for resource {resourceIndex}: {filePath}");
			return new ManifestResource(makeUri(filePath, bundleFolder), getSize(filePath), checksum,
				MimeTypeOf(filePath));
		}

		private static string MimeTypeOf(string filePath)
		{
			switch (Path.GetExtension(filePath).ToLowerInvariant())
			{
				case ".pdf": return "application/pdf";
				case ".zip": return "application/zip";
				case ".xml": return "text/xml";
				case ".usx": return "application/vnd.ubs.usx+xml";
				case ".sfm":
				case ".usfm":
				case ".txt": return "text/plain";
				case ".jpg":
				case ".jpeg": return "image/jpeg";
				case ".png": return "image/png";
				default: return "application/octet-stream";
			}
		}
	}
}
