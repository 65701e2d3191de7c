using System.IO;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Deletes a user's send/receive catalog (supporters only): its repository on the server and
	/// the local copy of it.
	/// </summary>
	public class DeleteSRCatalogForm : DeleteSRJobForm
	{
		public DeleteSRCatalogForm() : base("Delete Send/Receive Catalog", SharingUtilities.CATALOG_REPOSITORY_PREFIX)
		{
		}

		protected override void Delete(string repositoryName)
		{
			DeleteRepository(SharingUtilities.CloudRepositoryPath(repositoryName));
			DeleteRepository(Path.Combine(PathUtilities.WritableDataDirectory, PathUtilities.SEND_RECEIVE_SUBDIRECTORY, "Catalogs", repositoryName));
		}
	}
}
