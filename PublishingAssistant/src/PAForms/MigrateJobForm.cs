/*
 * Lets the user pick a job made by an older PA version inside a Paratext project and copy it into
 * a Paratext 8/9 project under a new name and InDesign version. Load fills the project lists and
 * the installed InDesign releases. Picking an old project lists its old jobs, and picking a job
 * reads its JobSpecs to preset the InDesign release and a free job name. Each change re-runs
 * CheckEnableMigrateButton, and the combo box indexes map straight back into pt8Projects and
 * pt7Projects, so those lists and the item order set in Load must stay in step. Migrate passes the
 * choices to MigrationUtilities.CopyJobBetweenProjects and saves the target project and job as the
 * last used ones.
 */
using Paratext.Data.ProjectFileAccess;
using PtxUtils;
using PtxUtils.Extensions;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms
{
    public partial class MigrateJobForm
    {
        /// <summary>
        /// Same order as the Paratext 8/9 entries in both project lists. NewProjectComboBox holds
        /// only these, so its index is a direct index here, while ProjectComboBox entries are
        /// shifted by one when a Paratext 7 heading row is present.
        /// </summary>
        List<Paratext.Data.ScrText> pt8Projects;
        /// <summary>
        /// Listed after the Paratext 7 heading in ProjectComboBox only, so they can be a migration
        /// source but never the target.
        /// </summary>
        List<Paratext.Data.Paratext7ProjectInfo> pt7Projects;
        /// <summary>
        /// Set when a job is picked; MigrateButton_Click takes its region to build the target
        /// version, and Migrate is only enabled once a job is selected.
        /// </summary>
        IDApplicationVersion selectedJobVersion;

        public MigrateJobForm()
        {
            InitializeComponent();

            NetLoc.ParatextLocalizer.Ctrl(this); // localize screen

            this.Icon = ResourceUtilities.GetIconResource("PA7");
        }

        /// <summary>
        /// Every heading starts with the same run of equals signs; the selection handlers test for
        /// that prefix to treat these rows as headings rather than projects or jobs.
        /// </summary>
        private const string PT7_SEPARATOR = "==============Paratext 7.x Projects";
        private const string PT8_SEPARATOR = "==============Paratext 8.x/9.x Projects";
        private const string PA2_SEPARATOR = "==============PA 2.x Jobs";
        private const string PA3_SEPARATOR = "==============PA 3.x Jobs";
        private const string PA4_SEPARATOR = "==============PA 4.x Jobs";
        private const string PA5_SEPARATOR = "==============PA 5.x Jobs";
        private const string PA6_SEPARATOR = "==============PA 6.x Jobs";

        private void MigrateJobForm_Load(object sender, EventArgs e)
        {
            if (!DebugUtilities.CatchEventExceptions(() =>
            {
                // Only accessible projects are offered; the guid saved by the last successful
                // migration decides which Paratext 8/9 project is preselected in both lists.
                pt8Projects = Paratext.Data.ScrTextCollection.ScrTexts(Paratext.Data.IncludeProjects.AccessibleOnly).ToList();
                pt7Projects = new Paratext.Data.Paratext7ProjectLocator().AllProjects(inclUnacceptable: false).ToList();
                var ptGuid = Paratext.Data.HexId.FromStr(PAGlobal.AppSettings.GetSetting("Current", "LastParatextProjectGuid", ""));

                ProjectComboBox.BeginUpdate();
                // The Paratext 8/9 heading is added only when a Paratext 7 group follows, which is
                // why ProjectComboBox_SelectedIndexChanged shifts indexes by one only in that
                // case.
                if (pt7Projects.Count > 0)
                {
                    ProjectComboBox.Items.Add(PT8_SEPARATOR);
                }
                foreach (var pt8Project in pt8Projects)
                {
                    ProjectComboBox.Items.Add(pt8Project.Settings.AnnotatedName);
                    NewProjectComboBox.Items.Add(pt8Project.Settings.AnnotatedName);

                    // Setting SelectedIndex here fires the selection handlers while the list is
                    // still being filled, so the preselected project's old jobs load at once.
                    if (pt8Project.Guid == ptGuid)
                    {
                        ProjectComboBox.SelectedIndex = ProjectComboBox.Items.Count - 1;
                        NewProjectComboBox.SelectedIndex = NewProjectComboBox.Items.Count - 1;
                    }
                }
                if (pt7Projects.Count > 0)
                {
                    ProjectComboBox.Items.Add(PT7_SEPARATOR);
                    foreach (var pt7Project in pt7Projects)
                    {
                        ProjectComboBox.Items.Add(pt7Project.Settings.AnnotatedName);
                    }
                }
                ProjectComboBox.EndUpdate();

                // dropdown for job versions
                var addedRelease = new HashSet<string>();
                IDVersionComboBox.BeginUpdate();
                IDVersionComboBox.Items.Clear();
                foreach (var installedIDVersion in IDUtilities.GetAllInstalledIDVersions())
                {
                    // Several installed versions can share a release name, so each name is listed
                    // only once.
                    if (!addedRelease.Contains(installedIDVersion.ReleaseName))
                    {
                        addedRelease.Add(installedIDVersion.ReleaseName);
                        IDVersionComboBox.Items.Add(installedIDVersion.ReleaseName);
                    }
                }
                IDVersionComboBox.EndUpdate();

                // Run after filling so the button state reflects any preselected project.
                CheckEnableMigrateButton();
            }))
            {
                // When the load fails the form is closed instead of being shown half filled.
                this.Close();
            }
        }


        /// <summary>
        /// Prefers JobSpecs5.ini over JobSpecs.ini in the job folder and returns null when neither
        /// exists, so callers must check for null before reading.
        /// </summary>
        private IniFile DetectAndLoadJobSpecsIniFile(string jobDirectory)
        {
            IniFile iniFile = null;
            if (File.Exists(Path.Combine(jobDirectory, "JobSpecs5.ini")))
            {
                iniFile = new IniFile(Path.Combine(jobDirectory, "JobSpecs5.ini"));
            }
            else if (File.Exists(Path.Combine(jobDirectory, "JobSpecs.ini")))
            {
                iniFile = new IniFile(Path.Combine(jobDirectory, "JobSpecs.ini"));
            }
            iniFile?.Load();
            return iniFile;
        }


        private void ProjectComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!DebugUtilities.CatchClickExceptions(() =>
            {
                // An empty list or a heading row clears the old jobs, which leaves OldJobComboBox
                // with no selection and keeps Migrate disabled.
                if (ProjectComboBox.Items.Count == 0 || ProjectComboBox.SelectedItem.ToString().StartsWith("==============", StringComparison.Ordinal))
                {
                    // If we are deselecting, clear the selection field so we don't goof up later on.
                    OldJobComboBox.Items.Clear();
                    return;
                }

                string newProjectDirectory;
                Paratext.Data.HexId guidOfSelectedPtProject;
                // Maps the combo index back to a project. With no Paratext 7 projects there is no
                // heading row, so the index is direct; otherwise row 0 is the Paratext 8/9
                // heading, rows 1 to Count hold those projects, and row Count+1 is the Paratext 7
                // heading, already rejected above.
                if (pt7Projects.Count == 0)
                {
                    var ptProject = pt8Projects[ProjectComboBox.SelectedIndex];
                    newProjectDirectory = ptProject.Directory;
                    guidOfSelectedPtProject = ptProject.Guid;
                }
                else if (pt8Projects.Count + 1 >= ProjectComboBox.SelectedIndex)
                {
                    var ptProject = pt8Projects[ProjectComboBox.SelectedIndex - 1];
                    newProjectDirectory = ptProject.Directory;
                    guidOfSelectedPtProject = ptProject.Guid;
                }
                else
                {
                    // Paratext 7 rows start two past the Paratext 8/9 count: with 3 such projects,
                    // row 5 gives 5 - 3 - 2 = 0, the first Paratext 7 project.
                    var ptProject = pt7Projects[ProjectComboBox.SelectedIndex - pt8Projects.Count - 2];
                    newProjectDirectory = ptProject.Directory;
                    guidOfSelectedPtProject = ptProject.Guid;
                }

                // Presets the target to the Paratext 8/9 project with the same guid; a source with
                // no such match gives null.
                NewProjectComboBox.SelectedItem = pt8Projects.FirstOrDefault(ptProject => ptProject.Guid == guidOfSelectedPtProject)?.Settings.AnnotatedName;

                List<Tuple<JobCreatedTypes, MigrationJob>> JobList = FindAllOldJobsInProject(newProjectDirectory);
                OldJobComboBox.BeginUpdate();
                OldJobComboBox.Items.Clear();
                JobCreatedTypes currentSortOrder = JobCreatedTypes.Unknown;
                foreach (var job in JobList)
                {
                    // The jobs arrive sorted by created type, so a heading is added each time the
                    // type rises, giving one heading before each type's group; a type without a
                    // heading makes GetDividerForCreatedType throw, and the catch path drops the
                    // project selection.
                    if (job.Item1 > currentSortOrder)
                    {
                        OldJobComboBox.Items.Add(GetDividerForCreatedType(job.Item1)); // this is disabled in the selection event below
                        currentSortOrder = job.Item1;
                    }
                    OldJobComboBox.Items.Add(job.Item2);
                }
                OldJobComboBox.EndUpdate();

                // reset these fields, required when user clicks a new project but doesn't make a complete new selection
                IDVersionComboBox.SelectedIndex = -1;
                // Clearing the name also fires NewJobTextBox_TextChanged, which re-checks the
                // button.
                NewJobTextBox.Text = "";
            }))
            {
                // On failure the project selection is dropped so no half-loaded project stays
                // chosen.
                ProjectComboBox.SelectedIndex = -1;
            }
            CheckEnableMigrateButton();
        }

        /// <summary>
        /// Only PA2 to PA6 have headings; PA7, Unknown and any other value throw
        /// NotSupportedException.
        /// </summary>
        string GetDividerForCreatedType(JobCreatedTypes type)
        {
            switch (type)
            {
                case JobCreatedTypes.PA2:
                    return PA2_SEPARATOR;
                case JobCreatedTypes.PA3:
                    return PA3_SEPARATOR;
                case JobCreatedTypes.PA4:
                    return PA4_SEPARATOR;
                case JobCreatedTypes.PA5:
                    return PA5_SEPARATOR;
                case JobCreatedTypes.PA6:
                    return PA6_SEPARATOR;
                // PA7 shouldn't get here, because we're looking for old versions
                default:
                    // Throw an error instead of exiting this function.
                    throw new System.NotSupportedException("Invalid Job Created Type");
            }
        }

        // Find all the jobs in a paratext project that aren't PA7-generated, sorted by created version and then by name.
        private static List<Tuple<JobCreatedTypes, MigrationJob>> FindAllOldJobsInProject(string projectDirectory)
        {
            List<Tuple<JobCreatedTypes, MigrationJob>> Jobs = new List<Tuple<JobCreatedTypes, MigrationJob>>();
            // Jobs may be stored in the "InDesign" folder, the "PA7" folder or directly in the project folder.
            string[] dirsToLook = { "InDesign", "PA7", "." };
            // The "." entry scans the project folder itself, so its subfolders, including InDesign
            // and PA7 when present, are also tried as job folders and kept only if MigrationJob
            // marks them valid.
            foreach (string dir in dirsToLook)
            {
                string rootJobsDirectory = Path.Combine(projectDirectory, dir);
                if (Directory.Exists(rootJobsDirectory))
                {
                    var jobFolders = Directory.GetDirectories(rootJobsDirectory);
                    foreach (var jobFolder in jobFolders) {
                        MigrationJob migrationJob = new MigrationJob(jobFolder);
                        // Invalid folders are skipped without error, and PA7 jobs are left out,
                        // which also keeps GetDividerForCreatedType from seeing them.
                        if (migrationJob.IsValid && migrationJob.JobCreatedVersion != JobCreatedTypes.PA7)
                        {
                            Jobs.Add(new Tuple<JobCreatedTypes, MigrationJob>(migrationJob.JobCreatedVersion, migrationJob));
                        }

                    }
                }
            }

            // sort by creation version then by name alphabetically
            Jobs.Sort((x, y) =>
            {
                // Orders by the enum order of the created type first, then by job name ignoring
                // case, so within one type "alpha" comes before "Beta".
                if (x.Item1.CompareTo(y.Item1) != 0)
                    return x.Item1.CompareTo(y.Item1);
                return String.Compare(x.Item2.JobName, y.Item2.JobName, StringComparison.OrdinalIgnoreCase);
            });

            return Jobs;
        }

        private void JobComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Two catch layers: the inner one clears the job selection when reading the job fails,
            // and the outer one still guards the final CheckEnableMigrateButton call.
            DebugUtilities.CatchEventExceptions(() =>
            {
                if (OldJobComboBox.Items.Count == 0 || OldJobComboBox.SelectedItem == null || OldJobComboBox.SelectedItem.ToString().StartsWith("==============", StringComparison.Ordinal))
                {
                    // If we are deselecting, clear the selection field so we don't goof up later on.
                    return;
                }
                if (!DebugUtilities.CatchClickExceptions(() =>
                {
                string jobName = OldJobComboBox.Text;
                // make sure a job is selected
                if (String.IsNullOrEmpty(jobName))
                    return;


                // load jobspec from selected job to get version
                IniFile jobSpecs = new IniFile(((MigrationJob)OldJobComboBox.SelectedItem).JobSpecsPath);
                // The early return above ensures the selected item is a MigrationJob, not a
                // heading string, before it is cast for its JobSpecs path.
                jobSpecs.Load();
                // validity check is done when user populates jobComboBox

                // define the indesign version
                string version = jobSpecs.Read("TypesettingSpecs", "ppIDVersion");
                // A job missing either the InDesign version or the region is rejected with both an
                // English and a localized message.
                if (String.IsNullOrEmpty(version))
                {
                    throw new InvalidPADataException(String.Format("\"{0}\" is not a valid job because it doesn't have an InDesign version.", jobName), String.Format(NetLoc.Localizer.Str("\"{0}\" is not a valid job because it doesn't have an InDesign version."), jobName));
                }
                string region = jobSpecs.Read("TypesettingSpecs", "ppIDVersionRegion");
                if (String.IsNullOrEmpty(region))
                {
                    throw new InvalidPADataException(String.Format("\"{0}\" is not a valid job because it doesn't have an InDesign region.", jobName), String.Format(NetLoc.Localizer.Str("\"{0}\" is not a valid job because it doesn't have an InDesign region."), jobName));
                }

                // The job's own release is preselected when that exact version is installed,
                // otherwise the highest installed one; with no installed versions this step throws
                // and the catch path clears the job selection.
                selectedJobVersion = new IDApplicationVersion(version, region);

                // if the chosen job has a valid InDesign version installed on this computer, select it by default
                if (IDUtilities.GetAllInstalledIDVersions().Contains(selectedJobVersion))
                    IDVersionComboBox.SelectedItem = selectedJobVersion.ReleaseName;
                // otherwise just pick the highest version number
                else
                    IDVersionComboBox.SelectedItem = IDUtilities.GetAllInstalledIDVersions().Max().ReleaseName;
                // The suggested name replaces whatever the box held, since a new job means a new
                // source name.
                IDVersionComboBox.Enabled = true;

                // set job name selection
                NewJobTextBox.Text = GetUniqueNameForJob(jobName);  // default to no suffix, don't overwrite a user selection

            }))
                {
                    // Resetting the index re-enters this handler, which returns early because
                    // nothing is selected.
                    OldJobComboBox.SelectedIndex = -1;
                }
                // regardless of errors, update enable status
                CheckEnableMigrateButton();
            });
        }

        private void NewProjectComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
            {
                // Only Paratext 8/9 names are in this list, but the same guards keep a cleared
                // selection from doing anything.
                if (NewProjectComboBox.Items.Count == 0 || NewProjectComboBox.SelectedItem == null || NewProjectComboBox.SelectedItem.ToString().StartsWith("==============", StringComparison.Ordinal))
                {
                    // If we are deselecting, clear the selection field so we don't goof up later on.
                    return;
                }

                // suggest a job name if none has been entered
                if (String.IsNullOrEmpty(NewJobTextBox.Text))
                    NewJobTextBox.Text = GetUniqueNameForJob(OldJobComboBox.Text);  // default to no suffix, don't overwrite a user selection
                // The button check runs even when the name was kept, because the target project
                // itself is one of its inputs.
                CheckEnableMigrateButton();
            });
        }

        // Define a new job name by selecting the highest numbered duplicate for the source job
        string GetUniqueNameForJob(string job)
        {
            // Returns an empty name until both a target project and an old job are chosen, which
            // leaves the name box empty and Migrate disabled.
            if (this.NewProjectComboBox.SelectedIndex == -1 || OldJobComboBox.SelectedIndex == -1)
                return "";
            // The direct index works because NewProjectComboBox has no heading rows.
            var newScrText = pt8Projects[this.NewProjectComboBox.SelectedIndex];
            string suggestedName = job + "_PA7";
            int count = 1;
            // Tries "<job>_PA7" first, then "_PA7_1", "_PA7_2" and so on in the target project; if
            // Bible_PA7 and Bible_PA7_1 exist, Bible_PA7_2 is returned.
            while (Directory.Exists(PathUtilities.GetJobDirectory(newScrText, suggestedName)))
            {
                suggestedName = job + "_PA7_" + count.ToString();
                ++count;
            }

            return suggestedName;
        }

        private void CheckEnableMigrateButton()
        {
            // All five inputs must be set; a heading row left selected in ProjectComboBox still
            // counts, but the old-job list is empty then, so the button stays off.
            if (ProjectComboBox.SelectedIndex > -1 &&
                OldJobComboBox.SelectedIndex > -1 &&
                NewJobTextBox.Text.Length > 0 &&
                IDVersionComboBox.SelectedIndex > -1 &&
                NewProjectComboBox.SelectedIndex > -1)
                MigrateButton.Enabled = true;
            else
                MigrateButton.Enabled = false;
        }

        private void MigrateButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Hidden while copying, which can take long when documents are included.
                this.Hide();


                // Combines the chosen release name with the region read from the old job's
                // JobSpecs.
                var newIdVersion = new IDApplicationVersion(IDVersionComboBox.SelectedItem.ToString(), selectedJobVersion.IDRegion);

                var newScrText = pt8Projects[NewProjectComboBox.SelectedIndex];

                var newJobName = NewJobTextBox.Text;

                ErrorUtils.LogParameters($"ProjectComboBox.SelectedItem.ToString()", ProjectComboBox.SelectedItem.ToString(),
                    $"OldJobComboBox.SelectedItem.ToString()", OldJobComboBox.SelectedItem.ToString(),
                    $"newScrText.Name", newScrText.Name,
                    $"newJobName", newJobName,
                    $"targetVersion", newIdVersion,
                    $"uiMigrateDocumentsCheckBox.Checked", uiMigrateDocumentsCheckBox.Checked);

                // The last flag decides whether documents are copied as well, the slow option
                // offered by the check box.
                MigrationUtilities.CopyJobBetweenProjects(
                    (MigrationJob)OldJobComboBox.SelectedItem,
                    newScrText,
                    newJobName,
                    newIdVersion,
                    uiMigrateDocumentsCheckBox.Checked
                );


                // Saving the target project's guid makes Load preselect it the next time the form
                // opens.
                PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProject", newScrText.Settings.AnnotatedName);
                PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProjectGuid", newScrText.Guid.Id);
                PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", newJobName);

                UI.TestableMessageBox(
                    "Migration Successful",
                    NetLoc.Localizer.Str("Migration Successful"),
                    NetLoc.Localizer.Str("Job Migration"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information);
                // Closed only after the success message, so a failed copy never reaches this line.
                this.Close();
            });
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() => this.Close());
        }

        private void NewJobTextBox_TextChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => CheckEnableMigrateButton());
        }

        private void comboBoxIDVersion_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => CheckEnableMigrateButton());
        }
    }
}
