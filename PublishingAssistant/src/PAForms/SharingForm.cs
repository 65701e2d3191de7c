/*
 * Shows a dialog that lists shared jobs, both those present locally and those found in remote
 * sharing catalogs, and lets the user send/receive, receive, activate or manage permissions for
 * the selected one. FilterList is the hub: it asks RefreshSendReceiveList to rebuild allData when
 * the cache is stale, then narrows allData into filteredData by the filter chosen in the combo box
 * and sets the list's item count. RenderSendReceiveList reads filteredData by index to draw each
 * row, so filteredData must be rebuilt whenever allData changes. Loading, combo box changes, form
 * activation and each Continue action that runs to its end all finish in FilterList.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data;
using Paratext.Base;
using PtxUtils;
using NetLoc;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.RegistryServerAccess;
using Paratext.Data.Users;
using PublishingAssistant.Utilities;
using SIL.Scripture;
using LibGit2Sharp;
using RepositoryNotFoundException = LibGit2Sharp.RepositoryNotFoundException; // Block other ambiguous names.
using System.IO;

namespace PublishingAssistant.PAForms
{
	/// ----------------------------------------------------------------------------------------
	/// <summary>
	/// Dialog allows choice and launches choices for sharing jobs.
	/// </summary>
	/// ----------------------------------------------------------------------------------------
	public partial class SharingForm : Form
	{
		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Defines the ways that the list might be filtered
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private enum FormFilter
		{
			/// <summary>
			/// Each value travels as the Key of a combo box ListItem. The first five are views of
			/// the current user's data; the last three read every remote user's catalog. Divider is
			/// a selectable separator that yields an empty list.
			/// </summary>
			UserActiveJobs,
			UserArchivedJobs,
			UserChangedJobs,
			UserNewJobs,
			UserProjectJobs,
			Divider,
			ServerActiveJobs,
			ServerArchivedJobs,
			ServerProjectJobs
		}

		/// <summary>
		/// Project the form was opened for. It is null when only the parameterless constructor
		/// runs, and then no project filter is offered and the first filter is selected.
		/// </summary>
		private readonly ScrText project;
		/// <summary>
		/// True while allData holds the current user's local and remote jobs for cachedFilter.
		/// Filling either cache clears the other flag, so at most one of the two flags is true at a
		/// time.
		/// </summary>
		private bool haveUserData = false;
		private bool haveServerData = false;
		/// <summary>
		/// Every job the form knows, local and remote-only. A remote entry is merged into a local
		/// one that has the same original project GUID and job GUID. Only RefreshSendReceiveList
		/// rebuilds it.
		/// </summary>
		private List<SharingFormData> allData;
		/// <summary>
		/// Subset of allData shown in the list; its indices are the list's row indices, used by
		/// rendering and by both button handlers.
		/// </summary>
		private List<SharingFormData> filteredData;
		/// <summary>
		/// Filter that allData was built for. It starts null, so the first refresh always differs
		/// from it and resets both cache flags.
		/// </summary>
		private FormFilter? cachedFilter;
		/// <summary>
		/// Falls back to UserActiveJobs while nothing is selected, such as between Items.Clear and
		/// the assignment of SelectedIndex.
		/// </summary>
		private FormFilter Filter
		{
			get
			{
				if (uiFilterComboBox.SelectedIndex < 0)
				{
					return FormFilter.UserActiveJobs;
				}
                // Key holds the FormFilter value stored by PopulateFilterComboBox, so an item of
                // any other type in the combo box would break this cast.
                return (FormFilter)((ListItem)uiFilterComboBox.SelectedItem).Key;
            }
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Native INTL constructor - designer needs this.
		/// Don't ever use as a normal constructor!
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		public SharingForm()
		{
			// Builds and localizes the controls and sets the icon; project stays null when only
			// this constructor runs.
			InitializeComponent();

			// Localize all the controls on this form!
			ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource("PA7");
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// A form to share jobs with or receive jobs from other team members.
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		public SharingForm(ScrText project) :
			this()
		{
			// Chains to the parameterless constructor first, so the controls exist before the
			// project is stored; nothing is loaded until the Load event.
			this.project = project;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Do things when the form is loaded.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void SharingForm_Load(object sender, EventArgs e)
		{
			// CatchEventExceptions returns false when the delegate failed, and the form then
			// closes instead of showing a half-built list.
			if (!DebugUtilities.CatchEventExceptions(delegate
			{
				PAGlobal.AppSettings.SetFormPosition(this, false);

				// Loads the current user's sharing catalog before any filtering; the same call is
				// made again wherever catalog data is needed.
				SharingCatalog.Load(RegistrationInfo.DefaultUser.Name);

				// Order matters: the combo box must be filled before the list is set up, because
				// FilterList reads Filter, and EnableDisable then matches Continue to the list's
				// selection.
				PopulateFilterComboBox();
				SetupSendReceiveList();
				EnableDisable();
			}))
			{
				Close();
			}
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Reads the local send/receivable jobs, filtered as the current filter requires.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private List<SharedJob> LocalJobs(bool justUser)
		{
			// New jobs exist only remotely, but all local jobs are gathered for them too, so that
			// remote jobs already present locally are matched in RefreshSendReceiveList and not
			// listed as new.
			List<SharedJob> jobs = SharingUtilities.FindAllLocalSendReceivableJobs(justUser).ToList();

			// Only the Changed filter narrows the local jobs here. Reading RemoteChanges or
			// LocalChanges can throw HttpException or RepositoryNotFoundException; such a job is
			// logged and left out instead of failing the whole list.
			if (Filter == FormFilter.UserChangedJobs)
			{
				List<SharedJob> returnJobs = new List<SharedJob>();

				foreach (SharedJob job in jobs)
				{
					try
					{
						if (job.RemoteChanges || job.LocalChanges)
						{
							returnJobs.Add(job);
						}
					}
					catch (HttpException ex)
					{
						ErrorUtils.LogException(ex);
					}
					catch (RepositoryNotFoundException ex)
					{
						ErrorUtils.LogException(ex);
					}
				}

				return returnJobs;
			}

			// Both project filters keep only jobs whose ScrText equals the form's project; neither
			// filter is offered when project is null.
			if (Filter == FormFilter.UserProjectJobs || Filter == FormFilter.ServerProjectJobs)
			{
				return jobs
					.Where(job => job.ScrText == project)
					.ToList();
			}

			return jobs;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Populates the filter combo box.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void PopulateFilterComboBox()
		{
			// Strings are localized before the combo box is touched. The two project strings stay
			// empty and unused when project is null.
			string AllUserActiveJobs = Localizer.Str("All Active Jobs");
			string AllUserArchivedJobs = Localizer.Str("All Archived Jobs");
			string ChangedJobs = Localizer.Str("Changed");
			string NewJobs = Localizer.Str("New");
			string AllServerActiveJobs = Localizer.Str("All Active Jobs on Server");
			string AllServerArchivedJobs = Localizer.Str("All Archived Jobs on Server");
			string JobsForProject = "";
			string AllJobsForProjectOnServer = "";
			if (project != null)
			{
				JobsForProject = string.Format(Localizer.Str("Jobs in {0}"), project.Name);
				AllJobsForProjectOnServer = string.Format(Localizer.Str("All Jobs in {0} on Server"), project.Name);
			}

			uiFilterComboBox.BeginUpdate();

			uiFilterComboBox.Items.Clear();

			uiFilterComboBox.Items.Add(new ListItem(AllUserActiveJobs, FormFilter.UserActiveJobs));
			uiFilterComboBox.Items.Add(new ListItem(AllUserArchivedJobs, FormFilter.UserArchivedJobs));
			uiFilterComboBox.Items.Add(new ListItem(ChangedJobs, FormFilter.UserChangedJobs));
			uiFilterComboBox.Items.Add(new ListItem(NewJobs, FormFilter.UserNewJobs));
			if (project != null)
			{
				uiFilterComboBox.Items.Add(new ListItem(JobsForProject, FormFilter.UserProjectJobs));
			}
			// Server-wide views are offered only to supporters, after the divider entry.
			if (PADeveloper.IsSupporter)
			{
				uiFilterComboBox.Items.Add(new ListItem("-------------------------", FormFilter.Divider));
				uiFilterComboBox.Items.Add(new ListItem(AllServerActiveJobs, FormFilter.ServerActiveJobs));
				uiFilterComboBox.Items.Add(new ListItem(AllServerArchivedJobs, FormFilter.ServerArchivedJobs));
				if (project != null)
				{
					uiFilterComboBox.Items.Add(new ListItem(AllJobsForProjectOnServer, FormFilter.ServerProjectJobs));
				}
			}

			// Index 4 is the "Jobs in" project entry, which exists only when project is set, after
			// the four user entries. Setting SelectedIndex raises SelectedIndexChanged, so
			// FilterList already runs here; the later call from SetupSendReceiveList finds the
			// cache built for the same filter and reuses allData.
			uiFilterComboBox.SelectedIndex = project == null ? 0 : 4;

			uiFilterComboBox.EndUpdate();
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Initialize the list
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private void SetupSendReceiveList()
		{
			// List settings and header row; the four header cells match the four cells
			// RenderSendReceiveList writes for each item.
			htmlVirtualListControlSendReceive.BackColor = Color.White;
			htmlVirtualListControlSendReceive.BorderStyle = BorderStyle.FixedSingle;
			htmlVirtualListControlSendReceive.MinItemHeight = 15;
			htmlVirtualListControlSendReceive.SelectionMode = SelectionMode.One;
			htmlVirtualListControlSendReceive.Css = ResourceUtilities.GetStringResource("SendReceiveCss");
			htmlVirtualListControlSendReceive.ForceArrowCursor = false;
			htmlVirtualListControlSendReceive.HeaderHtml =
				"<th>" + Localizer.Str("Project") + " \\ " +
				Localizer.Str("Job") + "</th>" +
				"<th>" + Localizer.Str("Last Send/Receive") + "</th>" +
				"<th>" + Localizer.Str("Changes?") + "</th>" +
				"<th>" + Localizer.Str("Administrator") + "</th>";
			htmlVirtualListControlSendReceive.BorderStyle = BorderStyle.None;

			// Fills filteredData and sets ItemCount, which rendering depends on.
			FilterList();
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Constructs the html for an item of the list.
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private void RenderSendReceiveList(object sender, HtmlVirtualListItemRenderEventArgs e)
		{
			// An index past the end of filteredData renders as a single empty cell instead of
			// throwing.
			if (e.Index < filteredData.Count)
			{
				SharingFormData data = filteredData[e.Index];

				string NameField = "<span class='job_name'>" + data.FriendlyName + "</span></td>";

				string LastRecieved;
				// Job is null for remote-only entries that have never been received, and these
				// show "Never".
				if (data.Job != null)
				{
					LastRecieved = "<span class='last_received'>" +
					data.Job.LastSynchedTime.ToShortDateString() + " " +
					data.Job.LastSynchedTime.ToShortTimeString() + "</span>";
				}
				else
				{
					LastRecieved = "Never";
				}


				// Cells follow the header order: name, last send/receive time, Status under
				// "Changes?", and Administrator.
				e.Html =
					"<td>" + NameField +
					"</td><td>" + LastRecieved +
					"</td><td>" + data.Status +
					"</td><td>" + data.Administrator +
					"</td>";
			}
			else
			{
				e.Html = "<td/>";
			}
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Reads the list of available remote jobs and adds any jobs not on the local job list.
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private void RefreshSendReceiveList(bool justUser)
		{
            // Starts allData afresh from the local jobs, which LocalJobs has already narrowed by
            // the current filter.
            void CollectLocalJobs()
			{
				allData = new List<SharingFormData>();
				foreach (SharedJob localJob in LocalJobs(justUser))
				{
					allData.Add(new SharingFormData(localJob));
				}
			}

			// Merges one user's remote catalog into allData. A remote job matches an existing
			// entry when both its project's original GUID and its job GUID are equal; otherwise it
			// is added as a remote-only entry. Either way its catalog item is attached, so when
			// several catalogs list the same job, the last one read wins.
			void CollectRemoteJobs(string userName)
			{
				foreach (Tuple<ScrText, SharedJobCatalog> availableRemoteJob in SharingCatalog.Load(userName).ListAvailableRemoteJobs())
				{
                    SharingFormData targetJob = allData.FirstOrDefault(s => s.ProjectGuid == PAProjectSettings.GetOriginalProjectGuid(availableRemoteJob.Item1)
						&& s.JobGuid == availableRemoteJob.Item2.JobGuid);
                    if (targetJob == null)
					{
						targetJob = new SharingFormData(availableRemoteJob.Item2, availableRemoteJob.Item1);
						allData.Add(targetJob);
					}
					targetJob.jobCatalogItem = availableRemoteJob.Item2;
                }
			}

			// The cache holds the local jobs chosen by the filter it was built for, so a change of
			// filter clears both flags.
			if (cachedFilter != Filter)
			{
				haveUserData = false;
				haveServerData = false;
				cachedFilter = Filter;
			}

			// The user and server lists are cached separately, and filling one clears the other's
			// flag. Switching to another filter therefore always reloads, while re-filtering with
			// the same filter reuses allData.
			if (justUser && !haveUserData)
			{
				// The form stays hidden while the progress form shows and reappears after the
				// using block disposes it.
				Hide();

				using (var progressForm = ProgressForm.Reinitialize())
				{
					progressForm.Show();
					// Progress runs from 0 to 100: 5 after the local jobs, 10 after the user's
					// remote catalog, and the last 90 spread over the SetFields calls.
					progressForm.ProgressSetMax(100, "Collecting Job Data", Localizer.Str("Collecting Job Data"));

					PAGlobal.ProgressForm.ProgressSetValue(0);

					CollectLocalJobs();

					PAGlobal.ProgressForm.ProgressSetValue(5);

					CollectRemoteJobs(RegistrationInfo.DefaultUser.Name);

					PAGlobal.ProgressForm.ProgressSetValue(10);

					// Marks the user cache filled and the server cache stale, since allData now
					// holds only this user's catalog.
					haveUserData = true;
					haveServerData = false;

					var count = 0;
					foreach (var job in allData)
					{
						job.SetFields();
						count++;
						// Example: with 4 entries, the second SetFields gives 10 + round(90 × 2 /
						// 4) = 55. With no entries the loop never runs, so there is no division by
						// zero.
						PAGlobal.ProgressForm.ProgressSetValue(10 + (int)Math.Round(90.0 * count / allData.Count));
					}
				}

				Show();
			}
			else if (!justUser && !haveServerData)
			{
				Hide();

				using (var progressForm = ProgressForm.Reinitialize())
				{
					progressForm.Show();
					progressForm.ProgressSetMax(100, "Collecting Job Data", Localizer.Str("Collecting Job Data"));

					PAGlobal.ProgressForm.ProgressSetValue(0);

					CollectLocalJobs();

					PAGlobal.ProgressForm.ProgressSetValue(1);

					var count = 0;
					// Only repository names that start with SRC_, compared ordinally and so
					// case-sensitively, count as sharing catalogs; the user name is derived from
					// the repository name.
					var usernames = SharingUtilities.ListRemoteRepositories();
					foreach (var repository in usernames)
					{
						if (repository.StartsWith("SRC_", StringComparison.Ordinal))
						{
							var userName = SharingUtilities.SharingCatalogUserName(repository);
							CollectRemoteJobs(userName);
							count++;
							// Progress divides by all repositories, not only matching ones. With
							// 10 repositories, the third match gives 1 + round(19 × 3 / 10) = 7,
							// so the bar can stop short of 20 before SetFields takes over at 20.
							PAGlobal.ProgressForm.ProgressSetValue(1 + (int)Math.Round(19.0 * count / usernames.Count));
						}
					}

					// Server cache filled, user cache stale; the next user-side filter reloads.
					haveServerData = true;
					haveUserData = false;

					count = 0;
					foreach (var job in allData)
					{
						job.SetFields();
						count++;
						PAGlobal.ProgressForm.ProgressSetValue(20 + (int)Math.Round(80.0 * count / allData.Count));
					}
				}

				Show();
			}
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Filter the list
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private void FilterList()
		{
			// Only the three server filters read every user's catalog; all others, including
			// Divider, use the current user's data.
			RefreshSendReceiveList(Filter != FormFilter.ServerActiveJobs
				&& Filter != FormFilter.ServerArchivedJobs
				&& Filter != FormFilter.ServerProjectJobs);

			filteredData = new List<SharingFormData>();

            switch (Filter)
			{
				// Archived entries are left out of the Changed, New and Active views. Changed
				// relies on the Changes flag set by SetFields, because remote-only entries reach
				// allData without passing the LocalJobs check.
				case FormFilter.UserChangedJobs:
					filteredData = allData.Where(x => x.Changes && !x.Archived).ToList();
					break;
				case FormFilter.UserNewJobs:
					// New entries are those with no local Job, that is, the remote-only entries
					// added by CollectRemoteJobs.
					filteredData = allData.Where(x => x.Job == null && !x.Archived).ToList();
					break;
				case FormFilter.UserActiveJobs:
				case FormFilter.ServerActiveJobs:
					filteredData = allData.Where(x => !x.Archived).ToList();
					break;
				case FormFilter.UserArchivedJobs:
				case FormFilter.ServerArchivedJobs:
					filteredData = allData.Where(x => x.Archived).ToList();
					break;
				case FormFilter.Divider:
					filteredData = new List<SharingFormData>();
					break;
				case FormFilter.UserProjectJobs:
				case FormFilter.ServerProjectJobs:
                    {
						// Project views compare original project GUIDs, the same key
						// CollectRemoteJobs matches on.
						var projectGuid = PAProjectSettings.GetOriginalProjectGuid(project);
						filteredData = allData.Where(x => x.ProjectGuid == projectGuid).ToList();
					}
					break;
			}

			// The list's row count follows filteredData, so each row index maps directly into it.
			htmlVirtualListControlSendReceive.ItemCount = filteredData.Count;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Do a send/receive if the send receive list has a selected item.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void uiContinueButton_Click(object sender, EventArgs e)
		{
			// Exceptions from SendReceive, including the InvalidPADataException and QuietPACancel
			// it throws deliberately, go to CatchClickExceptions.
			DebugUtilities.CatchClickExceptions(SendReceive);
        }

		private void SendReceive()
        {
            // The Ctrl state is read through the WPF keyboard when the click is handled, so
            // holding either Ctrl key while clicking Continue overwrites a received job from the
            // cloud.
            bool controlKey = System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.LeftCtrl)
                || System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightCtrl);
            int selIndex = htmlVirtualListControlSendReceive.SelectedIndex;
            // No selection, or a selection beyond a list that has since shrunk, does nothing.
            if (selIndex == -1 || selIndex >= filteredData.Count)
			{
				return;
            }

			// A remote repository problem is offered for repair first. A local repository problem
			// is handled next and skips the archive branch, but the later steps still run on the
			// same entry.
			if (filteredData[selIndex].RemoteRepositoryError)
			{
				SharingUtilities.OptionallyFixCloudRepository(filteredData[selIndex].Job);
			}
			if (filteredData[selIndex].LocalRepositoryError)
			{
				SharingUtilities.OptionallyFixLocalRepository(filteredData[selIndex].Job);
			}
			else if (filteredData[selIndex].Archived)
			{
				string msg, msgForUser;
				// Only the job's administrator, compared by name with the registered user, may
				// reactivate an archived job; anyone else gets an error that names the
				// administrator.
				if (filteredData[selIndex].Administrator != RegistrationInfo.DefaultUser.Name)
				{
					msg = $"You are not the administrator of this project. Contact \"{filteredData[selIndex].Administrator}\" to activate this project.";
					msgForUser = string.Format(Localizer.Str("You are not the administrator of this project. Contact \"{0}\" to activate this project."), filteredData[selIndex].Administrator);
					throw new InvalidPADataException(msg, msgForUser);
				}

				msg = $"Would you like to activate the \"{filteredData[selIndex].JobName}\" job?";
				msgForUser = string.Format(Localizer.Str("Would you like to activate the \"{0}\" job?"), filteredData[selIndex].JobName);
				// Declining either prompt throws QuietPACancel, so nothing below runs; declining
				// the second prompt leaves the job already activated.
				if (UI.TestableMessageBox(msg, msgForUser, Localizer.Str("Activate job"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
					== DialogResult.No)
				{
					throw new QuietPACancel("User opted not to activate the job");
				}

				// Activates the job in the current user's catalog, keyed by project and job GUID.
				SharingCatalog.Load(RegistrationInfo.DefaultUser.Name)
					.GlobalArchiveActivateJob(filteredData[selIndex].ProjectGuid, filteredData[selIndex].JobGuid, filteredData[selIndex].FriendlyName, false);

				msg = $"Would you like to send/receive the \"{filteredData[selIndex].JobName}\" job?";
				msgForUser = string.Format(Localizer.Str("Would you like to send/receive the \"{0}\" job?"), filteredData[selIndex].JobName);
				if (UI.TestableMessageBox(msg, msgForUser, Localizer.Str("Send/Receive job"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
					== DialogResult.No)
				{
					throw new QuietPACancel("User opted not to send/receive the job");
				}
			}

			// A remote-only entry is received: its names are recorded, then FetchNewJob clones it,
			// and the form is shown again even if that throws. FetchNewJob returns null when the
			// user declines to overwrite, which leaves Job null.
			if (filteredData[selIndex].Job == null)
			{
				Hide();
				try
				{
					ActiveCacheUtilities.RecordActiveNames(filteredData[selIndex].Project.Directory, filteredData[selIndex].jobCatalogItem.JobName, null);
					filteredData[selIndex].Job = FetchNewJob(filteredData[selIndex].Project, filteredData[selIndex].jobCatalogItem);
				}
				finally
				{
					Show();
				}
			}
			else if (controlKey)
			{
				MenuUtilities.ForceOverwriteFromCloud(filteredData[selIndex].Job.Job);
			}
			else
			{
				using (var form = new SharingJobForm(filteredData[selIndex].Job))
				{
                    FormUtilities.PAShowDialog(form);
                }
			}
			// A local-only entry has no catalog item yet, so it is looked up in the current user's
			// catalog after the action.
			if (filteredData[selIndex].jobCatalogItem == null)
			{
				filteredData[selIndex].jobCatalogItem = SharingCatalog.Load(RegistrationInfo.DefaultUser.Name).JobCatalogItem(filteredData[selIndex].Job);
			}
			// SetFields updates the same object that allData holds, so the refiltered list shows
			// the new state even when FilterList reuses the cache.
			filteredData[selIndex].SetFields();

			FilterList();

            FormUtilities.FrontForm(this);
        }

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Check all internal versions of IDs against those installed, and alert user if there are none that are compatable.
		/// Then get the job.
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private static SharedJob FetchNewJob(ScrText project, SharedJobCatalog catalogItem)
		{
			// Receiving is allowed only if some installed version matches both the catalog's
			// release, after migration, and its region; when every installed version differs in
			// either, the job is refused.
			if (IDUtilities.GetAllInstalledIDVersions().All(i => i.ReleaseName != MigrationUtilities.MigrateIDVersion(catalogItem.IDRelease) || i.RegionName != catalogItem.IDRegion))
			{
				string msg = $"The selected job (\"{project.Name}\" - \"{catalogItem.JobName}\") uses InDesign {catalogItem.IDRelease} {catalogItem.IDRegion} which you do not have installed on your system. You cannot download it.";
				string msgForUser = string.Format(Localizer.Str("The selected job (\"{0}\" - \"{1}\") uses InDesign {2} {3} which you do not have installed on your system. You cannot download it."), project.Name, catalogItem.JobName, catalogItem.IDRelease, catalogItem.IDRegion);
				throw new InvalidPADataException(msg, msgForUser);
			}
			var specPath = PathUtilities.GetJobSpecsPath(project, catalogItem.JobName);
			// An existing spec file means a job of that name is present locally but is not
			// send/receivable. Two Yes answers delete its whole job directory; any No returns null
			// and nothing is cloned.
			if (File.Exists(specPath))
			{
				var msg = Localizer.Str("The job you have selected may already exist on your device, but is not send receivable.") + "\r\n" +
					Localizer.Str("If you want to keep your local job and pull the remote job, please use the copy job function to make a local copy, and then delete the original.") + "\r\n" +
					Localizer.Str("If you want to overwrite the existing job, click \"Yes\" below. Otherwise, click \"No\".");
				var msgForUser = $"The job you have selected may already exist on your device, but is not send receivable. If you want to keep your local job and pull the remote job, please use the copy job function to make a local copy, and then delete the original. If you want to overwrite the existing job, click \"Yes\" below. Otherwise, click \"No\".";
				var doIt = UI.TestableMessageBox(msgForUser, msg, Localizer.Str("Overwrite Job?"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
				if (doIt == DialogResult.Yes)
				{
					msgForUser = "Click yes to delete your local version of this job and download the send/receivable version. There is no undoing this.";
					msg = Localizer.Str("Click yes to delete your local version of this job and download the send/receivable version. There is no undoing this.");
					var doItMessageBox = UI.TestableMessageBox(msgForUser, msg, Localizer.Str("Overwrite Job?"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
					if (doItMessageBox == DialogResult.Yes)
					{
						Paratext.Data.FileUtils.DeleteFolder(PathUtilities.GetJobDirectory(project, catalogItem.JobName));
					}
					else
					{
						return default;
					}
				}
				else
				{
					return default;
				}
			}
			// The clone runs inside the using block, so the progress form stays up until it
			// returns.
			using (var progressForm = ProgressForm.Reinitialize())
			{
				progressForm.Show();
				progressForm.ProgressSetMax(-1, "Receiving: " + catalogItem.FriendlyName, Localizer.Str("Receiving: ") + catalogItem.FriendlyName);

				PAGlobal.ProgressForm.ProgressSetValue(0);
				return SharingUtilities.CloneJobFromCloudRepository(project, catalogItem);
			}
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Set permissions if the send receive list has a selected item.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void buttonPermissions_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(PermissionsClick);
        }

		/// <summary>
		/// UI for setting permissions
		/// </summary>
		private void PermissionsClick()
        {
            // Does nothing without a selection; a remote-only entry has no Job and raises an error
            // asking the user to receive it first.
            int selIndex = htmlVirtualListControlSendReceive.SelectedIndex;
			if (selIndex == -1)
			{
				return;
			}

			SharedJob tempJob = filteredData[selIndex].Job;
			if (tempJob == null)
			{
				string msg = $"You must receive the \"{filteredData[selIndex].FriendlyName}\" job before you can view its permissions.";
				string msgForUser = string.Format(Localizer.Str("You must receive the \"{0}\" job before you can view its permissions."), filteredData[selIndex].FriendlyName);
				throw new InvalidPADataException(msg, msgForUser);
			}

			using (var form = new JobPermissionsForm(tempJob.ScrText, tempJob))
			{
				// The permissions dialog is modal and owned by this form.
				FormUtilities.PAShowDialog(form, this);
            }
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Refreshes the list when the form is activated.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void SharingForm_Activated(object sender, EventArgs e)
		{
			// Every activation refilters; data is reloaded only when the cache is stale or the
			// filter has changed.
			DebugUtilities.CatchClickExceptions(FilterList);
        }

		private void comboBoxFilter_SelectedIndexChanged(object sender, EventArgs e)
		{
            DebugUtilities.CatchEventExceptions(FilterList);
        }

		private void EnableDisable()
		{
			// Continue is enabled only while a list row is selected.
			uiContinueButton.Enabled = (htmlVirtualListControlSendReceive.SelectedIndex != -1);
		}

		private void htmlVirtualListControlSendReceive_SelectedIndexChanged(object sender, SelectedIndexChangedEventArgs e)
		{
            DebugUtilities.CatchEventExceptions(EnableDisable);
        }

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Cancel button
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void buttonClose_Click(object sender, EventArgs e)
		{
			// Closing returns Cancel as the dialog result.
			DialogResult = DialogResult.Cancel;
			Close();
		}
	}
}
