using System;
using System.Collections.Generic;
using JetBrains.Annotations;
using Paratext.Data;
using PtxUtils;

namespace PublishingAssistant
{
    // This class holds information about a shared job that is meant to be available to the job manager. It combines information
    // from the job and the project. The job manager builds a list of these, solely so that we don't have to loop through all the
    // projects to build the list whenever the job manager needs its list. We can thus cache these.
    public sealed class SharedJobCatalog
    {
        public string ProjectName;
        public HexId ProjectGuid;
        public string JobName;
        public string JobUniqueMD5;
        public HexId JobGuid;
        public string IDRelease;
        public string IDRegion;
        public string PADataVersion;
        public string PAProgramVersion;
        public bool Archived;

        public string Administrator;
        public List<string> Users;
        public string RepositoryName;

        // Dummy constructor for deserialization.
        public SharedJobCatalog()
        {
        }

        /// <summary>
        /// Takes the users list as passed; it is not copied, so later changes to that list show up
        /// here. The administrator comes from the job's permissions.
        /// </summary>
        public SharedJobCatalog(SharedJob job, List<string> users)
        {
            ProjectName = job.ScrText.Name;
            ProjectGuid = job.ScrText.Guid;
            JobName = job.JobName;
            JobUniqueMD5 = job.GetMD5LookupHash();
            JobGuid = job.JobGuid;
            Users = users;
            IDRelease = job.IDRelease;
            IDRegion = job.IDRegion;
            PADataVersion = job.PADataVersion;
            PAProgramVersion = job.PAProgramVersion;
            Administrator = job.JobPermissions.GetAdministrator();
            RepositoryName = job.RepositoryName;
        }

        /// <summary>
        /// Example: project "ABC" and job "Main" give "ABC \ Main".
        /// </summary>
        public string FriendlyName => ProjectName + " \\ " + JobName;

        public override string ToString() => FriendlyName;
    }
}
