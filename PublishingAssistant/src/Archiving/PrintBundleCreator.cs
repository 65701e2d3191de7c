/*
 * Describes a print (POD) bundle to the archiving pipeline, built from a Submission and a BookSet.
 * BundleType decides which submission files go in the bundle: the backup goes under "source", and
 * the inside PDF, cover PDF and cover JPG go under "release". StageManifestResourceFiles fills the
 * two shared lists, filePathsOnDisk and manifestResourceList, with those files' paths and
 * checksummed manifest resources. ManifestResources calls it on first use if it has not run yet.
 * Publications and Prevalidate read the submission and book set directly.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Paratext.Base.Archiving;
using Paratext.Data.DBLServices;
using PublishingAssistant;
using SIL.Scripture;

namespace PublishingAssistant.Archiving
{
	/// <summary>
	/// This class creates a serialization folder for a Publishing Assistant POD entry
	/// </summary>
	public class PrintBundleCreator : BundleCreator
	{
		private readonly string printBundleDirectory;
		private readonly BookSet bookSet;
		private readonly Submission submission;
		private readonly string sourcePath;
		private List<string> filePathsOnDisk = new List<string>();
		private List<IManifestResource> manifestResourceList;
		public PrintBundleCreator(string directory, BookSet bookSet, Submission documentSpecifications)
		{
			printBundleDirectory = directory;
			this.bookSet = bookSet;
			submission = documentSpecifications;
			// Full path of the first backup content, or null when the submission has none;
			// SourceFiles and SourceZipName are built from it.
			sourcePath = submission.Contents.Where((f) => f.IsBackup).FirstOrDefault()?.FullFileName;
		}

		/// <summary>
		/// Selected book numbers are sorted numerically and then mapped to book ids, so the result
		/// is in canonical order rather than alphabetical.
		/// </summary>
		private IEnumerable<string> BooksPresent => bookSet.SelectedBookNumbers.OrderBy(bn => bn).Select(Canon.BookNumberToId).ToArray();
		public string EntryType => "print";

		/// <summary>
		/// Returns error messages; an empty result means the bundle passed. A missing folder is
		/// reported but the book check still runs.
		/// </summary>
		public IEnumerable<string> Prevalidate(System.Xml.XmlDocument metadata)
		{
			var e = new List<string>();

			// Bundle files
			if (!Directory.Exists(printBundleDirectory))
			{
				e.Add("Missing POD folder");
			}

			var metadataBookIds = new List<string>();
			// Each book code attribute is collected, so a code listed twice in the metadata makes
			// the sequences differ in length.
			var books = metadata.CreateNavigator().Select("/DBLMetadata/books/book/@code");
			foreach (System.Xml.XPath.XPathNavigator book in books)
			{
				metadataBookIds.Add(book.Value);
			}
			metadataBookIds.Sort();

			// Both sides are sorted before comparing, so only the set of codes and their counts
			// matter, not their original order.
			if (!metadataBookIds.SequenceEqual(BooksPresent.OrderBy((b) => b)))
			{
				e.Add("Metadata books do not match specified books");
			}

			return e.ToArray();
		}

		private static string BundleType(SubmissionContent content)
		{
			// The backup test comes first, so content that is both a backup and a release type is
			// filed under "source".
			if (content.IsBackup)
			{
				return "source";
			}
			else if (content.IsInsidePDF || content.IsCoverPDF || content.IsCoverJPG)
			{
				return "release";
			}
			// Null means the content is left out of the bundle; both staging and the manifest
			// filter on this.
			return null;
		}

		public IList<string> StageManifestResourceFiles()
		{
			filePathsOnDisk = submission.Contents.Where((s) => BundleType(s) != null).Select((s) => s.FullFileName).ToList();

			var checksums = Archiver.GatherFileChecksums(filePathsOnDisk);
			var fileChecksums = checksums.AtomPathsToChecksums;
			var fileDictionary = checksums.FilePathsToChecksums;
			manifestResourceList = new List<IManifestResource>();
			int commonMetadataIndex = 0;
			foreach (var content in submission.Contents.Where((s) => BundleType(s) != null))
			{
				// For example, an inside PDF with relative name "x/Inside.pdf" gets the URI
				// "release/Inside.pdf".
				string uriPath = $"{BundleType(content)}/{Path.GetFileName(content.RelativeFileName)}";
				long fileSize = content.Size;
				// The lambdas capture this iteration's uriPath and fileSize and ignore their
				// arguments. The index counts 0, 1, 2… in the same order as filePathsOnDisk.
				IManifestResource manifestResource = BundleCreatorServices.CreateManifestResource(
					content.FullFileName,
					null,
					(s1, s2) => uriPath,
					fileDictionary,
					fileChecksums,
					(s) => fileSize,
					commonMetadataIndex++);
				manifestResourceList.Add(manifestResource);
			}

			return filePathsOnDisk;
		}

		public string StageMetadataFile(System.Xml.XmlDocument metadata)
		{
			throw new NotSupportedException();
		}

		public string MetadataFile => Path.Combine(printBundleDirectory, "metadata.xml");
		public IList<string> StagedManifestResourceFiles => filePathsOnDisk;
		public IList<IManifestResource> UnchangedManifestResources => new List<IManifestResource>();
		public HashSet<string> RolesInLastUploadedPublications => new HashSet<string>();
		public IList<string> SourceFiles => new List<string>() { sourcePath };
		public IList<IManifestResource> ManifestResources
		{
			get
			{
				if (manifestResourceList == null)
				{
					StageManifestResourceFiles();
				}
				return manifestResourceList;
			}
		}

		public IList<IPublication> Publications
		{
			get
			{
				// A new single-publication list is built on every read, so changes to the
				// submission show up without restaging.
				var publication = new Publication();
				publication.Id = "p0";
				publication.Default = false;
				publication.Name = "Print bundle";
				var contentBookCodes = new List<string>();
				// Book codes come only from inside content with a canonical BookId and are sorted
				// alphabetically as strings.
				contentBookCodes.AddRange(submission.Contents.Where((pod) => pod.IsInside && Canon.IsCanonical(pod.BookId)).Select((pod) => pod.BookId).OrderBy((c) => c));
				publication.CanonicalContentBookCodes = contentBookCodes;
				var publicationContentList = new List<IPublicationContent>();
				// Any content ending in ".pdf", in any letter case, is listed under the "release/"
				// prefix that staging uses.
				foreach (var content in submission.Contents.Where((s) => s.RelativeFileName.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase)))
				{
					var pc = new PublicationContent();
					pc.Src = "release/" + Path.GetFileName(content.RelativeFileName);
					publicationContentList.Add(pc);
				}
				publication.StructureContent = publicationContentList;
				return new List<IPublication>() { publication };
			}
		}
		public string SourceZipName => Path.GetFileName(sourcePath);
		public BookSet BooksToIncludeInPublications => bookSet;
		public BookSet BooksToIncludeInSource => bookSet;
	}
}
