/*
 * Copies an existing typesetting job inside a Paratext project under a new name, optionally moving
 * it to another installed InDesign release. On load the dialog lists projects and the distinct
 * installed InDesign release names, then reselects the last-used project and job from the app
 * settings. Choosing a project fills the job list from that project's job folders. Choosing a job
 * reads its specs file for the InDesign version and region and proposes a free name. Every input
 * change runs CheckEnableImportButton, and Copy runs the copy with the dialog hidden.
 */
using Paratext.Data;
using SIL.Scripture;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace PublishingAssistant
{
	public partial class CopyJobForm : Form
	{
		#region member variables

		/// <summary>
		/// Kept in the same order as ProjectComboBox items, so ProjectComboBox.SelectedIndex
		/// indexes straight into this list.
		/// </summary>
		private List<ScrText> ptProjects;
		/// <summary>
		/// Full paths of the selected project's job folders; the job list shows only the last path
		/// segment of each.
		/// </summary>
		private string[] paJobs;

		/// <summary>
		/// The selected version of InDesign to use for the Job. We can't set this in the form
		/// until it has been shown. So we record this value until the form has been shown.
		/// </summary>
		private IDApplicationVersion selectedJobVersion;

		/// <summary>
		/// Used to indicate whether we're in the form Load event
		/// </summary>
		private bool loading;
		#endregion

		#region constructor

		public CopyJobForm()
		{
			InitializeComponent();

			NetLoc.ParatextLocalizer.Ctrl(this);

			this.Icon = Utilities.ResourceUtilities.GetIconResource("PA6");
		}
		#endregion

		#region form event handlers

		private void CopyJobForm_Load(object sender, EventArgs e)
		{
			this.ptProjects = ScrTextCollection.ScrTexts(IncludeProjects.ParatextOnly).ToList();

			ProjectComboBox.BeginUpdate();
			foreach (ScrText ptProject in this.ptProjects)
			{
				ProjectComboBox.Items.Add(ptProject.Settings.AnnotatedName);
			}
			ProjectComboBox.EndUpdate();

			// We don't want to show identical versions.
			var displayedReleaseNames = new HashSet<string>();
			comboBoxIDVersion.BeginUpdate();
			comboBoxIDVersion.Items.Clear();
			// Several installed versions can share a ReleaseName, and only the first of each name
			// is listed, so the combo holds release names rather than versions.
			var idVersions = Utilities.IDUtilities.GetAllInstalledIDVersions();
			foreach (var idVersion in idVersions)
			{
				// We don't want to show identical versions.
				if (displayedReleaseNames.Contains(idVersion.ReleaseName))
				{
					continue;
				}

				displayedReleaseNames.Add(idVersion.ReleaseName);
				comboBoxIDVersion.Items.Add(idVersion.ReleaseName);
			}
			comboBoxIDVersion.EndUpdate();

			// Set before the selections below, because each assignment to SelectedIndex runs its
			// SelectedIndexChanged handler right away, and the job handler checks this flag.
			loading = true;

			// Fix LT-18431. Try to select the last project and job used.
			string lastProject = PAGlobal.AppSettings.GetSetting("Current", "LastPtwProject", "");
			if (!string.IsNullOrEmpty(lastProject) && ProjectComboBox.Items.Contains(lastProject))
			{
				// This assignment runs ProjectComboBox_SelectedIndexChanged, which fills
				// JobComboBox, so the last job can only be looked up after it.
				ProjectComboBox.SelectedIndex = ProjectComboBox.Items.IndexOf(lastProject);

				string lastJob = PAGlobal.AppSettings.GetSetting("Current", "LastTypesettingJob", "");
				if (JobComboBox.Items.Contains(lastJob))
				{
					JobComboBox.SelectedIndex = JobComboBox.Items.IndexOf(lastJob);
				}
			}

			loading = false;
			// Recomputed once here, after loading is cleared, so the Copy button reflects the
			// restored selections.
			CheckEnableImportButton();
		}

		private void ProjectComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			string jobDir = Utilities.PathUtilities.GetJobsPath(ptProjects[ProjectComboBox.SelectedIndex]);
			JobComboBox.BeginUpdate();
			// Clearing the items also clears the job selection, so a job from the previous project
			// can never stay selected.
			JobComboBox.Items.Clear();
			if (Directory.Exists(jobDir))
			{
				this.paJobs = Directory.GetDirectories(jobDir);
				foreach (string job in this.paJobs)
				{
					JobComboBox.Items.Add(Path.GetFileName(job));
				}
			}
			else
			{
				// A missing jobs folder is created and the job list stays empty.
				Directory.CreateDirectory(jobDir);
			}
			JobComboBox.EndUpdate();
			CheckEnableImportButton();
		}

		private void JobComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				{
					string oldJob = JobComboBox.Text;
					// Empty when the selection was just reset to -1, either by the catch below or
					// by clearing the list, so the handler stops without reporting anything.
					if (string.IsNullOrEmpty(oldJob))
					{
						return;
					}

					var iniFile = new PtxUtils.IniFile(Utilities.PathUtilities.GetJobSpecsFile(
						ptProjects[ProjectComboBox.SelectedIndex], oldJob, false));
					iniFile.Load();

					var releaseName = iniFile.Read("TypesettingSpecs", "ppIDVersion");
					if (string.IsNullOrEmpty(releaseName))
					{
						if (loading)
						{
							// During load a job without this setting raises the quiet exception
							// instead of the message asking the user to fix the job.
							throw new QuietPACancel($"The \"{oldJob}\" job does not have an InDesign version selected.");
						}

						throw new InvalidPADataException(
							$"You need to open the \"{oldJob}\" job and choose the InDesign version before you can copy it.",
							String.Format(NetLoc.Localizer.Str(
								"You need to open the \"{0}\" job and choose the InDesign version before you can copy it."),
								oldJob));
					}

					var idRegion = iniFile.Read("TypesettingSpecs", "ppIDVersionRegion");
					if (string.IsNullOrEmpty(idRegion))
					{
						if (loading)
						{
							throw new QuietPACancel($"The \"{oldJob}\" job does not have an InDesign region selected.");
						}
						throw new InvalidPADataException(
							$"You need to open the \"{oldJob}\" job and choose the InDesign region before you can copy it.",
							String.Format(NetLoc.Localizer.Str(
								"You need to open the \"{0}\" job and choose the InDesign region before you can copy it."),
								oldJob));
					}

					selectedJobVersion = new IDApplicationVersion(releaseName, idRegion);
					var installedVersions = Utilities.IDUtilities.GetAllInstalledIDVersions();
					// If the job's release and region are not in the installed list, the version
					// combo is disabled, and CopyButton_Click then passes a null target version.
					if (installedVersions.Contains(selectedJobVersion))
					{
						comboBoxIDVersion.SelectedItem = selectedJobVersion.ReleaseName;
						comboBoxIDVersion.Enabled = true;
					}
					else
					{
						comboBoxIDVersion.Text = NetLoc.Localizer.Str("InDesign version not installed");
						comboBoxIDVersion.Enabled = false;
					}

					// If the user has already set a new name do not overwrite it with the selection of a
					// different job. Otherwise, when they are done with selection, they try to do the migration
					// and it fails complaining about the already existent target directory.
					if (NewJobTextBox.Text.Length == 0)
					{
						// Example: for job "Bible" whose folder exists, the name becomes
						// "Bible_Copy1", or "Bible_Copy2" if that folder also exists.
						NewJobTextBox.Text = GetUniqueNameForJob(oldJob);
					}
				}
			}
			catch (PAException ex)
			{
				ex.ReportToUser();

				// Keep user from choosing this bad job.
				JobComboBox.SelectedIndex = -1;
			}
			finally
			{
				CheckEnableImportButton();
			}
		}

		private string GetUniqueNameForJob(string job)
		{
			ScrText ptProject = ptProjects[ProjectComboBox.SelectedIndex];
			string newJob = job;
			int i = 1;
			// The suffix is always added to the original name, never stacked, and a name whose
			// folder does not exist is returned unchanged.
			while (Directory.Exists(Utilities.PathUtilities.GetJobPath(ptProject, newJob)))
			{
				newJob = $"{job}_Copy{i}";
				++i;
			}

			return newJob;
		}

		private void CheckEnableImportButton()
		{
			// The InDesign version is not part of this check; a disabled version combo still
			// allows a copy that keeps the job's own version.
			if (ProjectComboBox.SelectedIndex > -1 && JobComboBox.SelectedIndex > -1 && NewJobTextBox.Text.Length > 0)
			{
				CopyButton.Enabled = true;
			}
			else
			{
				CopyButton.Enabled = false;
			}
		}

		private void CopyButton_Click(object sender, EventArgs e)
		{
			Hide();
			// Stays true if the delegate exits before the copy completes, so the hidden dialog is
			// shown again and the user can retry.
			bool needShow = true;
			Utilities.DebugUtilities.CatchClickExceptions(() =>
			{
				PtxUtils.ErrorUtils.LogParameters(new object[] {
					"comboBoxIDVersion.SelectedItem", comboBoxIDVersion.SelectedItem,
					"selectedJobVersion", selectedJobVersion });

				IDApplicationVersion targetVersion = null;
				if (comboBoxIDVersion.Enabled)
				{
					// Only the release name comes from the combo; the region is always the source
					// job's, read in JobComboBox_SelectedIndexChanged.
					targetVersion = new IDApplicationVersion(comboBoxIDVersion.SelectedItem.ToString(), selectedJobVersion.IDRegion);
				}

				ScrText oldPtProject = ptProjects[ProjectComboBox.SelectedIndex];
				Trace.TraceInformation("~~~ TargetVersion: {0}; oldProject: {1}; oldJob: {2}; newJob: {3}",
					targetVersion, oldPtProject.Name, JobComboBox.Text, NewJobTextBox.Text);

				Utilities.MigrationUtilities.CopyJobWithinProject(oldPtProject, JobComboBox.Text, NewJobTextBox.Text, targetVersion);

				// Fix LT-18431. Save our current setting so we can open this project and job at the start of the next session.
				PAGlobal.AppSettings.SaveSetting("Current", "LastPtwProject", oldPtProject.Settings.AnnotatedName);
				// The new job's name is saved, so the next load selects the copy rather than its
				// source.
				PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", NewJobTextBox.Text);

				MessageBox.Show(NetLoc.Localizer.Str("Copy Successful"), NetLoc.Localizer.Str("Job Migration"));
				needShow = false;
				Close();
			});
			if (needShow)
			{
				Show();
			}
		}

		private void CloseButton_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void NewJobTextBox_TextChanged(object sender, EventArgs e)
		{
			CheckEnableImportButton();
		}

		private void comboBoxIDVersion_SelectedIndexChanged(object sender, EventArgs e)
		{
			CheckEnableImportButton();
		}
		#endregion
	}
}
