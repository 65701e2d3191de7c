/*
 * Builds the DBL metadata XML for an archive. GetResultsMetadata first downloads and checks the
 * existing text entry if an id is given. It then returns the workspace metadata unchanged if that
 * is already in the current template version for the entry type. Otherwise it chooses a source
 * document, merges JSON pieces from the bundle creator and the caller, and turns the source XML
 * into a JSON model. A new model is built from these and converted back to XML. GetDBLMetadata
 * runs each download under a progress task and turns every failure into an
 * InvalidOperationException with a localized message.
 */
using System;
using System.Net;
using System.Xml;
using System.Xml.Linq;
using NetLoc;
using Newtonsoft.Json.Linq;
using Paratext.Base.Archiving;
using Paratext.Data;
using Paratext.Base.DBLServices;
using Paratext.Data.DBLServices;
using Paratext.Data.Users;
using PtxUtils.Progress;
using SIL.Scripture;
using SmartFormat;

namespace Paratext.Base.Archiving
{
	public class DBLDetailsServices
	{
		/// <summary>
		/// Set to the document GetResultsMetadata returns, on both the early-return path and the
		/// full build path.
		/// </summary>
		XmlDocument metadata;

		public XmlDocument GetResultsMetadata(HexId dblTextId, HexId dblExistingNonTextEntryId,
			XmlDocument workspaceMetadata, DBLUser user, BundleCreator bundleCreator, BookSet booksInSource,
			JObject dataToMerge = null)
		{
			//Make download requests first and separately

			//Existing text entry
			XmlDocument textMetadata = null;
			DBLMetadata existingTextMetadata = null;
			if (dblTextId != null)
			{
				// The text entry is downloaded before the version check below. A failed download,
				// or a text id that points to a non-text entry, throws even when the workspace
				// metadata is already current.
				textMetadata = GetDBLMetadata(user, dblTextId, "latest", Archiver.EntriesApiSelection.OwnedEntries);

				if (textMetadata != null)
				{
					existingTextMetadata = DBLMetadata.Create(textMetadata);
					// When Create returns null the type check is skipped, and no source
					// relationship is added later.
					if (existingTextMetadata != null && existingTextMetadata.TypeMedium != "text")
					{
						throw new InvalidOperationException(Localizer.Str
							("Not a text entry"));
					}
				}
			}

			// Archive setup
			var metadataVersion = DBLMetadataJsonModelToXmlServices.DBLMetadataTemplateVersion(bundleCreator.EntryType);
			// Workspace metadata whose version already matches the template is reused as it is,
			// with no further download or rebuild.
			if (workspaceMetadata != null &&
				DBLMetadata.Create(workspaceMetadata).Version == metadataVersion)
			{
				metadata = workspaceMetadata;
				return workspaceMetadata;
			}
			// The non-text entry download happens here, only after the early return has been ruled
			// out.
			var sourceMetadata = GetSourceMetadata(dblExistingNonTextEntryId, workspaceMetadata, user,
				bundleCreator.EntryType, textMetadata, "latest");

			//continue with building json model
			var dblRootAttributes = dblExistingNonTextEntryId == null
				? DBLMetadataJsonModelServices.CreateDBLRootAttributes(CreateRandomDBLGuid())
				: null;
			var extensionData=DBLMetadataJsonModelServices.CreateArchivistComments("");
			// The relationship records the existing text entry's id and revision, with the kinds
			// "text" and "source".
			var relationships = existingTextMetadata != null
				? DBLMetadataJsonModelServices.CreateRelationships(
					existingTextMetadata.Id,
					existingTextMetadata.Revision,
					"text",
					"source")
				: null;
			var smartFormatter = MetadataTemplateServices.CreateSmartFormatter();
			var archiveProjectData = JsonServices.CreateWithMergeReplacements(dblRootAttributes, extensionData,relationships);
			//Archive
			var bundleProducer = DBLMetadataJsonModelServices.GetBundleProducerValue();
			// The archivist falls back to the default registered user when the DBL username is
			// null, empty or whitespace.
			var archivistName = !string.IsNullOrWhiteSpace(user?.Username) ? user.Username : RegistrationInfo.DefaultUser.Name;

			// An empty name dictionary is exported, so no book names come from here.
			var bookNames =
				DBLMetadataJsonModelServices.ExportBooksToNames(new System.Collections.Generic.Dictionary
					<string, BookNameInfo>());

			var manifestResources = DBLMetadataJsonModelServices.ExportManifestResources(bundleCreator.ManifestResources);
			var source = DBLMetadataJsonModelServices.ExportSource(bundleCreator, false);
			var publications = DBLMetadataJsonModelServices.ExportPublications(bundleCreator.Publications);
			var progress = DBLMetadataJsonModelServices.CreateProgress(null);
			// The caller's optional dataToMerge is merged together with the generated pieces and
			// the project data.
			JObject archiveData = JsonServices.CreateWithMergeReplacements(bookNames, manifestResources, source,
				publications, progress, archiveProjectData, dataToMerge);

			DateTimeOffset now = DateTimeOffset.UtcNow;

			var sourceAsXElement = sourceMetadata.XmlDocumentToXElement();
			var metadataJsonModel = sourceAsXElement == null ? null : DBLMetadataXmlToJsonModelServices.Export(sourceAsXElement, smartFormatter, "{:template(dblMetadataModelJson)}");
			// The "o" format is the ISO 8601 round-trip form, which keeps the UTC offset.
			var dateArchived = now.ToString("o");
			// A new entry gets the same time for both values. An existing non-text entry keeps its
			// original archive date from the source model, while dateArchived records the current
			// time.
			var archiveTime = dblExistingNonTextEntryId == null ? dateArchived : metadataJsonModel.GetString("archiveStatus_dateArchived");
			var textMetadataModel = DBLMetadataJsonModelServices.CreateJsonModel(smartFormatter, bundleCreator.EntryType,
				metadataJsonModel, null, null, 0, bundleProducer, archiveTime, dateArchived, archivistName, null, archiveData, null);

			// The JSON model is turned into an XElement and then into an XmlDocument.
			metadata = Export(DBLMetadataJsonModelToXmlServices.Export(textMetadataModel, smartFormatter));

			return metadata;
		}

		/// <summary>
		/// Picks the source document in this order: workspace metadata, then the existing non-text
		/// entry, then the text entry's metadata. It returns null when all three are absent.
		/// </summary>
		private static XmlDocument GetSourceMetadata(HexId dblExistingNonTextEntryId, XmlDocument workspaceMetadata, DBLUser user,
			string metadataType, XmlDocument textMetadata, string revision)
		{
			if (workspaceMetadata != null)
			{
				return workspaceMetadata;
			}

			XmlDocument sourceMetadata = null;
			if (dblExistingNonTextEntryId != null)
			{
				sourceMetadata = GetDBLMetadata(user, dblExistingNonTextEntryId, revision,
					Archiver.EntriesApiSelection.ArchivableEntries);
				DBLMetadata textDBLMetadata = DBLMetadata.Create(sourceMetadata);

				//restrict source selection to non-text entries(texts must be created first to receive data used at archival in the remaining types.)
				if (textDBLMetadata.TypeMedium != metadataType)
				{
					throw new InvalidOperationException(String.Format(Localizer.Str("Not an {0} entry"),
						metadataType));
				}
			}

			return sourceMetadata ?? textMetadata;
		}

		/// <summary>
		/// Creates a new HexId and converts it to the DBL id form.
		/// </summary>
		public static HexId CreateRandomDBLGuid()
		{
			return HexId.CreateNew().MakeDBLId();
		}

		/// <summary>
		/// Downloads the metadata for one DBL id and revision and parses it. Connection failures,
		/// 404 responses, other HTTP errors and any other exception are each mapped to an
		/// InvalidOperationException. Parsing happens outside the try block, so malformed XML is
		/// not wrapped.
		/// </summary>
		private static XmlDocument GetDBLMetadata(DBLUser user, HexId dblId, string revision, Archiver.EntriesApiSelection entriesApiSelection = Archiver.EntriesApiSelection.ArchivableEntries)
		{
			string metadataStr = null;
			try
			{
				// The lambda assigns metadataStr in the enclosing scope, and the progress task
				// cannot be cancelled.
				ProgressUtils.Execute(Localizer.Str("Requesting Metadata from DBL"), CancelModes.NoCancel, () =>
				{
					var archiver = new Archiver(user);
					metadataStr = archiver.GetMetadata(dblId, revision, true, entriesApiSelection);
				}, false);
			}
			catch (CannotConnectException)
			{
				throw new InvalidOperationException(Localizer.Str("Unable to connect to DBL."));
			}
			catch (HttpException e)
			{
				if (e.Code == HttpStatusCode.NotFound)
				{
					throw new InvalidOperationException(Localizer.Str("DBL Project not found"));
				}
				else
				{
					throw new InvalidOperationException(Localizer.Str("DBL Server error") + ": " + e.Message);
				}
			}
			catch (Exception e)
			{
				throw new InvalidOperationException(Localizer.Str("DBL Error") + ": " + e.Message);
			}

			// A download that returns no string without throwing is also reported as an error,
			// naming the id.
			if (metadataStr == null)
				throw new InvalidOperationException(String.Format(Localizer.Str("Unexpected Error receiving DBL {0} Metadata"),dblId));

			var metadata = new XmlDocument();
			metadata.LoadXml(metadataStr);
			return metadata;
		}

		/// <summary>
		/// Converts an XElement to an XmlDocument through the shared extension.
		/// </summary>
		internal static XmlDocument Export(XElement metadata)
		{
			return metadata.XElementToXmlDocument();
		}
	}
}
