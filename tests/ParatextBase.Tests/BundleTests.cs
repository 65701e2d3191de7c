/*
 * Builds Digital Bible Library print-bundle metadata from real temporary files and checks that its
 * manifest agrees with their checksums. Each test gets a fresh temp folder from SetUp, which
 * TearDown deletes with everything in it. FileBundleCreator stands in for the program's bundle
 * creator. Its manifest resources and its single publication are both built from the same file
 * list, so their URIs line up. GetResultsMetadata turns the creator, a user and optional format
 * data into an XmlDocument. Archiver then recomputes checksums from disk and compares them with
 * that document.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using Newtonsoft.Json.Linq;
using NUnit.Framework;
using Paratext.Base.Archiving;
using Paratext.Base.DBLServices;
using SIL.Scripture;

namespace ParatextBase.Tests
{
	[TestFixture]
	public class BundleTests
	{
		private string folder;

		[SetUp]
		public void SetUp()
		{
			// A GUID in "N" form (32 hex digits, no dashes) keeps parallel or repeated runs from
			// sharing a folder.
			folder = Path.Combine(Path.GetTempPath(), "PBBundle" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
		}

		[TearDown]
		public void TearDown()
		{
			// Recursive delete, since tests leave PDFs and binary files behind.
			Directory.Delete(folder, true);
		}

		/// <summary>
		/// A print bundle of the given files, staged as the program's bundle creator does.
		/// </summary>
		private class FileBundleCreator : BundleCreator
		{
			/// <summary>
			/// The same list is returned as both the staged and the to-stage manifest files, so
			/// staging is a no-op here.
			/// </summary>
			private readonly List<string> files;

			public FileBundleCreator(List<string> files, BookSet books)
			{
				this.files = files;
				BooksToIncludeInPublications = books;
				BooksToIncludeInSource = books;
				// Checksums are gathered once and handed to every resource, so each resource's
				// checksum comes from the same read of the files.
				var fileChecksums = Archiver.GatherFileChecksums(files);
				// Each file becomes a resource whose URI is "release/" plus its file name (for
				// example "release/GEN_cover.pdf"), sized from FileInfo.Length, with its list
				// index as the last argument.
				ManifestResources = files.Select((f, i) => (IManifestResource)BundleCreatorServices.CreateManifestResource(
					f, null, (path, unused) => "release/" + Path.GetFileName(path), fileChecksums.FilePathsToChecksums,
					fileChecksums.AtomPathsToChecksums, path => new FileInfo(path).Length, i)).ToList();
				// One publication named p0 lists the same "release/" URIs as structure content, so
				// the publication only points at resources present in the manifest.
				Publications = new List<IPublication>
				{
					new Publication
					{
						Id = "p0", Name = "Print bundle", CanonicalContentBookCodes = books.SelectedBookIds.ToList(),
						StructureContent = files.Select(f => (IPublicationContent)new PublicationContent { Src = "release/" + Path.GetFileName(f) }).ToList()
					}
				};
			}

			public string EntryType => DBLMetadata.typeMediumPrint;
			public IEnumerable<string> Prevalidate(XmlDocument metadata) => Enumerable.Empty<string>();
			public string StageMetadataFile(XmlDocument metadata) => throw new NotSupportedException();
			public string MetadataFile => null;
			public IList<string> StageManifestResourceFiles() => files;
			public IList<string> StagedManifestResourceFiles => files;
			public IList<IManifestResource> UnchangedManifestResources => new List<IManifestResource>();
			public HashSet<string> RolesInLastUploadedPublications => new HashSet<string>();
			public IList<string> SourceFiles => new List<string>();
			public BookSet BooksToIncludeInPublications { get; }
			public BookSet BooksToIncludeInSource { get; }
			public IList<IManifestResource> ManifestResources { get; }
			public IList<IPublication> Publications { get; }
			public string SourceZipName => "source.zip";
		}

		private List<string> MakeFiles()
		{
			// Two small text files posing as PDFs; their content only matters for checksums, and
			// the third test relies on changing one.
			var inside = Path.Combine(folder, "GEN_inside.pdf");
			var cover = Path.Combine(folder, "GEN_cover.pdf");
			File.WriteAllText(inside, "inside pages");
			File.WriteAllText(cover, "cover");
			return new List<string> { inside, cover };
		}

		[Test]
		public void GetResultsMetadata_ForANewEntry_ListsTheBundleFilesAndFormatData()
		{
			var files = MakeFiles();
			var creator = new FileBundleCreator(files, new BookSet(new[] { "GEN" }));
			var format = JsonServices.CreateWithMergeReplacements(
				DBLMetadataJsonModelServices.CreateFormatPageWidth("148mm"),
				DBLMetadataJsonModelServices.CreateFormatFonts(new[] { DBLMetadataJsonModelServices.CreateFormatFont("Charis", "regular") }));
			var user = new DBLUser { Username = "archivist@example.org" };

			var metadata = new DBLDetailsServices().GetResultsMetadata(null, null, null, user, creator,
				creator.BooksToIncludeInSource, format);

			var dbl = DBLMetadata.Create(metadata);
			// A newly created entry gets a 16-character id, since no existing metadata was passed
			// in.
			Assert.AreEqual(16, dbl.Id.Length);
			Assert.AreEqual(DBLMetadata.typeMediumPrint, dbl.TypeMedium);
			Assert.AreEqual(DBLMetadata.versionBestCompatibility, dbl.Version);
			CollectionAssert.AreEquivalent(new[] { "release/GEN_inside.pdf", "release/GEN_cover.pdf" },
				dbl.ManifestResources.Select(r => r.Uri));
			Assert.AreEqual("148mm", metadata.SelectSingleNode("/DBLMetadata/format/width").InnerText);
			Assert.AreEqual("Charis", metadata.SelectSingleNode("/DBLMetadata/format/fonts/font[1]").InnerText);
			Assert.AreEqual("archivist@example.org", metadata.SelectSingleNode("/DBLMetadata/archiveStatus/archivistName").InnerText);
			CollectionAssert.AreEqual(new[] { "GEN" }, dbl.Publications.Single().CanonicalContentBookCodes);
			// The manifest made for the bundle matches the staged files, as the upload checks.
			Archiver.CheckManifestFoundInFiles(dbl, Archiver.GatherFileChecksums(files).ChecksumsToFilePaths);
		}

		[Test]
		public void GetResultsMetadata_WorkspaceMetadataOfTheCurrentVersion_IsReusedUnchanged()
		{
			var creator = new FileBundleCreator(MakeFiles(), new BookSet(new[] { "GEN" }));
			var user = new DBLUser { Username = "archivist@example.org" };
			var first = new DBLDetailsServices().GetResultsMetadata(null, null, null, user, creator, creator.BooksToIncludeInSource);

			// Passing the first result as the third argument makes the service return that very
			// document object instead of building a new one, as long as it is of the current
			// metadata version.
			var second = new DBLDetailsServices().GetResultsMetadata(null, null, first, user, creator, creator.BooksToIncludeInSource);

			Assert.AreSame(first, second);
		}

		[Test]
		public void CheckManifestFoundInFiles_FileChangedSinceTheManifest_Throws()
		{
			var files = MakeFiles();
			var creator = new FileBundleCreator(files, new BookSet(new[] { "GEN" }));
			var metadata = new DBLDetailsServices().GetResultsMetadata(null, null, null,
				new DBLUser { Username = "a@example.org" }, creator, creator.BooksToIncludeInSource);
			// Rewriting the cover after the metadata was made changes its checksum, so the
			// recomputed checksums no longer match the manifest.
			File.WriteAllText(files[1], "another cover");

			Assert.Throws<Exception>(() => Archiver.CheckManifestFoundInFiles(DBLMetadata.Create(metadata),
				Archiver.GatherFileChecksums(files).ChecksumsToFilePaths));
		}

		[Test]
		public void GatherFileChecksums_LargeFile_HasAChecksumPerAtomBlock()
		{
			var big = Path.Combine(folder, "big.bin");
			// A zero-filled file 10 bytes over one atom block: the first atom is a full block and
			// the second holds the remaining 10 bytes.
			File.WriteAllBytes(big, new byte[Archiver.atomBlockSize + 10]);

			var checksums = Archiver.GatherFileChecksums(new List<string> { big });

			// Two atom entries for one file: the checksum keyed by (big, 0) covers only the first
			// block, so it differs from the whole-file checksum.
			Assert.AreEqual(2, checksums.AtomPathsToChecksums.Count);
			Assert.AreNotEqual(checksums.AtomPathsToChecksums[Archiver.AtomPath.Create(big, 0)],
				checksums.FilePathsToChecksums[big]);
		}
	}
}
