using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Paratext.Data.Users;
using PtxUtils;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant
{
    /// <summary>Permissions for one user. Currently they only have access to a range of books.</summary>
    public class JobPermission
    {
        public JobRoles Role;
        /// <summary>
        /// Null until set; AddUser always supplies an empty BookSet.
        /// </summary>
        public BookSet EditableBooks = null;
        public JobPermission Clone()
        {
            return new JobPermission
            {
                Role = Role,
                EditableBooks = new BookSet(EditableBooks)
            };
        }
    }

    /// <summary>This object mirrors Permissions.xml, which holds a dictionary manaing permissions for each user in the shared project.</summary>
    public class JobPermissions
    {
        /// <summary>
        /// Set to 1 only for a newly created permissions file; a loaded file keeps whatever version
        /// it stored.
        /// </summary>
        public int FileVersion;
        public SerializableDictionary<string, JobPermission> Permissions;

        // Save path for saving the state of what's in this object
        private string savePath;

        public JobPermissions()
        {
            Permissions = new SerializableDictionary<string, JobPermission>();
        }

        /// <summary>
        /// Any entry at all marks the job as shared, whatever the roles.
        /// </summary>
        public bool IsSendReceivable
        {
            get { return Permissions.Count > 0; }
        }

        public bool IsSendReceivableByUser
        {
            // Keyed by the registered Paratext user name, so a renamed user no longer matches.
            get { return Permissions.ContainsKey(RegistrationInfo.DefaultUser.Name); }
        }

        /// <summary>Save the class in its default location.</summary>
        public void Save()
        {
            // Only a loaded instance or its clone has a save path; a directly constructed instance
            // has none.
            System.Diagnostics.Debug.Assert(savePath.Contains("PublishingAssistant") && savePath.Contains("Permissions.xml"));

            Memento.SetXml(this, savePath);
        }

        /// <summary>Load the class from its standard location.</summary>
        public static JobPermissions Load(SharedJob j)
        {
            return Load(PathUtilities.GetJobPermissionsPath(j.ScrText, j.JobName));
        }

        /// <summary>Load the class from the specified location.</summary>
        public static JobPermissions Load(string jobPermissionsPath)
        {
            JobPermissions CreateJobPermissions()
            {
                var jp = new JobPermissions
                {
                    FileVersion = 1,
                };
                return jp;
            }

            var path = jobPermissionsPath;
            JobPermissions jobPermissions;

            if (File.Exists(path))
            {
                // An unreadable or empty file falls back to fresh defaults instead of failing the
                // load.
                jobPermissions = Memento.GetXml<JobPermissions>(path) ?? CreateJobPermissions();
            }
            else
            {
                jobPermissions = CreateJobPermissions();
            }

            // Set on every path so Save writes back where the permissions were read from.
            jobPermissions.savePath = path;

            return jobPermissions;
        }

        /// <summary>Return a deep clone of this class instance.</summary>
        public JobPermissions Clone()
        {
            // FileVersion is not copied, so a clone saves with version 0.
            var jobPermissions = new JobPermissions
            {
                savePath = savePath,
                Permissions = new SerializableDictionary<string, JobPermission>(),
            };
            foreach (KeyValuePair<string, JobPermission> kvp in Permissions)
            {
                jobPermissions.Permissions[kvp.Key] = kvp.Value.Clone();
            }
            return jobPermissions;
        }

        /// <summary>Update the job permissions for a user.</summary>
        public void ChangeRole(string userName, JobRoles role)
        {
            // Changing someone to administrator results in making the user the administrator
            if (role == JobRoles.Administrator)
            {
                SetNewAdministrator(userName);
                return;
            }
            else if (role == JobRoles.Observer)
            {
                var admin = GetAdministrator();

                // When making someone an observer, all their editable books become administrator editable
                foreach (int id in Permissions[userName].EditableBooks.SelectedBookNumbers)
                {
                    Permissions[userName].EditableBooks.Remove(id);
                    Permissions[admin].EditableBooks.Add(id);
                }

                Permissions[userName].Role = role;
            }
            else
            {
                Permissions[userName].Role = role;
            }
        }

        /// <summary>Make the specified user an administrator, and everyone else typesetters.</summary>
        public void SetNewAdministrator(string newAdmin)
        {
            // A null name or the current administrator leaves every role unchanged.
            if (newAdmin == GetAdministrator() || newAdmin == null)
                return;

            // Demotes every other administrator so at most one remains. If the new name has no
            // entry, the old administrator is still demoted and none is left.
            foreach (KeyValuePair<string, JobPermission> kvp in Permissions)
            {
                if (kvp.Key == newAdmin)
                {
                    kvp.Value.Role = JobRoles.Administrator;
                }
                if (kvp.Key != newAdmin && kvp.Value.Role == JobRoles.Administrator)
                {
                    kvp.Value.Role = JobRoles.Typesetter;
                }
            }
        }

        /// <summary>Return the permissions for the current user.</summary>
        public JobPermission MyPermissions()
        {
            // Null when the current user has no entry, for example in a job that is not shared.
            return Permissions.ContainsKey(RegistrationInfo.DefaultUser.Name) ? Permissions[RegistrationInfo.DefaultUser.Name] : null;
        }

        /// <summary>Check whether the specified user is the administrator.</summary>
        public bool IsAdministrator(string userName)
        {
            return Permissions.ContainsKey(userName) && (Permissions[userName].Role == JobRoles.Administrator);
        }

        /// <summary>Check whether the current user is the administrator.</summary>
        public bool IsAdministrator()
        {
            return IsAdministrator(RegistrationInfo.DefaultUser.Name);
        }

        /// <summary>Return the current job administrator.</summary>
        public string GetAdministrator()
        {
            // Null when nobody holds the administrator role.
            return Permissions.FirstOrDefault(x => x.Value.Role == JobRoles.Administrator).Key;
        }

        /// <summary>Return what books the specified user is allowed to edit.</summary>
        public List<string> GetOwnedBooks(string user)
        {
            // Throws for a user with no entry.
            return Permissions[user].EditableBooks.SelectedBookIds.ToList();
        }

        /// <summary>Return the user that is supposed to perform the specified change.</summary>
        public string GetEditor(SharedChangeInformation information)
        {
            // Not a document? Assign it to the admin for safety
            if (information.SetType != SharedSetType.Document)
            {
                return GetAdministrator();
            }

            // Find the user that is responsible for the edited book
            foreach (var user in Permissions.Keys)
            {
                // Takes the three characters after the first two of the set name as the book id,
                // so the name must be at least five characters long.
                if (GetOwnedBooks(user).Contains(information.SetName.Substring(2, 3)))
                {
                    return user;
                }
            }

            // No user could be found to blame for this book! Should not be possible
            return "None";
        }

        /// <summary>Add a new user with default permission to the permissions, with observer role and no books.</summary>
        public void AddUser(string newUser)
        {
            var permission = new JobPermission
            {
                EditableBooks = new BookSet(),
                Role = JobRoles.Observer
            };
            Permissions[newUser] = permission;
        }
    }
}
