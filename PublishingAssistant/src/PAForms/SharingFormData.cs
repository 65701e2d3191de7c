/*
 * Holds one row of job-sharing data. The row is built either from a local SharedJob or from a
 * catalog entry with a project, in which case Job is null. SetFields derives the display state:
 * Status becomes HTML span markup with CSS classes, and the RemoteRepositoryError,
 * LocalRepositoryError, Changes and Archived flags are set from the job's repository checks.
 * Neither constructor sets jobCatalogItem, so a caller must assign it before SetFields for
 * Archived to reflect the catalog.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data;
using PtxUtils;
using NetLoc;
using PtxUtils.UI;

namespace PublishingAssistant.PAForms
{
    class SharingFormData
    {
        public SharedJob Job;
        public string ProjectName;
        public HexId ProjectGuid;
        public ScrText Project;
        public string JobName;
        public HexId JobGuid;
        /// <summary>
        /// This is set from outside the class and read only by SetFields, where it feeds Archived.
        /// </summary>
        public SharedJobCatalog jobCatalogItem;
        public string Status;
        public bool RemoteRepositoryError;
        public bool LocalRepositoryError;
        public bool Changes;
        public bool Archived;
        public string Administrator;
        /// <summary>
        /// For project "ABC" and job "Print" this gives "ABC \ Print". The verbatim escape is a
        /// single backslash with a space on each side.
        /// </summary>
        public string FriendlyName
        {
            get { return ProjectName + " \\ " + JobName; }
        }

        // These values are from fields in SharedJob
        public SharingFormData(SharedJob job)
        {
            Job = job;
            ProjectName = job.ScrText.Name;
            // The GUID comes from PAProjectSettings.GetOriginalProjectGuid instead of a field on
            // the job.
            ProjectGuid = PAProjectSettings.GetOriginalProjectGuid(job.ScrText);
            Project = job.ScrText;
            JobName = job.JobName;
            JobGuid = job.JobGuid;
            Administrator = job.JobPermissions.GetAdministrator();
        }

        // These fields are from the job catalog
        public SharingFormData(SharedJobCatalog catalogItem, Paratext.Data.ScrText project)
        {
            ProjectName = catalogItem.ProjectName;
            ProjectGuid = catalogItem.ProjectGuid;
            Project = project;
            JobName = catalogItem.JobName;
            JobGuid = catalogItem.JobGuid;
            Administrator = catalogItem.Administrator;
        }

        public void SetFields()
        {
            // A set, so a status label added twice appears only once in Status.
            var details = new HashSet<string>();
            if (Job != null)
            {
                // This is read only when DetectRepositoryProblems reports none of the three listed
                // problems. It stays false on every error path and every caught exception.
                bool remoteChanges = false;
                // Both flags are reset on each call, so a row refreshed after a repository
                // recovers does not keep an old error.
                RemoteRepositoryError = false;
                LocalRepositoryError = false;
                try
                {
                    var error = Job.DetectRepositoryProblems();
                    if (error == RepositoryErrorEnum.RemoteMissing)
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Remote Not found") + "</span>");
                        RemoteRepositoryError = true;
                    }
                    else if (error == RepositoryErrorEnum.LocalCorrupted)
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Local Corrupted") + "</span>");
                        LocalRepositoryError = true;
                    }
                    else if (error == RepositoryErrorEnum.LocalMissing)
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Local Not found") + "</span>");
                        LocalRepositoryError = true;
                    }
                    else
                        remoteChanges = Job.RemoteChanges;
                }
                catch (LibGit2Sharp.RepositoryNotFoundException ex)
                {
                    // Remote and local cases are told apart only by the exception message text.
                    if (ex.Message.Contains(@"Remote Repository"))
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Remote Not found") +
                            "</span>");
                        RemoteRepositoryError = true;
                    }
                    else
                    {
                        // An HResult equal to this value shows "Local Error", and any other value
                        // shows "Local Not found". In both cases LocalRepositoryError is set only
                        // when the message also contains "Local Repository".
                        if (ex.HResult == unchecked((int)0x80131500))
                        {
                            details.Add("<span class='status_error'>" +
                                Localizer.Str("Local Error") + "</span>");
                        }
                        else
                        {
                            details.Add("<span class='status_error'>" +
                                Localizer.Str("Local Not found") + "</span>");
                        }
                        if (ex.Message.Contains("Local Repository"))
                            LocalRepositoryError = true;
                    }
                }
                catch (LibGit2Sharp.LibGit2SharpException ex)
                {
                    ErrorUtils.LogException(ex);
                    // A message containing "404" shows "Remote Not found" but leaves
                    // RemoteRepositoryError false, so local changes are still queried below. Any
                    // other git error sets the flag.
                    if (ex.Message.Contains("404"))
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Remote Not found") + "</span>");
                    }
                    else
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Remote Error") + "</span>");
                        RemoteRepositoryError = true;
                    }
                }
                catch (Paratext.Data.HttpException ex)
                {
                    ErrorUtils.LogException(ex);
                    // This mirrors the git branch: a "404: NotFound" prefix, matched without
                    // regard to case, labels the row without setting the remote error flag.
                    if (ex.Message.StartsWith("404: NotFound", StringComparison.OrdinalIgnoreCase))
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Remote Not found") + "</span>");
                    }
                    else
                    {
                        details.Add("<span class='status_error'>" +
                            Localizer.Str("Remote Error") + "</span>");
                        RemoteRepositoryError = true;
                    }
                }

                if (remoteChanges)
                {
                    details.Add("<span class='status_remote'>" +
                        Localizer.Str("Remote") + "</span>");
                }
                // The && short-circuits, so Job.LocalChanges is not queried once either error flag
                // is set.
                bool localChanges = !RemoteRepositoryError && !LocalRepositoryError && Job.LocalChanges;
                if (localChanges)
                {
                    details.Add("<span class='status_local'>" +
                        Localizer.Str("Local") + "</span>");
                }
                Changes = remoteChanges || localChanges;
                // With no errors and no changes in either direction, Status becomes "<span
                // class='status_none'>None</span>" in English.
                if (!details.Any())
                {
                    details.Add("<span class='status_none'>" +
                        Localizer.Str("None") + "</span>");
                }
                // Labels are concatenated with no separator, so the styling depends on the CSS
                // classes, not on the text between them.
                Status = string.Join("", details);
            }
            else
            {
                // A catalog-only row has no local job and shows "New". Its error flags keep
                // whatever values they already had.
                Status = "<span class='status_new'>" +
                Localizer.Str("New") + "</span>";
                Changes = false;
            }
            // This runs for both branches and is false whenever jobCatalogItem has not been
            // assigned.
            Archived = jobCatalogItem != null && jobCatalogItem.Archived;
        }

        public override string ToString()
        {
            // Uses the job's FriendlyName when a local job exists, else this row's ProjectName \ JobName.
            return Job != null ? Job.FriendlyName : FriendlyName;
        }
    }
}
