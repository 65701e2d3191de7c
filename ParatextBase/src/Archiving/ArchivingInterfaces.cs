/*
 * Declares the contracts used by archiving. A bundle creator exposes the entry type, metadata and
 * resource files it stages, source files, book sets, manifest resources and publications. A
 * workspace manager saves, reads and archives metadata and bundle files, a detail step yields a
 * result, and a recorder takes DBL metadata for each upload.
 */
using System.Collections.Generic;
using System.Xml;
using Paratext.Base.DBLServices;
using Paratext.Data.DBLServices;
using SIL.Scripture;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// Creates the files of a bundle to be archived.
	/// </summary>
	public interface BundleCreator
	{
		/// <summary>
		/// DBLDetailsServices uses this value to choose the metadata template version and to check
		/// that a fetched non-text entry has this type.
		/// </summary>
		string EntryType { get; }
		IEnumerable<string> Prevalidate(XmlDocument metadata);
		string StageMetadataFile(XmlDocument metadata);
		string MetadataFile { get; }
		IList<string> StageManifestResourceFiles();
		IList<string> StagedManifestResourceFiles { get; }
		IList<IManifestResource> UnchangedManifestResources { get; }
		HashSet<string> RolesInLastUploadedPublications { get; }
		IList<string> SourceFiles { get; }
		BookSet BooksToIncludeInPublications { get; }
		BookSet BooksToIncludeInSource { get; }
		IList<IManifestResource> ManifestResources { get; }
		IList<IPublication> Publications { get; }
		string SourceZipName { get; }
	}

	public interface DetailStep
	{
		DetailStepResult GetResults();
	}

	public interface ProjectWorkspaceManager
	{
		void SaveMetadata(XmlDocument metadata);
		XmlDocument GetMetadata();
		IList<string> GetBundleFiles();
		void ArchiveMetadata();
		void ArchiveBundleFiles();
	}

	public interface UploadRecorder
	{
		void RecordUpload(DBLMetadata md);
	}
}
