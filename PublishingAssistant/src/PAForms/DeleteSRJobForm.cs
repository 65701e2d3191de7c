using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Deletes a shared job from the send/receive server (supporters only): its repository, and its
	/// entry in the catalogs of all users.
	/// </summary>
	public class DeleteSRJobForm : SimpleDialogForm
	{
		private readonly ListBox uiRepositoriesListBox = new ListBox { Height = 240 };

		public DeleteSRJobForm() : this("Delete Send/Receive Job", SharingUtilities.JOB_REPOSITORY_PREFIX)
		{
		}

		/// <summary>The server's repositories whose names start with the prefix, to choose one.</summary>
		protected DeleteSRJobForm(string title, string repositoryPrefix) : base(title, new Size(420, 320))
		{
			SharingUtilities.CheckInternet();
			uiRepositoriesListBox.Items.AddRange(SharingUtilities.ListRemoteRepositories()
				.Where(name => name.StartsWith(repositoryPrefix, StringComparison.Ordinal)).Cast<object>().ToArray());
			AddRow(null, uiRepositoriesListBox);
			OkButton.Text = "Delete";
		}

		protected string SelectedRepository => (string)uiRepositoriesListBox.SelectedItem;

		protected override bool Accept()
		{
			if (SelectedRepository == null)
				return false;
			var question = $"Do you really want to delete \"{SelectedRepository}\" from the send/receive server?";
			if (UI.TestableMessageBox(question, string.Format(Localizer.Str("Do you really want to delete \"{0}\" from the send/receive server?"), SelectedRepository),
					Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
				return false;
			Delete(SelectedRepository);
			return true;
		}

		/// <summary>The job leaves every catalog that lists it, then its repository goes.</summary>
		protected virtual void Delete(string repositoryName)
		{
			foreach (var catalogRepository in SharingUtilities.ListRemoteRepositories()
				.Where(name => name.StartsWith(SharingUtilities.CATALOG_REPOSITORY_PREFIX, StringComparison.Ordinal)))
			{
				var catalog = SharingCatalog.Load(SharingUtilities.SharingCatalogUserName(catalogRepository));
				if (catalog.ListRemoteJobs().Any(job => job.RepositoryName == repositoryName))
					catalog.RemoveJobAndPush(repositoryName);
			}
			DeleteRepository(SharingUtilities.CloudRepositoryPath(repositoryName));
		}

		/// <summary>Deletes a repository folder (git makes its objects read-only).</summary>
		protected static void DeleteRepository(string directory)
		{
			if (!Directory.Exists(directory))
				return;
			foreach (var file in Directory.GetFiles(directory, "*", SearchOption.AllDirectories))
				File.SetAttributes(file, FileAttributes.Normal);
			Directory.Delete(directory, true);
		}
	}
}
