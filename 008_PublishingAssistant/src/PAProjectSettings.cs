/*
 * Stores a project's two GUID strings as XML through Memento, at a path that is either given
 * directly or derived from a ScrText. Loading by path throws when the file is absent. Loading by
 * project or job never fails for a missing or empty file; it builds a fresh instance whose two
 * GUIDs are both the project's current Guid. Save writes back to the path recorded by the
 * constructor or by Load.
 */
using System.IO;
using Paratext.Data;

using System;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.ViewModel;
using PublishingAssistant.Model;
using Paratext.Data.ProjectSettingsAccess;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    // This object is stored in a Memento on a ScrText as an XML object.
    // If you change any names in this object the program will not be able to find the class
    // to reconstruct the saved data.
    public class PAProjectSettings
    {
        #region ========================================= Member Data Variables =========================================

        public string OriginalProjectGuid;
        public string NewProjectGuid = null;

        /// <summary>
        /// Set by the path or project constructors, and reassigned by Load after reading, so that
        /// Save writes back to the file that was loaded.
        /// </summary>
        private string savePath;

        #endregion

        // Constructor
        public PAProjectSettings()
        {
        }

        public PAProjectSettings(ScrText project)
        {
            savePath = PathUtilities.GetPAProjectSettingsPath(project);
        }
        public PAProjectSettings(string path)
        {
            savePath = path;
        }

        public void Save()
        {
            Memento.SetXml(this, savePath);
        }

        #region =========================================== Static Methods ==========================================
        public static PAProjectSettings Load(string path)
        {
            // Unlike the project overload, a missing file is an error here rather than a reason to
            // build a fresh default.
            if (File.Exists(path) == false)
                throw new Exception("There is no file.");

            PAProjectSettings retVal = Memento.GetXml<PAProjectSettings>(path);
            retVal.savePath = path;
            return retVal;
        }

        private static PAProjectSettings Load(ScrText project)
        {
            string path = PathUtilities.GetPAProjectSettingsPath(project);
            PAProjectSettings retVal;
            if (File.Exists(path) == false)
            {
                retVal = new PAProjectSettings();
                retVal.OriginalProjectGuid = project.Settings.Guid;
                retVal.NewProjectGuid = project.Settings.Guid;
            }
            else
            {
                retVal = Memento.GetXml<PAProjectSettings>(path);
                // A file that reads back as null is treated like a missing one.
                if (retVal == null)
                {
                    retVal = new PAProjectSettings();
                    retVal.OriginalProjectGuid = project.Settings.Guid;
                    retVal.NewProjectGuid = project.Settings.Guid;
                }
            }

            retVal.savePath = path;
            return retVal;
        }

        public static PAProjectSettings Load(Job j)
        {
            return Load(j.ScrText);
        }

        /// <summary>
        /// For a project with no settings file, this returns the project's own current Guid.
        /// </summary>
        public static string GetProjectGuid(ScrText project)
        {
            return PAProjectSettings.Load(project).OriginalProjectGuid;
        }
        #endregion

    }
}
