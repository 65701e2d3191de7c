/*
 * Keeps a print bundle's metadata in a metadata.xml file inside the bundle folder. Callers can
 * save it, load it (null when the file is absent) or archive it by renaming it to
 * metadata.xml.bak.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;
using Paratext.Base.Archiving;
using SIL.Scripture;

namespace PublishingAssistant.Archiving
{
	public class PrintWorkspaceManager : ProjectWorkspaceManager
	{
		private const string METADATA_XML_FILENAME = "metadata.xml";
		private readonly string metadataPath;
		public PrintWorkspaceManager(string bundlePath)
		{
			metadataPath = Path.Combine(bundlePath, METADATA_XML_FILENAME);
		}

		public void SaveMetadata(XmlDocument metadata)
		{
			metadata.Save(metadataPath);
		}

		public XmlDocument GetMetadata()
		{
			if (!File.Exists(metadataPath))
			{
				return null;
			}

			var document = new XmlDocument();
			document.Load(metadataPath);
			return document;
		}

		public IList<string> GetBundleFiles()
		{
			throw new System.NotSupportedException();
		}

		public void ArchiveMetadata()
		{
			ArchiveFile(metadataPath);
		}

		/// <summary>
		/// Replaces any earlier .bak copy. File.Delete does not throw for a missing file, and
		/// deleting first keeps File.Move from failing on an existing destination. A missing source
		/// file is skipped silently.
		/// </summary>
		private static void ArchiveFile(string filePath)
		{
			var bakPath = filePath + ".bak";

			if (!File.Exists(filePath))
			{
				return;
			}

			File.Delete(bakPath);
			File.Move(filePath, bakPath);
		}

		public void ArchiveBundleFiles()
		{
		}
	}
}
