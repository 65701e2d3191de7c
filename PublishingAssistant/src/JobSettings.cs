/*
 * Loads, upgrades and saves per-job settings kept as XML through Memento. Load reads the file if
 * it exists and builds fresh defaults when the file is missing, reads as null or throws
 * CorruptXMLException. It then runs version steps in order that raise FileVersion one stage at a
 * time up to 8, and fills any missing Development flags. Load also stores the path that Save
 * writes back to, so Save expects an instance returned by Load. GetDevelopmentOption reads the
 * string flags that Load made sure exist.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml.Serialization;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    /// <summary>This class mirrors JobSettings.xml, which holds all the per-job settings.</summary>
    public class JobSettings
    {
        public int FileVersion;
        public HexId JobGuid;
        /// <summary>
        /// From version 8 these values are copied by the enum's name into WarningResponses2.
        /// </summary>
        public SerializableDictionary<WarningForm.WarningKey, string> WarningResponses;     // Obsolete in FileVersion >= 8
        public string ObjectStylesMasterDocTime;
        public string TemplateTime;
        public string TemplateName;                                         // Obsolete in FileVersion >= 4
        public HexId OriginalProjectGuid;
        public SerializableDictionary<string, string> Development;
        /// <summary>
        /// From version 8 these values are copied by the enum's name, as "True"/"False" text, into
        /// Development.
        /// </summary>
        public SerializableDictionary<DevelopmentOption, bool> DevelopmentOptions; // Obsolete in FileVersion >= 8
        public SerializableDictionary<string, string> WarningResponses2;

        // Save path for saving the state of what's in this object
        private string savePath;

        public JobSettings()
        {
            // Create a new Guid upon construction. This will be overwritten when loading an xml file
            NewGuid();
        }

        // Save in the default location
        public void Save()
        {
            // Runs only in debug builds, and calls Contains on savePath, so savePath must already
            // be set by Load.
            System.Diagnostics.Debug.Assert(savePath.Contains("PublishingAssistant") && 
                savePath.Contains("JobSettings.xml")  && 
                (savePath.Contains("MasterRepository") || savePath.Contains("Specs")));

            Memento.SetXml(this, savePath);
        }

        // Load from the job's folder
        public static JobSettings Load(Job j)
        {
            // Passing false for global makes the original project guid come from the job's project
            // folder rather than zero.
            return Load(Path.Combine(j.JobDirectory, PathUtilities.JOB_SETTINGS_FILE), false);
        }

        // Load from specified location
        public static JobSettings Load(string path, bool global)
        {
            // Tries each source in turn: zero for global settings, then the project's PA settings
            // file, then the Guid element in the project's Settings.xml, then a "Dummy" folder
            // name, then a Specs ini file; if none applies it throws NotSupportedException. It is
            // only called when defaults are created or a file below version 4 is upgraded.
            HexId GetOriginalProjectGuid()
            {
                if (global)
                {
                    return HexId.FromInt(0);
                }

                var pp = new PathPieces(path, false);
                var ppPath = PathUtilities.GetPAProjectSettingsPath(pp);

                if (File.Exists(ppPath))
                {
                    return PAProjectSettings.Load(ppPath).OriginalProjectGuid;
                }

                var settingsFile = Path.Combine(pp.ProjectDirectory, "Settings.xml");
                if (File.Exists(settingsFile))
                {
                    return HexId.FromStr(Regex.Match(File.ReadAllText(settingsFile), "<Guid>([^<]*)</Guid>").Groups[1].Value);
                }
                else if (pp.ProjectSubdirectory.StartsWith("Dummy", StringComparison.Ordinal) && pp.ProjectSubdirectory.Length > 10)
                {
                    // The length check needs more than five characters after "Dummy"; for
                    // "Dummy1a2b3c" (length 11) the text "1a2b3c" is parsed as the id.
                    return HexId.FromStr(pp.ProjectSubdirectory.Substring("Dummy".Length));
                }
                else if (path.EndsWith(Path.Combine("Specs", "JobSettings.xml"), StringComparison.Ordinal) && path.Contains("PublishingAssistant"))
                {
                    // Path could be one of our weird "fake" projects like 17a4.1/SpecSheetPlugin/MTtestingSSP/proj/PublishingAssistant/LAA.1/MasterRepository/Local/Settings/Specs/JobSettings.xml
                    var ini = new IniFile(path.Replace("JobSettings.xml", "JobSpecs.ini"));
                    ini.Load();
                    // Reads ppProjectGuid from the TypesettingSpecs section of the JobSpecs.ini
                    // stored beside this JobSettings.xml.
                    return HexId.FromStr(ini.Read("TypesettingSpecs", "ppProjectGuid"));
                }
                else
                {
                    throw new NotSupportedException();
                }
            }

            JobSettings CreateJobSettings()
            {
                // Defaults start at FileVersion 8, so a new instance skips every upgrade step and
                // DevelopmentOptions stays null; the default flags are added later into
                // Development. Times are the earliest DateTime in round-trip ("O") text.
                var js = new JobSettings
                {
                    FileVersion = 8,
                    WarningResponses = new SerializableDictionary<WarningForm.WarningKey, string>(),

                    ObjectStylesMasterDocTime = DateTime.MinValue.ToString("O"),
                    TemplateTime = DateTime.MinValue.ToString("O"),

                    OriginalProjectGuid = GetOriginalProjectGuid(),

                    Development = new SerializableDictionary<string, string>(),
                    WarningResponses2 = new SerializableDictionary<string, string>(),
                };
                return js;
            }

            JobSettings jobSettings;

            // Only CorruptXMLException is caught and replaced with defaults. Other exceptions,
            // including NotSupportedException from CreateJobSettings, reach the caller.
            try
            {
                if (File.Exists(path))
                {
                    jobSettings = Memento.GetXml<JobSettings>(path) ?? CreateJobSettings();
                }
                else
                {
                    jobSettings = CreateJobSettings();
                }
            }
            catch (CorruptXMLException e)
            {
                ErrorUtils.LogException(e);
                jobSettings = CreateJobSettings();
            }

            // Each step checks for a version below n and sets it to n, so an old file runs every
            // later step in order; a version-5 file runs steps 6, 7 and 8.
            if (jobSettings.FileVersion < 3)
            {
                jobSettings.ObjectStylesMasterDocTime = DateTime.MinValue.ToString("O");
                jobSettings.FileVersion = 3;
            }

            if (jobSettings.FileVersion < 4)
            {
                jobSettings.OriginalProjectGuid = GetOriginalProjectGuid();
                jobSettings.FileVersion = 4;
            }

            if (jobSettings.FileVersion < 5)
            {
                // This step only raises the version number.
                jobSettings.FileVersion = 5;
            }

            if (jobSettings.FileVersion < 6)
            {
                jobSettings.FileVersion = 6;
                if (jobSettings.Development == null)
                    jobSettings.Development = new SerializableDictionary<string, string>();

                if (jobSettings.DevelopmentOptions == null)
                    jobSettings.DevelopmentOptions = new SerializableDictionary<DevelopmentOption, bool>();

                // Moves an older string value into the typed dictionary; bool.Parse throws
                // FormatException if the stored text is not a boolean.
                if (jobSettings.Development.TryGetValue(nameof(DevelopmentOption.MoveDiglotBodyFrameBottoms), out var old))
                {
                    jobSettings.DevelopmentOptions[DevelopmentOption.MoveDiglotBodyFrameBottoms] = bool.Parse(old);
                }
                else
                {
                    jobSettings.DevelopmentOptions[DevelopmentOption.MoveDiglotBodyFrameBottoms] = true;
                }

                // Disabled by default
                jobSettings.DevelopmentOptions[DevelopmentOption.AdvanceAfterSuccessfulValidate] = false;
            }

            if (jobSettings.FileVersion < 7)
            {
                // Resets TemplateTime to the earliest DateTime, as new settings do.
                jobSettings.TemplateTime = DateTime.MinValue.ToString("O");
                jobSettings.FileVersion = 7;
            }

            // This step sets FileVersion to 8, so a file saved at a lower version runs it
            // once. It only copies values that exist, so repeats add nothing new.
            if (jobSettings.FileVersion < 8)
            {
                jobSettings.FileVersion = 8;
                if (jobSettings.Development == null)
                    jobSettings.Development = new SerializableDictionary<string, string>();

                if (jobSettings.DevelopmentOptions == null)
                    jobSettings.DevelopmentOptions = new SerializableDictionary<DevelopmentOption, bool>();

                // Overwrites any Development entry with the same name. For example,
                // DevelopmentOptions[SkipNoteFrameResize] = true becomes
                // Development["SkipNoteFrameResize"] = "True".
                foreach (var key in  (DevelopmentOption[]) Enum.GetValues(typeof(DevelopmentOption)))
                {
                    if (jobSettings.DevelopmentOptions.TryGetValue(key, out var old))
                        jobSettings.Development[key.ToString()] = old.ToString();
                }

                if (jobSettings.WarningResponses == null)
                    jobSettings.WarningResponses = new SerializableDictionary<WarningForm.WarningKey, string>();
                
                if (jobSettings.WarningResponses2 == null)
                    jobSettings.WarningResponses2 = new SerializableDictionary<string, string>();

                // Only keys that are present are copied, with the enum name as the new string key.
                foreach (var key in (WarningForm.WarningKey[]) Enum.GetValues(typeof(WarningForm.WarningKey)))
                {
                    if (jobSettings.WarningResponses.TryGetValue(key, out var old))
                        jobSettings.WarningResponses2[key.ToString()] = old;
                }
            }

            // Ensure the dictionary methods work after a fresh load. Only happens on a new xml
            if (jobSettings.WarningResponses2 == null)
            {
                jobSettings.WarningResponses2 = new SerializableDictionary<string, string>();
            }

            // This is null only when a file that is already at version 8 has no Development
            // element.
            if (jobSettings.Development == null)
            {
                jobSettings.Development = new SerializableDictionary<string, string>();
            }

            // Ensure the development options all exist
            if (!jobSettings.Development.ContainsKey(nameof(DevelopmentOption.MoveDiglotBodyFrameBottoms)))
            {
                // Missing flags get defaults and existing values are never replaced:
                // MoveDiglotBodyFrameBottoms is "True" and the other four are "False".
                jobSettings.Development[nameof(DevelopmentOption.MoveDiglotBodyFrameBottoms)] = true.ToString();
            }

            if (!jobSettings.Development.ContainsKey(nameof(DevelopmentOption.AdvanceAfterSuccessfulValidate)))
            {
                jobSettings.Development[nameof(DevelopmentOption.AdvanceAfterSuccessfulValidate)] = false.ToString();
            }

            if (!jobSettings.Development.ContainsKey(nameof(DevelopmentOption.CreateTextFrameTextVariables)))
            {
                jobSettings.Development[nameof(DevelopmentOption.CreateTextFrameTextVariables)] = false.ToString();
            }

            if (!jobSettings.Development.ContainsKey(nameof(DevelopmentOption.UseTextFrameVariablesForHeaders)))
            {
                jobSettings.Development[nameof(DevelopmentOption.UseTextFrameVariablesForHeaders)] = false.ToString();
            }

            if (!jobSettings.Development.ContainsKey(nameof(DevelopmentOption.SkipNoteFrameResize)))
            {
                jobSettings.Development[nameof(DevelopmentOption.SkipNoteFrameResize)] = false.ToString();
            }

            // Runs after the defaults so the key is present. Turning on header variables forces
            // CreateTextFrameTextVariables on, because headers rely on those variables existing.
            if (bool.Parse(jobSettings.Development[nameof(DevelopmentOption.UseTextFrameVariablesForHeaders)]))
            {
                jobSettings.Development[nameof(DevelopmentOption.CreateTextFrameTextVariables)] = true.ToString();
            }

            // Set on every path, including fallback defaults, so Save writes to the same file that
            // Load tried to read.
            jobSettings.savePath = path;

            return jobSettings;
        }

        /// <summary>Make a new random guid.</summary>
        public void NewGuid()
        {
            JobGuid = HexId.CreateNew();
        }

        public bool GetDevelopmentOption(DevelopmentOption key)
        {
            // The key is the enum name, as Load stores it. This relies on Load having added
            // entries for the five options it fills.
            return bool.Parse(Development[key.ToString()]);
        }
    }
}
