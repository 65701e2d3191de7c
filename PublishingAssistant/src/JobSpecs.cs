/*
 * Reads and writes a job's typesetting settings, kept in the "TypesettingSpecs" section of an ini
 * file whose path comes from the project and job name unless an explicit file is given.
 * GetSavedSpecs loads that section into a dictionary and refuses it as corrupted when it holds
 * fewer than 20 entries. It can then merge concordance and names settings from the project's own
 * settings, and it applies one-time migrations, each gated by a BreakingChanges flag that it sets
 * once done. The migrations change only the returned dictionary; SaveSpecs writes a dictionary
 * back and saves the file. GetSecondaryJobSpecs opens the paired job of a diglot.
 */
using InDesign;
using NetLoc;
using PtxUtils;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows;
using static PublishingAssistant.Utilities.PathUtilities;

namespace PublishingAssistant
{
	public class JobSpecs
	{
		private readonly string jobName;
		private readonly IniFile paIniFile;
		private readonly Paratext.Data.ScrText scrText;

		/// <summary>
		/// An empty jobSpecsFilename selects the derived path. With createNew the section is
		/// created and nothing is loaded. Otherwise the file must already exist, or an
		/// InvalidPADataException is thrown carrying both an English and a localized message.
		/// </summary>
		public JobSpecs(string jobName, Paratext.Data.ScrText scrText, bool createNew = false, string jobSpecsFilename = "")
        {
			this.jobName = jobName;
			this.scrText = scrText;
			var iniPath = jobSpecsFilename == "" ? GetJobSpecsPath(scrText, jobName) : jobSpecsFilename;
			paIniFile = new IniFile(iniPath);
			if (createNew)
			{
				paIniFile.Create("TypesettingSpecs");
			}
			else if (File.Exists(iniPath))
            {
				paIniFile.Load();
            }
			else
            {
				throw new InvalidPADataException(string.Format(@"""{0}"" is missing.", iniPath),
					string.Format(Localizer.Str(@"""{0}"" is missing."), iniPath));
            }
        }

		public Dictionary<string, string> GetSavedSpecs()
        {
            var vrs = new Dictionary<string, string>();
			foreach (var record in paIniFile.ReadSection("TypesettingSpecs"))
            {
				// For supporters, the stored ppJobFolder is ignored and the job directory computed
				// for this project and job is used instead.
				if (PADeveloper.IsSupporter && record.Key == "ppJobFolder")
				{
					vrs["ppJobFolder"] = GetJobDirectory(scrText, jobName);
				}
				else
                {
					vrs[record.Key] = record.Value;
				}
			}
			// Conditionally fix stuff that old PA/SF programs used to change in the ini files.

			if (vrs.Count < 20)
			{
				// The refusal happens before any merging or migration, so a section with, say, 5
				// entries never reaches the steps below.
				var msgEnglish = string.Format(@"It looks like the ""{0}"" job is corrupted. (The ""{1}"" file does not contain much data.)",
					jobName, "JobSpecs.ini");
				var msgLoc = string.Format(Localizer.Str(@"It looks like the ""{0}"" job is corrupted. (The ""{1}"" file does not contain much data.)"),
					jobName, "JobSpecs.ini");
				throw new InvalidPADataException(msgEnglish, msgLoc);
			}
			// An absent "ppConcordance" key is treated as no concordance; the count check
			// above does not guarantee this key exists.
			if (vrs.TryGetValue("ppConcordance", out var concordance) && concordance == "Yes")
			{
				AddConcNISpecsFromSSF(vrs);
			}

			// The migrations below each run only while their flag reads false, and each sets its
			// flag to true afterwards, so a saved result is not migrated again.
			BreakingChanges.SetMissingValues(vrs, value: false);

			ProcessOverrideCallersChanges(vrs);
			ProcessCallerFontFamilyChanges(vrs);
			ProcessFirstPageHeaderChanges(vrs);
			return vrs;
		}
		private void ProcessFirstPageHeaderChanges(Dictionary<string, string> vrs)
		{
			// Requires ppShowPageNumberFirstPage to be present, because the dictionary indexer
			// throws otherwise. A case-insensitive leading "y" (for example "Yes" or "y") maps to
			// FooterPageNumber; any other value, "No" included, maps to NoHeaders.
			if (!BreakingChanges.GetValue(vrs, BreakingChangesEnum.FirstPageHeaders))
			{
				if (vrs["ppShowPageNumberFirstPage"].StartsWith("y", true, System.Globalization.CultureInfo.InvariantCulture))
				{
					vrs["ppFirstPageHeaders"] = FirstPageHeadersOptions.FooterPageNumber.ToString();
				}
				else
				{
					vrs["ppFirstPageHeaders"] = FirstPageHeadersOptions.NoHeaders.ToString();
				}
				BreakingChanges.SetValue(vrs, BreakingChangesEnum.FirstPageHeaders, value: true);
			}
		}
		private static void ProcessCallerFontFamilyChanges(Dictionary<string, string> vrs)
		{
			// Copies the body font ppFontName into the four caller font keys and sets the three
			// callee-formatting keys to "No".
			if (!BreakingChanges.GetValue(vrs, BreakingChangesEnum.CallerFontFamily))
			{
				vrs["ppFNoteCallerFontName"] = vrs["ppFontName"];
				vrs["ppEFNoteCallerFontName"] = vrs["ppFontName"];
				vrs["ppXRefCallerFontName"] = vrs["ppFontName"];
				vrs["ppGlossaryCallerFontName"] = vrs["ppFontName"];
				vrs["ppFNoteFormatCalleesLikeCallers"] = "No";
				vrs["ppXRefFormatCalleesLikeCallers"] = "No";
				vrs["ppEFNoteFormatCalleesLikeCallers"] = "No";
				BreakingChanges.SetValue(vrs, BreakingChangesEnum.CallerFontFamily, value: true);
			}
			// When both flags are false, both blocks run. This second block then rewrites the same
			// three "No" values and sets its own flag, so one load completes both migrations.
			if (!BreakingChanges.GetValue(vrs, BreakingChangesEnum.CallerFontFamily2))
            {
				vrs["ppFNoteFormatCalleesLikeCallers"] = "No";
				vrs["ppXRefFormatCalleesLikeCallers"] = "No";
				vrs["ppEFNoteFormatCalleesLikeCallers"] = "No";
				BreakingChanges.SetValue(vrs, BreakingChangesEnum.CallerFontFamily2, value: true);
			}
		}
		private void ProcessOverrideCallersChanges(Dictionary<string, string> vrs)
		{

            // A numbering value other than Book, Chapter or Page (including a missing key) falls
            // back to Original; it writes the same key that was checked.
            void ProcessOverrideCallerChanges(string key)
            {
				if (!vrs.TryGetValue(key, out var callerNumbering))
				{
					callerNumbering = "";
				}
				if (callerNumbering != "Book" && callerNumbering != "Chapter" && callerNumbering != "Page")
				{
					vrs[key] = "Original";
				}
			}
				
			// For each of the three note kinds, an override value starting with "N" in any case
			// forces Original numbering. Otherwise the existing numbering is kept only if it is
			// exactly Book, Chapter or Page. The three override keys are then dropped from the
			// dictionary.
			if (!BreakingChanges.GetValue(vrs, BreakingChangesEnum.OverrideCallers))
			{
				if (vrs.ContainsKey("ppOverrideFNoteCallers") && vrs["ppOverrideFNoteCallers"].StartsWith("N", StringComparison.InvariantCultureIgnoreCase))
				{
					vrs["ppFNoteNumbering"] = "Original";
				}
				else
				{
					ProcessOverrideCallerChanges("ppFNoteNumbering");
				}
				if (vrs.ContainsKey("ppOverrideEFNoteCallers") && vrs["ppOverrideEFNoteCallers"].StartsWith("N", StringComparison.InvariantCultureIgnoreCase))
				{
					vrs["ppEFNoteNumbering"] = "Original";
				}
				else
				{
					ProcessOverrideCallerChanges("ppEFNoteNumbering");
				}
				if (vrs.ContainsKey("ppOverrideXRefCallers") && vrs["ppOverrideXRefCallers"].StartsWith("N", StringComparison.InvariantCultureIgnoreCase))
				{
					vrs["ppXRefNumbering"] = "Original";
				}
				else
				{
					ProcessOverrideCallerChanges("ppXRefNumbering");
				}
				vrs.Remove("ppOverrideFNoteCallers");
				vrs.Remove("ppOverrideXRefCallers");
				vrs.Remove("ppOverrideEFNoteCallers");
				BreakingChanges.SetValue(vrs, BreakingChangesEnum.OverrideCallers, value: true);
			}
		}

		/// <summary>
		/// Enum.TryParse here is case-sensitive and also accepts numeric text, so "3" parses even
		/// if no member has that value. An empty or unknown name throws NotSupportedException.
		/// </summary>
		public JobTypes JobType
        {
			get
			{
				var jobType = GetValue("ppJobType");
				if (Enum.TryParse(jobType, out JobTypes jobTypeVal))
				{
					return jobTypeVal;
				}
				throw new NotSupportedException(jobType + " did not parse into a valid job type.");
			}
        }

		public void SaveIni()
        {
			paIniFile.Save();
        }

        /// <summary>As 008's: writes every key of vrs, then saves (the VB job specifications form passes a NameValueCollection).</summary>
        public void SaveSpecs(System.Collections.Specialized.NameValueCollection vrs)
        {
            for (int i = 0; i < vrs.Count; i++)
                paIniFile.Write("TypesettingSpecs", vrs.GetKey(i), vrs[i]);
            SaveIni();
        }

        /// <summary>
        /// Writes every pair, including the ppJobFolder and project-sourced keys that GetSavedSpecs
        /// may have added, then saves the file once.
        /// </summary>
        public void SaveSpecs(Dictionary<string, string> vrs)
        {
            foreach (var record in vrs)
            {
				paIniFile.Write("TypesettingSpecs", record.Key, record.Value);
			}
			SaveIni();
		}

        /// <summary>
        /// Falls back from a "pp" key to its "ss" twin by replacing the first two characters, for
        /// example "ppFontName" to "ssFontName". It returns "" when both are empty or absent.
        /// Substring(2) throws for keys shorter than two characters.
        /// </summary>
        public string GetValue(string key)
        {
            var s = paIniFile.Read("TypesettingSpecs", key, "");
            if (s == "")
            {
				// print jobs made with certain versions of SF and PA have a mixture
				// of ppX and ssX keys in the ini file, so we need to fix that
				// for now, just returning the right value
				return paIniFile.Read("TypesettingSpecs", "ss" + key.Substring(2), "");
            }
            return s;
		}

		/// <summary>
		/// Both parts go through GetValue, so either one can come from its "ss" fallback.
		/// </summary>
		public IDApplicationVersion GetIDVersion()
        {
			return new IDApplicationVersion(GetValue("ppIDVersion"), GetValue("ppIDVersionRegion"));
        }

		public void SetValue(string key, string value)
        {
			paIniFile.Write("TypesettingSpecs", key, value);
		}

        /// <summary>
        /// Reloads the project first so its current settings are read. Each of these 30 keys then
        /// overwrites any value from the ini file, becoming "" when the project setting is absent.
        /// </summary>
        private void AddConcNISpecsFromSSF(Dictionary<string, string> vrs)
        {
			scrText.Reload();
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

		// Returns null if this is not a diglot job
		public JobSpecs GetSecondaryJobSpecs()
        {
            // The secondary project is looked up by the id stored in ppDiglotSecondaryProjectGuid.
            // The method returns null when that project is not found or when no secondary job name
            // is set. Opening the job with createNew false throws if its ini file is missing.
            var secondaryText = Paratext.Data.ScrTextCollection.FindById(Paratext.Data.HexId.FromStr(
				this.GetValue("ppDiglotSecondaryProjectGuid")));
            if (secondaryText == null)
            {
				return null;
            }
			var secondaryJob = GetValue("ppDiglotSecondaryProjectJob");
			if (string.IsNullOrEmpty(secondaryJob))
			{
				return null;
			}
			return new JobSpecs(secondaryJob, secondaryText, createNew: false);
		}
	}
}
