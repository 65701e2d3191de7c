/*
 * Loads, fills in and saves a print job's typesetting specs, kept as key/value pairs in the
 * "TypesettingSpecs" section of an ini file. The constructor either creates that section fresh or
 * loads the existing file. GetSavedSpecs copies the section into a NameValueCollection and derives
 * the project name and guid. When the concordance spec is on, it overlays concordance and names
 * settings from the project, then fills defaults and passes the result to
 * BreakingChanges.ResetMissingValues. SaveSpecs writes every pair back and saves. SetValue, unlike
 * SaveSpecs, does not call SaveIni.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using JetBrains.Annotations;
using Paratext.Data;
using PtxUtils;
using SIL.Scripture;

namespace PublishingAssistant
{
    public class JobSpecs
    {
        private readonly string jobName;
        private readonly IniFile paIniFile;
        private readonly ScrText scrText;

        public JobSpecs(string jobName, ScrText scrText, bool createNew, string jobSpecsFilename = "")
        {
            this.jobName = jobName;
            this.scrText = scrText;
            // With no file name given, the path is built from the project directory, e.g. project
            // folder "C:\Proj" and job "Bible" give "C:\Proj\InDesign\Bible\JobSpecs5.ini".
            if (jobSpecsFilename == "")
                jobSpecsFilename = Path.Combine(scrText.Directory, "InDesign", jobName, "JobSpecs5.ini");

            paIniFile = new IniFile(jobSpecsFilename);
            // createNew picks between starting a new "TypesettingSpecs" section and reading the
            // existing file.
            if (createNew)
                paIniFile.Create("TypesettingSpecs");
            else
                paIniFile.Load();
        }

        public NameValueCollection GetSavedSpecs()
        {
            var vrs = GetPA3SavedSpecs();

            // The match is exact and case-sensitive, so "yes" or "YES" skips the overlay.
            if (vrs.Get("ppConcordance") == "Yes")
                AddConcNISpecsFromSSF(vrs);

            // Set some defaults
            if (String.IsNullOrEmpty(vrs.Get("ppNumberOfColumns")))
                vrs["ppNumberOfColumns"] = "1";
            // This runs after the column default above, so when both keys are missing the
            // concordance column count also becomes "1".
            if (String.IsNullOrEmpty(vrs.Get("ppConcNumberOfColumns")))
                vrs["ppConcNumberOfColumns"] = vrs.Get("ppNumberOfColumns");
            if (String.IsNullOrEmpty(vrs.Get("ppColumnGutter")))
                vrs["ppColumnGutter"] = "0";
            if (string.IsNullOrEmpty(vrs.Get("changesPath")))
                vrs["changesPath"] = Path.Combine(scrText.Directory, "InDesign", jobName);
            if (string.IsNullOrEmpty(vrs.Get("FootnoteCallers")))
                vrs["FootnoteCallers"] = scrText.Language.FootnoteCallers;
            if (string.IsNullOrEmpty(vrs.Get("CrossReferenceCallers")))
                vrs["CrossReferenceCallers"] = scrText.Language.CrossReferenceCallers;

            // fix ppFnoteNumbering specs
            if (!string.IsNullOrEmpty(vrs.Get("ppFnoteNumbering")) 
                && string.IsNullOrEmpty(vrs.Get("ppEFnoteNumbering")))
            {
                // Copied only when ppEFnoteNumbering is empty, so an existing value is never
                // overwritten.
                vrs["ppEFnoteNumbering"] = vrs.Get("ppFnoteNumbering");
            }

            // Preset NewHeadingDefault if upgrading from PA40
            if (string.IsNullOrEmpty(vrs.Get("newHeadingDefault")))
            {
                vrs["newHeadingDefault"] = "No";
            }

            // This is called last, so it sees every default filled in above.
            BreakingChanges.ResetMissingValues(vrs);

            return vrs;
        }

        public void SaveIni()
        {
            paIniFile.Save();
        }

        public void SaveSpecs(NameValueCollection vrs)
        {
            // Each key is written through the indexed getter, so a key holding several values is
            // saved as one comma-joined string.
            for (int i = 0; i < vrs.Count; i++)
                paIniFile.Write("TypesettingSpecs", vrs.GetKey(i), vrs[i]);
            SaveIni();
        }

        public string GetValue(string key)
        {
            // Passes an empty default for keys that are not in the section.
            return paIniFile.Read("TypesettingSpecs", key, "");
        }

        public void SetValue(string key, string value)
        {
            paIniFile.Write("TypesettingSpecs", key, value);
        }

        private NameValueCollection GetPA3SavedSpecs()
        {
            // read the specs from the ini file
            var vrs = new NameValueCollection();
            // Copies the section key by key. For supporters the stored ppJobFolder is replaced by
            // the path built from the current project directory and job name.
            foreach (var kvp in paIniFile.ReadSection("TypesettingSpecs"))
            {
                if (PADeveloper.IsSupporter && kvp.Key == "ppJobFolder")
                    vrs["ppJobFolder"] = Path.Combine(scrText.Directory, "InDesign", jobName);
                else
                    vrs[kvp.Key] = kvp.Value;
            }

            // A missing ppProjectName is taken from the "Project" key when that key exists. This
            // must run before the guid step below, which looks up the project by ppProjectName.
            if (vrs.AllKeys.All(s => s != "ppProjectName"))
            {
                if (vrs.AllKeys.Any(s => s == "Project"))
                    vrs["ppProjectName"] = vrs["Project"];
            }

            if (vrs.AllKeys.All(s => s != "ppProjectGuid"))
            {
                if (vrs.AllKeys.Any(s => s == "ppProjectName"))
                    vrs["ppProjectGuid"] = ScrTextCollection.Get(vrs["ppProjectName"], false, false).Settings.Guid;
            }
            return vrs;
        }

        private void AddConcNISpecsFromSSF(NameValueCollection vrs)
        {
            // Reloads the project first, so the settings read below come from the reloaded project
            // rather than a cached copy.
            scrText.Reload(true, /*skipEditedNotification:*/false);

            // Each value read here replaces any value from the ini file. A setting missing from
            // the project becomes "".
            vrs["ppConcBookChapterWidth"] = scrText.Settings.GetSetting("ppConcBookChapterWidth", "");
            vrs["ppConcColWidth"] = scrText.Settings.GetSetting("ppConcColWidth", "");
            vrs["ppConcFontName"] = scrText.Settings.GetSetting("ppConcFontName", "");
            vrs["ppConcFontSize"] = scrText.Settings.GetSetting("ppConcFontSize", "");
            vrs["ppConcRefWidth"] = scrText.Settings.GetSetting("ppConcRefWidth", "");
            vrs["ppConcChapterFormatBold"] = scrText.Settings.GetSetting("ppConcChapterFormatBold", "");
            vrs["ppConcChapterVerseSeparator"] = scrText.Settings.GetSetting("ppConcChapterVerseSeparator", "");
            vrs["ppConcDescriptionInclude"] = scrText.Settings.GetSetting("ppConcDescriptionInclude", "");
            vrs["ppConcDescriptionNextLine"] = scrText.Settings.GetSetting("ppConcDescriptionNextLine", "");
            vrs["ppConcDescriptionIndent"] = scrText.Settings.GetSetting("ppConcDescriptionIndent", "");
            vrs["ppConcDescriptionItalic"] = scrText.Settings.GetSetting("ppConcDescriptionItalic", "");
            vrs["ppConcSeesInclude"] = scrText.Settings.GetSetting("ppConcSeesInclude", "");
            vrs["ppConcSeesNextLine"] = scrText.Settings.GetSetting("ppConcSeesNextLine", "");

            // The names-index settings are copied the same way, one key each, using the same name
            // in both places.
            vrs["ppNamesChapterFormatBold"] = scrText.Settings.GetSetting("ppNamesChapterFormatBold", "");
            vrs["ppNamesChapterVerseSeparator"] = scrText.Settings.GetSetting("ppNamesChapterVerseSeparator", "");
            vrs["ppNamesCol1Width"] = scrText.Settings.GetSetting("ppNamesCol1Width", "");
            vrs["ppNamesCol2Width"] = scrText.Settings.GetSetting("ppNamesCol2Width", "");
            vrs["ppNamesCol3Width"] = scrText.Settings.GetSetting("ppNamesCol3Width", "");
            vrs["ppNamesFontName"] = scrText.Settings.GetSetting("ppNamesFontName", "");
            vrs["ppNamesFontSize"] = scrText.Settings.GetSetting("ppNamesFontSize", "");
            vrs["ppNamesMultiplierPrefix"] = scrText.Settings.GetSetting("ppNamesMultiplierPrefix", "");
            vrs["ppNamesRepeatBookNames"] = scrText.Settings.GetSetting("ppNamesRepeatBookNames", "");
            vrs["ppNamesDescriptionInclude"] = scrText.Settings.GetSetting("ppNamesDescriptionInclude", "");
            vrs["ppNamesDescriptionIndent"] = scrText.Settings.GetSetting("ppNamesDescriptionIndent", "");
            vrs["ppNamesDescriptionItalic"] = scrText.Settings.GetSetting("ppNamesDescriptionItalic", "");
            vrs["ppNamesDescriptionNextLine"] = scrText.Settings.GetSetting("ppNamesDescriptionNextLine", "");
            vrs["ppNamesDescriptiveFont"] = scrText.Settings.GetSetting("ppNamesDescriptiveFont", "");
            vrs["ppNamesDescriptionBasedOn"] = scrText.Settings.GetSetting("ppNamesDescriptionBasedOn", "");
            vrs["ppNamesSeesInclude"] = scrText.Settings.GetSetting("ppNamesSeesInclude", "");
            vrs["ppNamesSeesNextLine"] = scrText.Settings.GetSetting("ppNamesSeesNextLine", "");
        }

        public enum HeaderContentsEnum
        {
            Unused = -1,
            None = 0,
            PageNumber = 1,
            ChapterRefRange = 2,
            ChapterRefFirst = 3,
            ChapterRefLast = 4,
            ChapterVerseRefRange = 5,
            ChapterVerseRefFirst = 6,
            ChapterVerseRefLast = 7,
            /// <summary>
            /// UsedImplicitly marks these members as used even though no code names them, so they
            /// are not flagged as unused.
            /// </summary>
            [UsedImplicitly] UserDefinedFirst = 8,
            [UsedImplicitly] UserDefinedLast = 9,
            PartialVerseYes = 10,
            PartialVerseNo = 11,
        }

        public enum NoteRenumberingOptions
        {
            Original = 0,
            Book = 1,
            Chapter = 2,
            Page = 3
        }

        /// <summary>
        /// What to do with libraries from PA4.0-beta-002 and earlier
        /// </summary>
        public enum PA40UpgradeToLibrariesTypes
        {
            DoNotKnow = 0,
            DoNotUpgrade = 1,
            AlwaysUpgrade = 2
        }
    }
}
