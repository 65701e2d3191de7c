using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Xml.XPath;
using SIL.Scripture;
using Paratext.Base.Archiving;
using Paratext.Data.DBLServices;
using SIL.Extensions;
using Paratext.Base;

namespace PublishingAssistant.Archiving
{
	/// <summary>
	/// Implements the IBundleCreator that is used to create a print bundle.
	/// </summary>
	public class PrintBundleCreator : Paratext.Base.Archiving.BundleCreator
	{
		#region Member variables

		/// <summary>
		/// Root folder holding the print output; Prevalidate reports it missing and MetadataFile is
		/// resolved inside it.
		/// </summary>
		private readonly string printBundleDirectory;
		private readonly BookSet bookSet;
		private readonly Submission submission;
		private readonly string sourcePath;
		private List<string> filePathsOnDisk = new List<string>();
		private List<IManifestResource> manifestResourceList;

		#endregion

		#region Construction

		/// <summary>
		/// Initializes a new instance of the <see cref="PrintBundleCreator"/> class.
		/// </summary>
		/// <param name="directory">The root directory with all the content to include</param>
		/// <param name="bookSet">The list of books to include. I don't believe we can exclude projects as doing so would be
		/// confusing for the rec. We could change it though.</param>
		/// <param name="documentSpecifications">The submission whose contents make up the bundle.</param>
		public PrintBundleCreator(string directory, BookSet bookSet, Submission documentSpecifications)
		{
			printBundleDirectory = directory;
			this.bookSet = bookSet;
			this.submission = documentSpecifications;
			// Only the first backup item is used as the source; null when the submission has none,
			// which leaves SourceFiles holding a single null and SourceZipName null.
			sourcePath = documentSpecifications.Contents.FirstOrDefault(f => f.IsBackup)?.FullFileName;
		}

		/// <summary>
		/// Sorted by book number, so the order follows the canon rather than the order in which
		/// books were selected.
		/// </summary>
		private IEnumerable<string> BooksPresent =>
			bookSet.SelectedBookNumbers.OrderBy(bn => bn).Select(Canon.BookNumberToId).ToArray();

		#endregion

		#region Properties

		#region IBundleCreator implementation
		/// <summary>
		/// Gets the "print" type string that identifies this bundle as a print bundle.
		/// </summary>
		/// <value>
		/// The constant "print".
		/// </value>
		public string EntryType => "print";

		/// <summary>
		/// Prevalidates the given XML metadata structure to make sure we can create a valid print bundle.
		/// </summary>
		/// <param name="metadata">The metadata.</param>
		/// <returns>
		/// A list of validation errors
		///   or <c>null</c> if there were no errors.
		/// </returns>
		public IEnumerable<string> Prevalidate(XmlDocument metadata)
		{
			var problems = new List<string>();
			if (!Directory.Exists(printBundleDirectory)) {
				problems.Add("Missing POD folder");
			}

			var booksInMetadata = new List<string>();
			foreach (XPathNavigator node in metadata.CreateNavigator().Select("/DBLMetadata/books/book/@code"))
			{
				booksInMetadata.Add(node.Value);
			}
			booksInMetadata.Sort();

			// Both sides are sorted as strings, so only the set of codes matters, not their
			// canonical order; a book listed twice in the metadata makes the check fail.
			if (!booksInMetadata.SequenceEqual(BooksPresent.OrderBy(b => b)))
				problems.Add("Metadata books do not match specified books");

			// Always returns an array, empty when there are no problems, never null.
			return (problems.ToArray());
		}

		/// <summary>
		/// Decides the bundle folder for a content item: backups go under "source", PDFs and cover
		/// images under "release", and anything else returns null and is left out of the bundle.
		/// </summary>
		private static string BundleType(SubmissionContent content)
		{
			if (content.IsBackup)
				return "source";
			else if (content.IsInsidePDF || content.IsCoverPDF || content.IsCoverJPG)
				return "release";
			return null;
		}

		/// <summary>
		/// Stages the manifest resource files which can be accessed via StagedBundleFiles.
		/// </summary>
		/// <returns>Path to the files which will be included in the print bundle.</returns>
		public IList<string> StageManifestResourceFiles()
		{
			// Must stay in step with the filter used in the loop below so that the staged paths
			// and the manifest resources describe the same files.
			filePathsOnDisk = submission.Contents.Where(s => BundleType(s) != null).Select(s => s.FullFileName).ToList();

			var filePathToChecksumDict = Archiver.GatherFileChecksums(filePathsOnDisk, null).AtomPathsToChecksums;
			// The checksums are gathered a second time only to take the file-path dictionary from
			// the result.
			var filePathToFileDict = Archiver.GatherFileChecksums(filePathsOnDisk, null).FilePathsToChecksums;
			manifestResourceList = new List<IManifestResource>();
			// Resources are numbered in submission order, starting from zero.
			int atomIndex = 0;
			foreach (var content in submission.Contents.Where(s => BundleType(s) != null))
			{
				// The bundle path keeps only the file name, so two items with the same name in
				// different folders map to the same resource path.
				var uri = BundleType(content) + "/" + Path.GetFileName(content.RelativeFileName);
				var fileSize = content.Size;
				ManifestResource mr = BundleCreatorServices.CreateManifestResource(content.FullFileName, null, (s1, s2) => uri,
					filePathToFileDict, filePathToChecksumDict, s => fileSize, atomIndex);
				manifestResourceList.Add(mr);
				// The checked block makes an overflowing counter throw rather than wrap to a
				// negative index.
				checked { atomIndex++; }
			}

			return (filePathsOnDisk);
		}

		/// <summary>
		/// Not needed - we don't create a metadata file - we go with the one server generated
		/// </summary>
		/// <param name="metadata">The metadata.</param>
		public string StageMetadataFile(XmlDocument metadata)
		{
			// The metadata file generated by the server is used instead.
			throw new NotSupportedException();
		}

		/// <summary>
		/// Gets the full path of the metadata file.
		/// </summary>
		/// <value>The metadata file.</value>
		public string MetadataFile
		{
			get
			{
				return Path.Combine(printBundleDirectory, "metadata.xml");
			}
		}


		/// <summary>
		/// Gets the manifest resource files which have been staged.
		/// </summary>
		/// <value>The staged bundle files.</value>
		public IList<string> StagedManifestResourceFiles => filePathsOnDisk;

		/// <summary>
		/// Gets the list of manifest resources that are unchanged from the previous or existing archive.
		/// </summary>
		/// <value>The unchanged manifest resources.</value>
		public IList<IManifestResource> UnchangedManifestResources => new List<IManifestResource>();
		/// <summary>
		/// Gets the roles in last uploaded publications
		/// </summary>
		/// <value>The all roles in last uploaded publications</value>
		public HashSet<string> RolesInLastUploadedPublications => new HashSet<string>();
		/// <summary>
		/// Gets the list of files that can be used to create an updated archive.
		/// </summary>
		/// <value>The source files.</value>
		public IList<string> SourceFiles => new List<string>() { sourcePath };
		/// <summary>
		/// Gets the manifest resources as defined in the archive.
		/// </summary>
		/// <value>A list of manifest resources.</value>
		public IList<IManifestResource> ManifestResources
		{
			get
			{
				// Staged on first access, so reading ManifestResources before
				// StageManifestResourceFiles still yields a populated list.
				if (manifestResourceList == null)
					StageManifestResourceFiles();
				return manifestResourceList;
			}
		}
		/// <summary>
		/// Gets the publications for the bundle
		/// </summary>
		/// <value>
		/// A list of publications.
		/// </value>
		public IList<IPublication> Publications
		{
			get
			{
				var publication = new Publication();
				publication.Id = "p0";

				publication.Default = false;
				publication.Name = "Print bundle";

				var content = new List<string>();
				// Only canonical interior books are listed; a book with more than one interior
				// item appears once for each of them.
				content.AddRange(submission.Contents.Where(pod => pod.IsInside && Canon.IsCanonical(pod.BookId))
					.Select(pod => pod.BookId).OrderBy(c => c));
				publication.CanonicalContentBookCodes = content;

				var publicationContents = new List<IPublicationContent>();
				// Every PDF is listed under "release", matching the path built for it in
				// StageManifestResourceFiles.
				foreach (var pod in submission.Contents.Where(s => s.RelativeFileName.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase)))
				{
					PublicationContent pub = new PublicationContent();
					pub.Src = "release/" + Path.GetFileName(pod.RelativeFileName);
					publicationContents.Add(pub);
				}
				publication.StructureContent = publicationContents;

				return new List<IPublication>() { publication };
			}
		}
		/// <summary>
		/// Gets the name of the source zip file.
		/// </summary>
		/// <value>The name of the source file zip.</value>
		public string SourceZipName => Path.GetFileName(sourcePath);
		/// <summary>
		/// Gets the books to include in publications.
		/// </summary>
		/// <value>The books to include in publications.</value>
		public BookSet BooksToIncludeInPublications => bookSet;

		/// <summary>
		/// Gets the books to include in source zip.
		/// </summary>
		/// <value>The books to include in source zip.</value>
		public BookSet BooksToIncludeInSource => bookSet;

		#endregion

		#endregion
	}
}
