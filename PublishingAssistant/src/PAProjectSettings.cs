/*
 * Keeps per-project settings, a file version and two project GUIDs, and stores them as XML through
 * Memento at a remembered save path. Objects come either from constructors that set the path or
 * from Load overloads that read the XML and then record the path, so a later Save writes back to
 * the same file. The ScrText load does not fail on a missing or empty file. In that case it builds
 * fresh version-1 settings in which both GUIDs equal the project's own GUID. The GUID getters
 * reload from disk on every call.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    public class PAProjectSettings
    {
        public int FileVersion;
        public HexId OriginalProjectGuid;
        public HexId NewProjectGuid;
        /// <summary>
        /// Neither the parameterless constructor nor XML deserialization sets this, so each Load
        /// assigns it after reading; Save has a target only once that has happened.
        /// </summary>
        private string savePath;

        public PAProjectSettings() {}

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

        /// <summary>
        /// Unlike the project-based overload, this throws when the file is absent instead of
        /// creating defaults.
        /// </summary>
        public static PAProjectSettings Load(string path)
        {
            if (!File.Exists(path))
            {
                throw new Exception("There is no file.");
            }

            var pDat = Memento.GetXml<PAProjectSettings>(path);
            pDat.savePath = path;
            return pDat;
        }

        /// <summary>
        /// A missing file and a file that Memento reads back as null get the same treatment: fresh
        /// version-1 settings whose two GUIDs are both the project's current GUID.
        /// </summary>
        private static PAProjectSettings Load(ScrText project)
        {
            PAProjectSettings CreateProjectSettings()
            {
                return new PAProjectSettings {  FileVersion = 1 };
            }

            string pSettingsPath = PathUtilities.GetPAProjectSettingsPath(project);

            PAProjectSettings pSettings;
            if (!File.Exists(pSettingsPath))
            {
                pSettings = CreateProjectSettings();
                pSettings.OriginalProjectGuid = project.Guid;
                pSettings.NewProjectGuid = project.Guid;
            }
            else
            {
                pSettings = Memento.GetXml<PAProjectSettings>(pSettingsPath);
                if (pSettings == null)
                {
                    pSettings = CreateProjectSettings();
                    pSettings.OriginalProjectGuid = project.Guid;
                    pSettings.NewProjectGuid = project.Guid;
                }
            }
            // Set on every branch, so settings created here are written to the project's settings
            // path when saved.
            pSettings.savePath = pSettingsPath;
            return pSettings;
        }

        public static PAProjectSettings Load(Job j)
        {
            return Load(j.ScrText);
        }
        public static HexId GetOriginalProjectGuid(ScrText project)
        {
            return Load(project).OriginalProjectGuid;
        }

        public static HexId GetNewProjectGuid(ScrText project)
        {
            return Load(project).NewProjectGuid;
        }
    }
}
