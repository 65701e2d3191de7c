using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Utilities for the process of "bringing forward" a job from an earlier version of
	/// Publishing Assistant to the current version.
	/// </summary>
	public partial class MigrationUtilities
	{
		#region Methods
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Adds values from the current job version to the job INI file, in such a way that
		/// it can be upgraded by the procedures at the start of the InitializeJob() method.
		/// Note that for PA 6.0.70+ jobs, the changes to this method are only for pre-PA6.0.70
		/// jobs that haven't been completely migrated.
		/// </summary>
		/// <param name="currentFilePath">The job INI file current file path.</param>
		/// <param name="newProject">The new target project</param>
		/// <param name="newJobName">The new job name</param>
		/// <param name="documentGuids">The document GUIDs keyword/identifier pairs.</param>
		/// ------------------------------------------------------------------------------------
		private static void AddPA70ImportINIValues(string currentFilePath, ScrText newProject,
			string newJobName, Dictionary<string, string> documentGuids)
		{

			// Local helpers below read this object, but they are only called after Load further
			// down.
			IniFile importFile = new IniFile(currentFilePath);

			// Set new parameters.
			string GetValue(string parameterName, string defaultValue)
			{
				// Every key lives in the Settings section with a "pp" prefix. An empty stored
				// value counts as missing, so callers always get the default instead of "".
				string returnValue = importFile.Read("Settings", "pp" + parameterName, defaultValue);
				if (String.IsNullOrEmpty(returnValue))
					return defaultValue;
				return returnValue;
			}

			void RenameField(string oldName, string newName, string defaultValue)
			{
				// Writes the new key first, then drops the old one. If the old key is absent or
				// empty, the new key still gets the default, so the new name always exists
				// afterwards.
				importFile.Write("Settings", "pp" + newName, GetValue(oldName, defaultValue));
				importFile.Remove("Settings", "pp" + oldName);
			}

			// Maps the legacy style words to face names taken from the job's own face settings. A
			// missing or unrecognised value becomes "Regular".
			void SetStyle(string key)
			{
				string parameterValue = importFile.Read("Settings", key, "");
				string returnValue = "Regular";
				switch (parameterValue)
				{
					case "Bold": returnValue = GetValue("BoldFaceName", "Bold"); break;
					case "Italic": returnValue = GetValue("ItalicFaceName", "Italic"); break;
					case "Bold Italic": returnValue = GetValue("BoldItalicFaceName", "Bold Italic"); break;
					case "Normal": returnValue = GetValue("FaceName", "Regular"); break;
				}
				importFile.Write("Settings", key, returnValue);
			}

			// Must come before any Read, since every value below depends on the loaded contents.
			importFile.Load();
			// These defaults must be filled in before the margin calculations further down, which
			// read these keys.
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppFontRunningHeaderSize", "")))
				importFile.Write("Settings", "ppFontRunningHeaderSize", importFile.Read("Settings", "ppFontSize", "9 pt"));
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppSpacingInterlineHeader", "")))
				importFile.Write("Settings", "ppSpacingInterlineHeader", "0.7 em");
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppRunningHeaderSpaceBelow", "")))
				importFile.Write("Settings", "ppRunningHeaderSpaceBelow", GetValue("SpacingInterline", "10 pt"));
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppDescenderPadding", "")))
				importFile.Write("Settings", "ppDescenderPadding", "0.3 em");
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppFontRunningHeaderName", "")))
				importFile.Write("Settings", "ppFontRunningHeaderName", importFile.Read("Settings", "ppFontName", "Times New Roman"));
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppFontRunningHeaderStyle", "")))
				importFile.Write("Settings", "ppFontRunningHeaderStyle", importFile.Read("Settings", "ppFontStyle", "Regular"));
			// The footer counts as present if any of the three footer positions holds something
			// other than "None".
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppHasFooter", "")))
			{
				importFile.Write("Settings", "ppHasFooter", "No");
				foreach (var key in new string[] { "ppFooterInside", "ppFooterCenter", "ppFooterOutside" })
				{
					if (importFile.Read("Settings", key, "None") != "None")
						importFile.Write("Settings", "ppHasFooter", "Yes");
				}
			}
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppHeaderLocation", "")))
			{
				importFile.Write("Settings", "ppHeaderLocation", "Top");
			}

			// All three flags are read before ppChineseJapaneseLayout is overwritten below, so the
			// job type reflects the old value.
			var cjLayout = importFile.Read("Settings", "ppChineseJapaneseLayout", "None") != "None";
			var complex = importFile.Read("Settings", "ppCustomLayoutComplex", "No") != "No";
			var studyBible = importFile.Read("Settings", "ppStudyBible", "No") != "No";
			string newJobType = "Standard";
			// Later assignments win. A study Bible overrides CJK, and "complex" only matters
			// together with a study Bible. For example, CJK with study Bible and complex gives
			// "CustomLayoutExtended".
			if (cjLayout)
				newJobType = "CJKGrid";
			if (studyBible)
				newJobType = "CustomLayoutStandard";
			if (studyBible && complex)
				newJobType = "CustomLayoutExtended";
			importFile.Write("Settings", "ppJobType", newJobType);
			// Only non-CJK jobs get "Horizontal"; CJK jobs keep their stored layout value.
			if (!cjLayout)	// Taken from the Horizontal default value in JobSpecifications.IniStandardSettingsKeys.
				importFile.Write("Settings", "ppChineseJapaneseLayout", "Horizontal");

			// Up to this point is shared migration code. Following this is code that should only run
			// when migrating pre-6.0.70 configurations into 6.0.70.

			// PA-1404 PA fails to calculate margins properly for book 6 job last migrated.
			// Note that before 6.0.70 these were mm values only. These calculations are only apporopriate
			// for legacy (version 1-4) running headers and version 5 studybible stylesheets.
			importFile.Write("Settings", "ppMarginTop", CalculatePA70TopMargin(
				importFile.Read("Settings", "ppMarginTop", "12 mm"),
				importFile.Read("Settings", "ppRunningHeaderSpaceBelow", "10 pt"),
				importFile.Read("Settings", "ppFontRunningHeaderSize", importFile.Read("Settings", "ppFontSize", "9 pt")),
				importFile.Read("Settings", "ppSpacingInterlineHeader", "0.7 em")));
			// The bottom margin is only recalculated when a footer exists; otherwise the stored
			// value stays as it is.
			if (importFile.Read("Settings", "ppHasFooter", "Yes") == "Yes")
			{
				importFile.Write("Settings", "ppMarginBottom", CalculatePA70BottomMargin(
					importFile.Read("Settings", "ppMarginBottom", "12 mm"),
					importFile.Read("Settings", "ppRunningHeaderSpaceBelow", "10 pt"),
					importFile.Read("Settings", "ppFontRunningHeaderSize", importFile.Read("Settings", "ppFontSize", "9 pt")),
					importFile.Read("Settings", "ppDescenderPadding", "0.3 em"),
					importFile.Read("Settings", "ppSpacingInterlineHeader", "0.7 em"),
					importFile.Read("Settings", "ppSpacingInterline", "10 pt")));
			}

			// PA-1531 PA 6.2, regression - Need to add extra padding at bottom of notes overflow frame.
			// Previously the calculation was very wrong, but the difference was within the top of the caps in the page number, so it didn't matter.
			if (GetValue("NoteframeBIS", "") != "")
			{
				// In order to do this we have to use the pre-6.0.70 values (including mm for the footer), and then add back the numbers to override the padding.
				string CorrectedNoteFrameSettings = CalculateNoteFrameBottomInsetSetting(
					GetValue("PageHeight", "215 mm"),
					GetValue("MarginTop", "5.3 mm"),
					GetValue("MarginBottom", "12 mm"),
					GetValue("SpacingInterlineHeader", "0.7 em"),
					GetValue("FontRunningHeaderSize", "9 pt"),
					GetValue("FontSize", "9 pt"),
					GetValue("DescenderPadding", "0.3 em"),
					GetValue("RunningHeaderSpaceBelow", "10 pt"),
					GetValue("HasFooter", "No"),
					GetValue("SpacingInterline", "10 pt"),
					true);

				// Exact text is compared first, then numbers in mm, so "10 mm" against "10.0 mm"
				// writes nothing.
				if (CorrectedNoteFrameSettings != GetValue("NoteframeBIS", ""))
				{
					// Difference should be > 0.
					// Note: Will add additional unnecessary padding to studybible jobs because they already add padding as part of the calculation.
					var originalValue = UnitUtilities.ConvertStringValueToUnits(GetValue("NoteframeBIS", ""), MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
					// The offset is the original minus the corrected value, for example 10 mm
					// original and 8 mm corrected gives "2 mm".
					var correctedValue = UnitUtilities.ConvertStringValueToUnits(CorrectedNoteFrameSettings, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
					if (originalValue != correctedValue)
						importFile.Write("Settings", "ppNoteFrameBottomOffset", (originalValue - correctedValue).ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " mm");
				}
			}
			else if (GetValue("BISFootnoteBaselineOffset", "") != "")
			{
				// This value was for PA9.0 as an offset from the top of the notes frame, but we need the corrected INI values to calcualte the notes frame height, so we abstract it.
				double correctedValue = UnitUtilities.ConvertStringValueToUnits(GetValue("BISFootnoteBaselineOffset", ""), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
				// The old value is read as points and stored in mm, with up to six decimals and an
				// invariant decimal point.
				importFile.Write("Settings", "ppNoteFrameBottomOffset", correctedValue.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " mm");
			}

			// PA-1531 Need to change how we calculate the spacing between bottom of the body and notes frame.
			if (GetValue("NoteFrameRuleLeading", "") == "")
			{
				// Didn't have this option.
				double minSpaceBetweenBodyAndNotes = UnitUtilities.ConvertStringValueToUnits(GetValue("SpacingInterline", "10 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
				// Without a rule leading, the minimum gap is one body line, for example "10 pt".
				importFile.Write("Settings", "ppMinSpaceBetweenBodyAndNotes", minSpaceBetweenBodyAndNotes.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");
			}
			else
			{
				// Previously the spacing was calculated based on the leadings of each, and made bigger as a percentage of footnote leading added to one line.
				// Now this will be simpler, with just the leading of the footnotes and they can manually add more space if they want.
				double minSpaceBetweenBodyAndNotes = UnitUtilities.ConvertStringValueToUnits(GetValue("NoteFrameRuleLeading", "10 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) * 1.5;
				// The gap is 1.5 times the rule leading, for example 8 pt gives "12 pt".
				importFile.Write("Settings", "ppMinSpaceBetweenBodyAndNotes", minSpaceBetweenBodyAndNotes.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");
			}

			// End of temporary INI manipulation code.

			importFile.Write("Settings", "ppVerseFontStyle", GetValue("VerseFormatBold", "Yes").ToLowerInvariant() == "yes" ? "Bold" : "Regular");
			// Any value starting with "hide", in any case, means Yes; everything else means No.
			importFile.Write("Settings", "ppSingleChapterBookHideChapterNum", GetValue("SingleChapterBookHideChapterNum", "Hide Chapter Number").StartsWith("hide", StringComparison.InvariantCultureIgnoreCase) ? "Yes" : "No");

			// Prepare new properties.
			SetStyle("ppFootnoteCallerFontStyle");
			SetStyle("ppHeaderLabelsFontStyle");
			SetStyle("ppCrossReferenceCallerFontStyle");
			SetStyle("ppGlossaryCallerFontStyle");
			SetStyle("ppFontTitleHeadingChapterStyle");
			RenameField("FootnoteCallerFontStyle", "FNoteCallerFontStyle", JobSpecificationsFormConfiguration.GetDefaultStyle("ppFNoteCallerFontStyle"));
			RenameField("CrossReferenceCallerFontStyle", "XRefCallerFontStyle", JobSpecificationsFormConfiguration.GetDefaultStyle("ppXRefCallerFontStyle"));

			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppFontNoteName", "")))
				importFile.Write("Settings", "ppFontNoteName", importFile.Read("Settings", "ppFontName", "Arial"));
			if (String.IsNullOrEmpty(importFile.Read("Settings", "ppFontNoteStyle", "")))
				importFile.Write("Settings", "ppFontNoteStyle", importFile.Read("Settings", "ppFontStyle", "Regular"));
			importFile.Write("Settings", "ppBoldFontNameNotes", GetValue("BoldFontName", GetValue("FontNoteName", "Arial")));
			importFile.Write("Settings", "ppBoldFaceNameNotes", GetValue("BoldFaceName", JobSpecificationsFormConfiguration.GetDefaultStyle("ppBoldFaceNameNotes")));
			importFile.Write("Settings", "ppItalicFontNameNotes", GetValue("ItalicFontName", GetValue("FontNoteName", "Arial")));
			importFile.Write("Settings", "ppItalicFaceNameNotes", GetValue("ItalicFaceName", JobSpecificationsFormConfiguration.GetDefaultStyle("ppItalicFaceNameNotes")));

			importFile.Write("Settings", "ppKashidas", GetValue("Kashidas", "On") == "Off" ? "No" : "Yes");
			RenameField("FnoteNumbering", "FNoteNumbering", "Original");
			RenameField("HideFnoteCallee", "HideFNoteCallee", "No");
			// Caller sequences are always rebuilt from the target project, whatever the old job
			// held.
			importFile.Write("Settings", "ppFNoteCallerSequence", TaggedTextUtilities.GetDefaultCallerSequence("f", newProject)); // Need to reset footmarker callers here.
			RenameField("FootnoteIncludeReference", "FNoteIncludeReference", "Yes");
			RenameField("EFnoteNumbering", "EFNoteNumbering", "Original");
			importFile.Write("Settings", "ppEFNoteCallerSequence", TaggedTextUtilities.GetDefaultCallerSequence("ef", newProject));
			RenameField("XrefNumbering", "XRefNumbering", "Original");
			RenameField("HideXrefCallee", "HideXRefCallee", "Yes");
			RenameField("MergeFnotesAndXrefs", "MergeFNotesAndXRefs", "No");
			RenameField("XRefOnNewLine", "XRefOnNewline", "No");
			RenameField("SpaceBetweenFtAndXt", "SpaceBetweenFNoteAndXRef", "No");
			// Cross references share the footnote sequence only when the project defines no
			// cross-reference callers.
			importFile.Write("Settings", "ppXRefUseFNoteSequence", string.IsNullOrWhiteSpace(newProject.Language.CrossReferenceCallers) ? "Yes" : "No");
			importFile.Write("Settings", "ppXRefCallerSequence", TaggedTextUtilities.GetDefaultCallerSequence("x", newProject)); // Need to reset footmarker callers here.

			// An existing value is kept. Otherwise the default is 0.7 times the font size, for
			// example 9 pt gives "6.3 pt".
			importFile.Write("Settings", "ppImageToCaptionSpace", GetValue("ImageToCaptionSpace", (UnitUtilities.ConvertStringValueToUnits(GetValue("FontSize", "9 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) * 0.7).ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt"));
			importFile.Write("Settings", "ppTableSpaceAfter", GetValue("TableSpaceAfter", "5 pt"));
			importFile.Write("Settings", "ppTableSpaceBefore", GetValue("TableSpaceBefore", "5 pt"));
			// PA 6.0.70 deprecated the Drop Cap position. We now use either the Drop Cap (position dependent on the
			// new "Chapter Number Position in Title and Heading" property that defaults to Above), or the Centered
			// Title and Heading Chapter designs introduced in 6.0.70. (PA-753)
			importFile.Write("Settings", "ppChapterNumber", GetValue("ChapterNumber", "Drop Cap").Replace("Centered", "Heading"));
			importFile.Write("Settings", "ppPsalmsChapterNumber", GetValue("PsalmsChapterNumber", "Drop Cap").Replace("Centered", "Heading"));
			// ToList takes a snapshot, because keys are written and removed while the loop runs.
			foreach (var kvp in importFile.ReadSection("Settings").ToList())
			{
				if (kvp.Key.Contains("TitleCenteredChapter"))
				{
					importFile.Write("Settings", kvp.Key.Replace("TitleCenteredChapter", "TitleHeadingChapter"), kvp.Value);
					// I wonder how many times in the various migration subroutines
					// (i.e., 1.8.7* to 6.0.70*, etc) do we write INI files, read what we
					// need from them, erase what we want, and then write a new file several
					// time to make changes, sometimes in other directories. Not our job now,
					// but could easily cause performance problems. It would be preferable to
					// cache an INI object, make modifications, and write it once only.
					importFile.Remove("Settings", kvp.Key);
				}
			}

			importFile.Write("Settings", "ppHideCaptions", GetBooleanAdjustmentProperty("JobPrefs", "HideCaption", "No", newProject, newJobName));
			importFile.Write("Settings", "ppPreserveSpaceBefore", "Yes");
			importFile.Write("Settings", "ppIgnoreUnapprovedHyphenation", "No");
			importFile.Write("Settings", "ppGlossaryCallerAfter", ""); // Don't carry this over from the projects that used to have it.

			// The hyphenation value decides both ppLanguage and ppHyphenation. A known language
			// name selects InDesign hyphenation for that language.
			string hyphFilename = GetValue("Hyphenation", "None");
			// Special hack to make old name acceptable.
			if (hyphFilename == "Spanish: Castilian")
				hyphFilename = "Spanish";
			if (LocaleUtilities.HyphenationLanguages.ContainsKey(hyphFilename))
			{
				importFile.Write("Settings", "ppLanguage", hyphFilename);
				importFile.Write("Settings", "ppHyphenation", "InDesign - Selected language hyphenation");
			}
			else if (hyphFilename == "None")
			{
				importFile.Write("Settings", "ppLanguage", "Other");
				importFile.Write("Settings", "ppHyphenation", "No hyphenation");
			}
			else if (hyphFilename == "hyphenatedWords.txt")
			{
				importFile.Write("Settings", "ppLanguage", "Other");
				importFile.Write("Settings", "ppHyphenation", "Paratext - hyphenatedWords.txt");
			}
			else
			{
				// Language option was hyphenatedWords.SFM, but that isn't one of our options any more.
				importFile.Write("Settings", "ppLanguage", "Other");
				importFile.Write("Settings", "ppHyphenation", "No hyphenation");
				// Unknown values fall back to no hyphenation, and the old value is traced so it
				// can be found later.
				Trace.TraceInformation("old language = " + hyphFilename);
				ErrorUtils.FirstTimeTraceFail("Unexpected language");
			}

			// First Page Headers
			// PA-841, PA-1257 - Update this flag to handle the new dropdown options.
			// This previously had the first page number hardcoded, it was not configurable.
			// Intentionally only to the end (Y), if it's No, that means that they wanted the first page hidden so we do that.
			importFile.Write("Settings", "ppFirstPageHeaders", GetValue("ShowPageNumberFirstPage", "Yes").StartsWith("y", StringComparison.InvariantCultureIgnoreCase)
				? FirstPageHeadersOptions.FooterPageNumber.ToString()
				: FirstPageHeadersOptions.NoHeaders.ToString());

			importFile.Write("Settings", "ppSecondaryTextOffset", "0 em");

			// PA-1491 PA 6.2 studybible jobs are migrated to 6.2 to 7.0.5, and show in InDesign 2024, to 7.0.10 project broken
			importFile.Write("Settings", "ppIDVersion", MigrateIDVersion(GetValue("IDVersion", "CS6")));

			// ColumnGutterRuleXOffset in old jobs is based on the page leading vs the gutter rule line width, and makes the
			// line align with the baseline of the text when height. We now align the middle of the line with the baseline of
			// the text.
			var fontsizeInPoints = UnitUtilities.ConvertStringValueToUnits(GetValue("FontSize", "9 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
			// Both offsets are converted to points before subtracting. For example, 10 pt leading
			// with a 0 mm offset gives "10 pt".
			var leadingInPoints = UnitUtilities.ConvertStringValueToUnits(GetValue("SpacingInterline", "10 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
			var topOffsetInPoints = UnitUtilities.ConvertStringValueToUnits(GetValue("ColumnGutterRuleTopOffset", "0 mm"), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
			importFile.Write("Settings", "ppColumnGutterRuleTopOffset", (leadingInPoints - topOffsetInPoints).ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");

			// After PA-1404 (PA 7.0 resets margins left and right to 12mm) the bottom setting can be off.
			var bottomOffsetInPoints = UnitUtilities.ConvertStringValueToUnits(GetValue("ColumnGutterRuleBottomOffset", "0 mm"), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
			// Adds 0.3 times the font size, for example 0 mm with a 9 pt font gives "2.7 pt".
			importFile.Write("Settings", "ppColumnGutterRuleBottomOffset", (bottomOffsetInPoints + (fontsizeInPoints * 0.3)).ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");

			// PA-1509 PA 6.2, load PA 7+ or rebrand, other parts of text on header row somewhat larger than page number
			// The callers take the main font name.
			importFile.Write("Settings", "ppFNoteCallerFontName", GetValue("FontName", "Times New Roman"));
			importFile.Write("Settings", "ppEFNoteCallerFontName", GetValue("FontName", "Times New Roman"));
			importFile.Write("Settings", "ppXRefCallerFontName", GetValue("FontName", "Times New Roman"));
			importFile.Write("Settings", "ppGlossaryCallerFontName", GetValue("FontName", "Times New Roman"));
			importFile.Write("Settings", "ppFNoteFormatCalleesLikeCallers", "No");
			importFile.Write("Settings", "ppXRefFormatCalleesLikeCallers", "No");
			importFile.Write("Settings", "ppEFNoteFormatCalleesLikeCallers", "No");

			// PA-1498 PA 6.2, load into 7.0.1 (clean install) project missing things
			importFile.Write("Settings", "ppRunningHeaderBookNameChapterSeparator", "figurespace");

			// PA-1557 PA 6.2, bugfix that PA-1000 broke in PA 6.2
			// In these older versions, the Diglot property value was a name instead of a GUID.
			// We still want this value, just a valid one, so we will figure out the right process now.
			ScrText diglotSecondaryProject = ScrTextCollection.Find(GetValue("DiglotSecondaryProject", ""), false, false);
			// The GUID is only written when a project with the stored name is found; otherwise no
			// GUID key is added.
			if (diglotSecondaryProject != null)
				importFile.Write("Settings", "ppDiglotSecondaryProjectGuid", diglotSecondaryProject.Guid.ToString());

			// Remember the GUID that was assigned to this job.
			var newAssignedGuid = HexId.CreateNew().ToString();
			// The job name is the file name without ".ini", and it is the key used in
			// documentGuids.
			string currentJobName = StringUtilities.EnsureNotEndsWith(Path.GetFileName(currentFilePath), ".ini", StringComparison.InvariantCultureIgnoreCase);

			// A job that maps to a renamed book registers the same GUID under both names, so
			// lookups by either name agree.
			documentGuids[currentJobName] = newAssignedGuid;
			if (specialBookRenamingDictionary.TryGetValue(currentJobName.ToLowerInvariant(), out string destinationBook))
				documentGuids[destinationBook] = newAssignedGuid;

			importFile.Write("Settings", "ppGuid", newAssignedGuid);

			// All the changes above are persisted here in one save.
			importFile.Save();
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Adjusts files in the Import\Secondary folder.
		/// </summary>
		// ------------------------------------------------------------------------------------
		private static void AdjustSecondaryImportFolderContents(MigrationJob sourceJob, ScrText newProject,
			string newJobName, string newJobPath)
		{
			string importFolder = PathUtilities.GetImportDiglotDirectory(newProject, newJobName);
			// Secondary imports do not record their GUIDs, so this dictionary is thrown away.
			var dummyDic = new Dictionary<string, string>();
			AdjustImportFolderContents(sourceJob, newProject, newJobName, newJobPath,
				importFolder, false, dummyDic);
		}

		#region Extra migration methods
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Update the original ini file we were given. For versions up to (not including 6.0.70)
		/// we go on to update the format of the stylesheet styles text. This is PA-1228
		/// </summary>
		/// <param name="iniContents">The string itself</param>
		/// <param name="currentFile">The current file path. We overwrite the original contents.</param>
		/// <param name="sourceVersion">The job created version</param>
		/// ------------------------------------------------------------------------------------
		private static string UpdateIni(string iniContents, string currentFile, JobCreatedTypes sourceVersion)
		{
			// Removing every CR and then turning each LF into CRLF leaves exactly one CRLF per
			// line, whatever the input used. The regex below relies on lines ending in "\r".
			string returnValue = iniContents
				.Replace("\r", string.Empty) // Fix weird PB value.
				.Replace("\n", "\r\n");      // Fix missing CRs

			// Fix problems with extra "}" chars at the end of some property names.
			returnValue = Regex.Replace(returnValue, @"^(\*?pp[a-zA-Z0-9]+=){(.*)}\r$", "$1$2\r", RegexOptions.Multiline);

			// Write all preliminary fixes to the INI file.
			File.WriteAllText(currentFile, returnValue, Encoding.UTF8);

			// Let's ensure  we have a PADataVersion.
			// Get PA-Version.
			// If empty use SourceVersionToString.
			string versionValue = Regex.Match(returnValue, "ppPADataVersion=(.*)").Groups[1].Value.Trim();
			// A missing or blank ppPADataVersion falls back to the version derived from the job
			// type.
			if (string.IsNullOrEmpty(versionValue))
				versionValue = SourceVersionToString(sourceVersion);

			// Migrate the parameters of the ini file.
			MigrateIniEnums(currentFile, Encoding.UTF8, versionValue, sourceVersion);

			// Reload the file into memory because we may have intervened here to adjust values.
			returnValue = File.ReadAllText(currentFile);


			// First, fix "stray" ANSI codes found at least once in RTF strings
			returnValue = PtxUtils.StringUtils.ReplaceUnicodeEscapeCharacters(returnValue);

			// Separate the file into styles (write the stylesheet file after we modify the values)
			// and non-style stuff (don't touch).
			int definesOffset = returnValue.IndexOf("[Define", StringComparison.Ordinal);
			string nonStyledTextContent;
			string stylesheetStyles = "";
			if (definesOffset >= 0)
			{
				nonStyledTextContent = returnValue.Substring(0, definesOffset);
				stylesheetStyles = returnValue.Substring(definesOffset);
			}
			else
				nonStyledTextContent = returnValue;

			// Ensure even the "non-style" part of the file has escaped backslashes.
			nonStyledTextContent = EnsureEscapedBackslashes(nonStyledTextContent);
			// Update the stylesheet itself based on the source version (fix things that we need to)
			stylesheetStyles = UpdateStylesheetStyles(stylesheetStyles, sourceVersion);
			// Put back together
			returnValue = nonStyledTextContent + stylesheetStyles;

			return returnValue;
		}
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Adjust stylesheet styles for changes over the years, on an as-needed basis.
		/// </summary>
		/// <param name="styles">The styles text</param>
		/// <param name="sourceVersion">The job created version</param>
		/// ------------------------------------------------------------------------------------
		protected static string UpdateStylesheetStyles(string styles, JobCreatedTypes sourceVersion)
		{
			// The leading is 70% of the size.
			string CalculateLeading(string size)
			{
				// Sizes are parsed with the invariant culture, so text that is not a number throws
				// here. For example, "10" gives "7.000000".
				return (double.Parse(size, System.Globalization.CultureInfo.InvariantCulture) * 0.7).ToString("F6", System.Globalization.CultureInfo.InvariantCulture);
			}

			string returnValue = styles;
			Dictionary<string, TemplateStyle> parsedStyles = Template.ParseTemplateStyles(returnValue);
			string commonSize = "";

			// Set the leading of one paragraph style from its own size, or else from the common size.
			void SetOneStyleLeading(string style)
			{
				// A style's own size, when set and not "*default*", takes precedence over the
				// common size. If the style is absent, nothing happens.
				string size = commonSize;
				if (parsedStyles.TryGetValue("[DefineParaStyle:" + style + "]", out TemplateStyle templateStyle))
				{
					if (templateStyle.Features.TryGetValue("cSize", out TemplateStyleFeature sizeFeature))
					{
						string styleSize = sizeFeature.Current;
						if (!string.IsNullOrEmpty(styleSize) && styleSize != "*default*")
							size = styleSize;
					}
					if (!string.IsNullOrEmpty(size))
					{
						string leading = CalculateLeading(size);
						if (templateStyle.Features.TryGetValue("cLeading", out TemplateStyleFeature leadingFeature))
						{
							leadingFeature.Current = leading;
							return;
						}
						// A missing cLeading feature is added with "*none*" as its second value.
						templateStyle.Features["cLeading"] = new TemplateStyleFeature("cLeading", leading, "*none*");
					}
				}
			}

			// Remember the size of a paragraph style as the common size, if it has one.
			void GetStyleSize(string styleName)
			{
				// A later call overwrites the common size, so the order of calls decides which
				// size wins.
				if (parsedStyles.TryGetValue("[DefineParaStyle:" + styleName + "]", out TemplateStyle templateStyle) &&
					templateStyle.Features.TryGetValue("cSize", out TemplateStyleFeature sizeFeature))
				{
					string styleSize = sizeFeature.Current;
					if (!string.IsNullOrEmpty(styleSize) && styleSize != "*default*")
						commonSize = styleSize;
				}
			}

			// Newer jobs return their styles text unchanged. Older ones take the "head" size,
			// falling back to "default", for all three head styles.
			if (sourceVersion < JobCreatedTypes.PA7)
			{
				GetStyleSize("default");
				GetStyleSize("head");
				SetOneStyleLeading("head");
				SetOneStyleLeading("head RightPg");
				SetOneStyleLeading("head LeftPg");
				returnValue = Template.FormatTemplateStyles(parsedStyles);
			}

			return returnValue;
		}
		#endregion

		private static string EnsureEscapedBackslashes(string input)
		{
			// Doubles a lone backslash that has a character on each side, for example "a\b"
			// becomes "a\\b". Pairs that are already doubled are left as they are.
			return Regex.Replace(input, @"(?<=[^\\])\\(?=[^\\])", @"\\");
		}

		private static void CopyTemplate(MigrationJob sourceJob, out string templateFilename, out bool hasPa5Template, out bool hasPa6Template)
		{
			IniFile origJobSpecs = new IniFile(sourceJob.JobSpecsPath);
			JobCreatedTypes versionCreatedValue = sourceJob.JobCreatedVersion;

			origJobSpecs.Load();
			// The template name stored in the job decides which template gets copied.
			templateFilename = origJobSpecs.Read("TypesettingSpecs", "ppUseSavedStylesheet");
			CopyTemplate(templateFilename, versionCreatedValue, out hasPa5Template, out hasPa6Template);
		}
		public static void CopyTemplate(string templateFilename, JobCreatedTypes sourceVersion,
			out bool hasPa5Template, out bool hasPa6Template)
		{
			// Get source project directory from registry
			var locator = new Paratext7ProjectLocator(null);
			string projectsPath = locator.SettingsDirectory;
			string paratextPath = ScrTextCollection.SettingsDirectory;

			// Check for valid template names.
			hasPa5Template = (templateFilename != null) && !templateFilename.Equals("None") && !templateFilename.Equals("Current");
			hasPa6Template = hasPa5Template;
			if (hasPa5Template)
			{
				string paProjectsTemplatePath = "";
				// With no projects directory the path stays "", and File.Exists reports false for
				// it.
				if (!string.IsNullOrEmpty(projectsPath))
					paProjectsTemplatePath = Path.Combine(projectsPath, templateFilename);
				string paratextTemplatePath = Path.Combine(paratextPath, "_PA_StylesAndTemplates", templateFilename);

				// Get source template - we need a .tb or .sty with format dependent on getVersion
				bool shouldProceedWithCopy = true;
				string sourceTemplatePath = null;
				// If neither copy exists, the user must agree to go on without a template;
				// answering No aborts the migration.
				if (!File.Exists(paProjectsTemplatePath) && !File.Exists(paratextTemplatePath))
				{
					// Ask the user what to do if neither source stylesheet exists - don't copy, since it might be an empty file messing things up.
					string unlocalizedMessage = string.Format("The template attached to this job ({0}) cannot be found.", templateFilename) + Environment.NewLine + "Continue the migration with no template?";
					string localizedMessage = string.Format(Localizer.Str("The template attached to this job ({0}) cannot be found."), templateFilename) + Environment.NewLine + Localizer.Str("Continue the migration with no template?");
					if (UI.TestableMessageBox(unlocalizedMessage, localizedMessage, Localizer.Str("Confirm Copy"),
						MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
					{
						throw new QuietPACancel("The user declined continuing with a missing template.");
					}
					hasPa6Template = false;
					shouldProceedWithCopy = false;
				}
				else if (!File.Exists(paProjectsTemplatePath) && File.Exists(paratextTemplatePath))
					sourceTemplatePath = paratextTemplatePath;
				else if (File.Exists(paProjectsTemplatePath) && !File.Exists(paratextTemplatePath))
					sourceTemplatePath = paProjectsTemplatePath;
				else if (sourceVersion <= JobCreatedTypes.PA2)
					sourceTemplatePath = paProjectsTemplatePath;
				else
					sourceTemplatePath = paratextTemplatePath;

				byte[] originalDestinationContents = null;
				string destinationTemplatePath = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, templateFilename);
				// This remembers the original file in case the user later says no.
				if (sourceTemplatePath != null && File.Exists(destinationTemplatePath))
					originalDestinationContents = File.ReadAllBytes(destinationTemplatePath);

				if (shouldProceedWithCopy)
				{
					// Copy template and migrate it.
					FileUtilities.SafeDelete(destinationTemplatePath);
					File.Copy(sourceTemplatePath, destinationTemplatePath);

					// Clears attributes carried over from the source, such as read-only, so the
					// file can be rewritten and deleted later.
					File.SetAttributes(destinationTemplatePath, FileAttributes.Normal);

					// A .tb is a zip archive. Its extracted files are migrated one by one, and a
					// "tb_" copy of each is placed in the styles folder.
					if (destinationTemplatePath.EndsWith(".tb", StringComparison.OrdinalIgnoreCase)) // sourceVersion is a 4.1 job and it's a .tb
					{
						string stylesAndTemplatesFolder = PathUtilities.GetTempTemplateMigrationDirectory(true);
						Paratext.Base.Unzip.ExtractToBaseFolder(destinationTemplatePath, stylesAndTemplatesFolder);
						foreach (var oldExtractedFile in Directory.GetFiles(stylesAndTemplatesFolder))
						{
							MigrateStylesheetFile(sourceVersion, oldExtractedFile);
							var newExtractedFile = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, "tb_" + Path.GetFileName(oldExtractedFile));
							File.Delete(newExtractedFile);
							File.Copy(oldExtractedFile, newExtractedFile);
						}

						// Uses the highest installed InDesign version, because the document below
						// is opened in it.
						IDUtilities.FindOrCreateIdAppObject(IDUtilities.GetAllInstalledIDVersions().Max());

						// format the files using InDesign.
						var jobFile = Path.Combine(stylesAndTemplatesFolder, "job", "ObjectStylesMasterDoc.indd");
						var jobIDML = Path.Combine(stylesAndTemplatesFolder, "job", "ObjectStylesMasterDoc.idml");
						InDesign.Document doc = PAGlobal.IDApp.IDOpenDocument(jobFile);

						var objStyle = doc.ObjectStyles.IDItemOrNull("BodyFrame");
						if (objStyle != null)
						{
							if (objStyle.EnableTextFrameGeneralOptions)
								objStyle.EnableTextFrameGeneralOptions = false;
						}

						IDO.Export(doc, InDesign.idExportFormat.idInDesignMarkup, jobIDML);
						// Gives InDesign time after the export before it is shut down.
						IDBugFixUtilities.IDSleep(6000);
						IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idNo);		// Doesn't save

						File.Delete(jobFile);
						// The archive is rebuilt from the extracted folder, replacing the original
						// .tb.
						File.Delete(destinationTemplatePath);
						Paratext.Base.Zip.ZipFolder(stylesAndTemplatesFolder, destinationTemplatePath, true);
					}
					else // should be a .sty from 4.0, or a bug from 4.1 where they're still .sty
					{
						MigrateStylesheetFile(sourceVersion, destinationTemplatePath);
					}

					// The user is only asked when a template already existed and the migrated
					// bytes differ. Yes keeps the migrated file, No restores the old one, and
					// Cancel restores it and aborts.
					if (originalDestinationContents != null && !originalDestinationContents.SequenceEqual(File.ReadAllBytes(destinationTemplatePath)))
					{
						string unlocalizedMessage = string.Format("The template \"{0}\" this job uses already exists in the current version and has changed.", templateFilename) + " Would you like to overwrite the existing template with the older version?";
						string localizedMessage = string.Format(Localizer.Str("The template \"{0}\" this job uses already exists in the current version and has changed."), templateFilename) + "\r\n" + Localizer.Str("Would you like to overwrite the existing template with the older version?");

						var response = UI.TestableMessageBox(unlocalizedMessage, localizedMessage, Localizer.Str("Confirm Migration"),
											MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);

						// If we want to use the existing file, we have to restore it.
						if (response == DialogResult.No)
							File.WriteAllBytes(destinationTemplatePath, originalDestinationContents);
						else if (response == DialogResult.Cancel)
						{
							File.WriteAllBytes(destinationTemplatePath, originalDestinationContents);
							throw new QuietPACancel("User declined overwriting the template.");
						}
					}
				}
			}
		}
		#endregion
	}
}
