/*
 * Converts job settings saved by older versions into the form this version reads.
 * ConvertedJobSpecs copies a job's JobSpecs.ini to a temporary file and lets
 * AddPA70JobSpecsINIValues rewrite the copy's TypesettingSpecs section. It then builds JobSpecs
 * from the copy, leaving the job's own file untouched. The rewrite reads old values through local
 * helpers that fall back from pp keys to ss keys to defaults, and derives margins and note-frame
 * offsets with the Calculate methods. Its writes must stay in order, because later reads see
 * earlier writes. The other static helpers rename book-prefixed files in a job's folders, supply
 * data versions for old jobs, and turn old header codes into tag strings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Paratext.Data;
using PtxUtils;
using System.Text.RegularExpressions;
using System.Globalization;
using System.Diagnostics;
using PublishingAssistant.PAForms;


namespace PublishingAssistant.Utilities
{
	public partial class MigrationUtilities
	{
		#region Job migration

		/// <summary>
		/// The specifications of an older version's job (the VB program's) as this version reads them: a copy of its
		/// JobSpecs.ini converted as a migration converts it; the job's own file stays as it is.
		/// </summary>
		public static JobSpecs ConvertedJobSpecs(Job job)
		{
			// GetTempFileName creates an empty file with a unique name, so the copy below must
			// pass overwrite true or it would fail on the existing file.
			var copy = Path.GetTempFileName();
			File.Copy(job.JobSpecsPath, copy, true);
			// Every conversion is applied to the temporary copy, so a later migration of the real
			// job still starts from the unchanged original.
			AddPA70JobSpecsINIValues(new IniFile(copy), job.ScrText, job.JobName);
			var specs = new JobSpecs(job.JobName, job.ScrText, false, copy);
			// The copy is removed once JobSpecs has been constructed from it; the job's own
			// JobSpecs.ini is only read here.
			File.Delete(copy);
			return specs;
		}

		/// <summary>
		/// Adds all the new parameters for PA 7.0, filling them with values from the 6.2 properties. Also handles renaming re-named fields.
		/// </summary>
		static void AddPA70JobSpecsINIValues(IniFile newIniFile, ScrText newProject, string newJobName)
		{
			// Load must run before any local helper reads, or every lookup would see an empty
			// section and return its default.
			newIniFile.Load();

			// The old key goes before the new one is written: keys ignore case, and most renames change only case
			void RenameField(string oldName, string newName, string defaultValue)
			{
				var value = GetValue(oldName, defaultValue);
				newIniFile.Remove("TypesettingSpecs", oldName);
				newIniFile.Write("TypesettingSpecs", newName, value);
			}

			// Looks up a setting by its bare name whether or not the caller passes the pp prefix:
			// ppName first, then ssName, then the default. For example, GetValue("FontSize", "9
			// pt") returns ppFontSize if it is non-empty, else ssFontSize, else "9 pt". An empty
			// string at either key counts as missing.
			string GetValue(string parameterName, string defaultValue)
			{
				parameterName = StringUtilities.EnsureNotStartsWith(parameterName, "pp", StringComparison.Ordinal);
				var result = newIniFile.Read("TypesettingSpecs", "pp" + parameterName, "");
				if (string.IsNullOrEmpty(result))
					result = newIniFile.Read("TypesettingSpecs", "ss" + parameterName, defaultValue);
				if (string.IsNullOrEmpty(result))
					result = defaultValue;
				return result;
			}

			// Turns an old style word into a face name. "Bold", "Italic", "Bold Italic" and
			// "Normal" take the job's matching face-name setting, with the word or "Regular" as
			// its default. Any other value, including a missing key, becomes "Regular". Only the
			// exact key is read, with no ss fallback.
			void SetStyle(string key)
			{
				var value = newIniFile.Read("TypesettingSpecs", key, "");
				switch (value)
				{
					case "Bold": value = GetValue("BoldFaceName", "Bold"); break;
					case "Italic": value = GetValue("ItalicFaceName", "Italic"); break;
					case "Bold Italic": value = GetValue("BoldItalicFaceName", "Bold Italic"); break;
					case "Normal": value = GetValue("FaceName", "Regular"); break;
					default: value = "Regular"; break;
				}

				newIniFile.Write("TypesettingSpecs", key, value);
			}
			
			// setting default values
			newIniFile.Write("TypesettingSpecs", "ssFontRunningHeaderSize", GetValue("FontSize", "9 pt"));
			// These ss entries are written before the margin and note-frame calculations below.
			// Their GetValue calls fall back to these ss entries when no pp value exists, so with
			// no ppSpacingInterlineHeader, for example, the top margin uses 0.7 em.
			newIniFile.Write("TypesettingSpecs", "ssSpacingInterlineHeader", "0.7 em");
			newIniFile.Write("TypesettingSpecs", "ssRunningHeaderSpaceBelow", GetValue("SpacingInterline", "10 pt"));
			newIniFile.Write("TypesettingSpecs", "ssDescenderPadding", "0.3 em");
			newIniFile.Write("TypesettingSpecs", "ppFontRunningHeaderName", GetValue("FontName", "Times New Roman"));
			newIniFile.Write("TypesettingSpecs", "ppFontRunningHeaderStyle", GetValue("FontStyle", "Regular"));
			newIniFile.Write("TypesettingSpecs", "ppHasFooter", "No");
			// ppHasFooter was just set to "No" and becomes "Yes" if any of the three footer slots
			// holds anything other than "None". A missing key counts as "None".
			foreach (var keyName in new [] {"ppFooterInside", "ppFooterCenter", "ppFooterOutside"})
			{
				if (newIniFile.Read("TypesettingSpecs", keyName, "None") != "None")
					newIniFile.Write("TypesettingSpecs", "ppHasFooter", "Yes");
			}
			newIniFile.Write("TypesettingSpecs", "ppHeaderLocation", "Top");
			var isChineseJapanese = newIniFile.Read("TypesettingSpecs", "ppChineseJapaneseLayout", "None") != "None";
			var isCustomLayoutComplex = newIniFile.Read("TypesettingSpecs", "ppCustomLayoutComplex", "No") != "No";
			var isStudyBible = newIniFile.Read("TypesettingSpecs", "ppStudyBible", "No") != "No";
			// The checks run in order, and later ones win. CJK layout alone gives CJKGrid, while a
			// study bible overrides it with CustomLayoutStandard. A study bible with a complex
			// custom layout gives CustomLayoutExtended, but a complex layout without a study bible
			// changes nothing.
			var jobType = "Standard";
			if (isChineseJapanese)
				jobType = "CJKGrid";
			if (isStudyBible)
				jobType = "CustomLayoutStandard";
			if (isStudyBible && isCustomLayoutComplex)
				jobType = "CustomLayoutExtended";
			newIniFile.Write("TypesettingSpecs", "ppJobType", jobType);
			// this is how it is in 7.0
			if (!isChineseJapanese)
				newIniFile.Write("TypesettingSpecs", "ppChineseJapaneseLayout", "Horizontal");
			// For example, with the defaults of 12 mm margin, 10 pt space below, a 9 pt header and
			// 0.7 em, the new top margin is about 12 − 3.528 − 2.223 = 6.25 mm.
			newIniFile.Write("TypesettingSpecs", "ppMarginTop", CalculatePA70TopMargin(GetValue("MarginTop", "12 mm"), GetValue("RunningHeaderSpaceBelow", "10 pt"), GetValue("FontRunningHeaderSize", "9 pt"), GetValue("SpacingInterlineHeader", "0.7 em")));
			// This reads back the ppHasFooter value decided above. Without a footer,
			// ppMarginBottom keeps whatever value the file already had.
			if (newIniFile.Read("TypesettingSpecs", "ppHasFooter", "Yes") == "Yes")
				newIniFile.Write("TypesettingSpecs", "ppMarginBottom", CalculatePA70BottomMargin(GetValue("MarginBottom", "12 mm"), GetValue("RunningHeaderSpaceBelow", "10 pt"), GetValue("FontRunningHeaderSize", "9 pt"), GetValue("DescenderPadding", "0.3 em"), GetValue("SpacingInterlineHeader", "0.7 em"), GetValue("SpacingInterline", "10 pt")));

			// These are the results when neither old note-frame setting is present. The branches
			// below overwrite them only when an adjustment or offset applies.
			newIniFile.Write("TypesettingSpecs", "ppNoteFrameBottomOffset", "");
			newIniFile.Write("TypesettingSpecs", "ssNoteFrameBottomOffset", "0 mm");
			// The old inset is compared with what the 6.2 formula would give for the same
			// settings. Only an unexplained difference between them is carried over as the new
			// bottom offset.
			if (GetValue("NoteframeBIS", "") != "")
			{
				// first, get the old value just as if it had been 6.2
				var oldValue = GetValue("NoteframeBIS", "");
				// then, compute a new value for 6.2, just as if the job had been opened up in 6.2.
				var computed62NoteframeBottomInset = CalculateNoteFrameBottomInsetSetting(
					GetValue("PageHeight", "215 mm"),
					// we don't knnow the Top margin, so use the default value
					GetValue("MarginTop", "5.3 mm"),
					GetValue("MarginBottom", "12 mm"),
					GetValue("SpacingInterlineHeader", "0.7 em"),
					GetValue("FontRunningHeaderSize", "9 pt"),
					GetValue("FontSize", "9 pt"),
					GetValue("DescenderPadding", "0.3 em"),
					GetValue("RunningHeaderSpaceBelow", "10 pt"),
					newIniFile.Read("TypesettingSpecs", "ppHasFooter", "No"),
					GetValue("SpacingInterline", "10 pt"),
					// using the old calculation from PA620 and before
					true
					);
				// if the computed value equals the old value, no adjustment is needed.
				// But if they are different, then an adjustment is necessary.
				if (computed62NoteframeBottomInset != oldValue)
				{
					// compute an adjustment - the difference between the old value and the computed value
					var newValue = UnitUtilities.ConvertStringValueToUnits(oldValue, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
					var computed70NoteframeBottomInset = UnitUtilities.ConvertStringValueToUnits(computed62NoteframeBottomInset, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
					// The strings are compared first and the numbers second, so "20 mm" against
					// "20.0 mm" writes nothing. By contrast, "20 mm" against a computed "18.5 mm"
					// writes "1.5 mm".
					if (newValue != computed70NoteframeBottomInset)
					{
						var difference = newValue - computed70NoteframeBottomInset;
						newIniFile.Write("TypesettingSpecs", "ppNoteFrameBottomOffset", difference.ToString("0.######", CultureInfo.InvariantCulture) + " mm");
					}
				}
			}
			else if (GetValue("BISFootnoteBaselineOffset", "") != "")
			{
				// resetting "parentheses" templates to be static frametext footnotes. Testing calculations
				// have worked out that a simpler translation into the new setting gives good results.
				var value = UnitUtilities.ConvertStringValueToUnits(GetValue("BISFootnoteBaselineOffset", ""), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
				// A bare number in the old offset is read as points and written in millimetres, to
				// both the pp and the ss key. The "0.######" format keeps up to six decimals with
				// a culture-independent dot.
				newIniFile.Write("TypesettingSpecs", "ppNoteFrameBottomOffset", value.ToString("0.######", CultureInfo.InvariantCulture) + " mm");
				newIniFile.Write("TypesettingSpecs", "ssNoteFrameBottomOffset", value.ToString("0.######", CultureInfo.InvariantCulture) + " mm");
			}

			// With no rule leading, the pp value is cleared and the ss fallback becomes one body
			// line height, e.g. "10 pt".
			if (GetValue("NoteFrameRuleLeading", "") == "")
			{
				newIniFile.Write("TypesettingSpecs", "ppMinSpaceBetweenBodyAndNotes", "");
				// In cases where the line is off, this value is the minimum adjustment needed to make it look as it did before
				var bodyLineHeight = UnitUtilities.ConvertStringValueToUnits(GetValue("SpacingInterline", "10 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
				newIniFile.Write("TypesettingSpecs", "ssMinSpaceBetweenBodyAndNotes", bodyLineHeight.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");
			}
			else
			{
				// In cases where the line is off, this value is the minimum adjustment needed to make it look as it did before
				var ruleLeading = UnitUtilities.ConvertStringValueToUnits(GetValue("NoteFrameRuleLeading", "10 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
				// For example, a rule leading of 10 pt gives 15 pt, written to both pp and ss.
				var minSpace = ruleLeading * 1.5;
				newIniFile.Write("TypesettingSpecs", "ppMinSpaceBetweenBodyAndNotes", minSpace.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");
				newIniFile.Write("TypesettingSpecs", "ssMinSpaceBetweenBodyAndNotes", minSpace.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");
			}

			// Only the exact value "Yes" gives Bold, and a missing setting also defaults to Bold.
			newIniFile.Write("TypesettingSpecs", "ppVerseFontStyle", GetValue("VerseFormatBold", "Yes") == "Yes" ? "Bold" : "Regular");
			// Any value starting with "hide" in any case gives "Yes", including the default text.
			newIniFile.Write("TypesettingSpecs", "ppSingleChapterBookHideChapterNum",
				GetValue("SingleChapterBookHideChapterNum", "Hide Chapter Number").StartsWith("hide", StringComparison.InvariantCultureIgnoreCase)
					? "Yes"
					: "No");
			// SetStyle runs before the renames so the converted face names, not the old style
			// words, are carried to ppFNoteCallerFontStyle and ppXRefCallerFontStyle. Since
			// SetStyle always writes a non-empty value, the rename defaults are not reached for
			// these two keys.
			SetStyle("ppFootnoteCallerFontStyle");
			SetStyle("ppHeaderLabelsFontStyle");
			SetStyle("ppCrossReferenceCallerFontStyle");
			SetStyle("ppGlossaryCallerFontStyle");
			SetStyle("ppFontTitleCenteredChapterStyle");
			RenameField("ppFootnoteCallerFontStyle", "ppFNoteCallerFontStyle", PublishingAssistant.PAForms.JobSpecificationsFormConfiguration.GetDefaultStyle("ppFNoteCallerFontStyle"));
			RenameField("ppCrossReferenceCallerFontStyle", "ppXRefCallerFontStyle", PublishingAssistant.PAForms.JobSpecificationsFormConfiguration.GetDefaultStyle("ppXRefCallerFontStyle"));

			// The inner default is evaluated first: FontStyle wins, then FaceName, then "Regular".
			newIniFile.Write("TypesettingSpecs", "ppFontStyle", GetValue("FontStyle", GetValue("FaceName", "Regular")));
			newIniFile.Write("TypesettingSpecs", "ppFontNoteName", GetValue("FontNoteName", GetValue("FontName", "Arial")));
			newIniFile.Write("TypesettingSpecs", "ppFontNoteStyle", GetValue("FontNoteStyle", GetValue("FontStyle", "Regular")));
			newIniFile.Write("TypesettingSpecs", "ppSpacingInterlineHeader", GetValue("SpacingInterlineHeader", "0.7 em"));
			newIniFile.Write("TypesettingSpecs", "ppDescenderPadding", GetValue("DescenderPadding", "0.3 em"));
			newIniFile.Write("TypesettingSpecs", "ppFontTitleHeadingChapterName", GetValue("FontTitleHeadingChapterName", GetValue("FontName", "Arial")));
			newIniFile.Write("TypesettingSpecs", "ppBoldFontNameNotes", GetValue("BoldFontName", GetValue("FontNoteName", "Arial")));
			newIniFile.Write("TypesettingSpecs", "ppBoldFaceNameNotes", GetValue("BoldFaceName", PublishingAssistant.PAForms.JobSpecificationsFormConfiguration.GetDefaultStyle("ppBoldFaceNameNotes")));
			newIniFile.Write("TypesettingSpecs", "ppItalicFontNameNotes", GetValue("ItalicFontName", GetValue("FontNoteName", "Arial")));
			newIniFile.Write("TypesettingSpecs", "ppItalicFaceNameNotes", GetValue("ItalicFaceName", PublishingAssistant.PAForms.JobSpecificationsFormConfiguration.GetDefaultStyle("ppItalicFaceNameNotes")));
			// Only "Off" disables kashidas. Any other value, or none, gives "Yes".
			newIniFile.Write("TypesettingSpecs", "ppKashidas", GetValue("Kashidas", "On") == "Off" ? "No" : "Yes");
			newIniFile.Write("TypesettingSpecs", "ppFNoteCallerSequence", TaggedTextUtilities.GetDefaultCallerSequence("f", newProject));
			RenameField("ppFnoteNumbering", "ppFNoteNumbering", "Original");
			RenameField("ppHideFnoteCallee", "ppHideFNoteCallee", "No");
			RenameField("ppFootnoteIncludeReference", "ppFNoteIncludeReference", "Yes");
			newIniFile.Write("TypesettingSpecs", "ppEFNoteCallerSequence", TaggedTextUtilities.GetDefaultCallerSequence("ef", newProject));
			RenameField("ppEFnoteNumbering", "ppEFNoteNumbering", "Original");
			newIniFile.Write("TypesettingSpecs", "ppEFNoteIncludeReference", GetValue("EFNoteIncludeReference", "Yes"));
			newIniFile.Write("TypesettingSpecs", "ppXRefOnNewline", GetValue("XRefOnNewLine", "No"));
			// Cross references share the footnote caller sequence only when the project defines no
			// cross-reference callers.
			newIniFile.Write("TypesettingSpecs", "ppXRefUseFNoteSequence", string.IsNullOrWhiteSpace(newProject.Language.CrossReferenceCallers) ? "Yes" : "No");
			newIniFile.Write("TypesettingSpecs", "ppXRefCallerSequence", TaggedTextUtilities.GetDefaultCallerSequence("x", newProject));
			RenameField("ppXrefNumbering", "ppXRefNumbering", "Original");
			RenameField("ppHideXrefCallee", "ppHideXRefCallee", "Yes");
			RenameField("ppMergeFnotesAndXrefs", "ppMergeFNotesAndXRefs", "No");
			RenameField("ppSpaceBetweenFtAndXt", "ppSpaceBetweenFNoteAndXRef", "No");

			// The fallback caption gap is 0.7 of the body font size, e.g. 9 pt gives 6.3 pt. It is
			// used only when ImageToCaptionSpace is unset.
			var syntheticImageToCaptionSpace = UnitUtilities.ConvertStringValueToUnits(GetValue("FontSize", "9 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) * 0.7;
			newIniFile.Write("TypesettingSpecs", "ppImageToCaptionSpace", GetValue("ImageToCaptionSpace", syntheticImageToCaptionSpace.ToString("0.######", CultureInfo.InvariantCulture) + " pt"));
			newIniFile.Write("TypesettingSpecs", "ppTableSpaceAfter", GetValue("TableSpaceAfter", "5 pt"));
			newIniFile.Write("TypesettingSpecs", "ppTableSpaceBefore", GetValue("TableSpaceBefore", "5 pt"));
			// An old "Centered" chapter number becomes "Heading"; other values such as "Drop Cap"
			// pass through.
			newIniFile.Write("TypesettingSpecs", "ppChapterNumber", GetValue("ChapterNumber", "Drop Cap").Replace("Centered", "Heading"));
			newIniFile.Write("TypesettingSpecs", "ppPsalmsChapterNumber", GetValue("PsalmsChapterNumber", "Drop Cap").Replace("Centered", "Heading"));
			// Rename any property that contains the string "TitleCenteredChapter"
			foreach (var kvp in newIniFile.ReadSection("TypesettingSpecs").ToList())
			{
				// The section is copied with ToList before the loop, so writing and removing keys
				// here does not disturb the enumeration. This also renames
				// ppFontTitleCenteredChapterStyle, which SetStyle set above, to
				// ppFontTitleHeadingChapterStyle.
				if (kvp.Key.Contains("TitleCenteredChapter"))
				{
					newIniFile.Write("TypesettingSpecs", kvp.Key.Replace("TitleCenteredChapter", "TitleHeadingChapter"), kvp.Value);
					newIniFile.Remove("TypesettingSpecs", kvp.Key);
				}
			}
			// This value comes from the job's adjustment-properties file rather than from
			// JobSpecs.ini.
			newIniFile.Write("TypesettingSpecs", "ppHideCaptions", GetBooleanAdjustmentProperty("JobPrefs", "HideCaption", "No", newProject, newJobName));
			newIniFile.Write("TypesettingSpecs", "ppPreserveSpaceBefore", "Yes");
			newIniFile.Write("TypesettingSpecs", "ppIgnoreUnapprovedHyphenation", "No");
			newIniFile.Write("TypesettingSpecs", "ppGlossaryCallerAfter", "");
			// The old hyphenation name picks both the language and the method. A known hyphenation
			// language keeps InDesign hyphenation, "None" and unknown names give no hyphenation,
			// and hyphenatedWords.txt selects the Paratext list. "Spanish: Castilian" is folded
			// into "Spanish" first so it matches the known language name.
			var oldLanguage = GetValue("Hyphenation", "None");
			if (oldLanguage == "Spanish: Castilian")
				oldLanguage = "Spanish";
			if (LocaleUtilities.HyphenationLanguages.ContainsKey(oldLanguage))
			{
				newIniFile.Write("TypesettingSpecs", "ppLanguage", oldLanguage);
				newIniFile.Write("TypesettingSpecs", "ppHyphenation", "InDesign - Selected language hyphenation");
			}
			else if (oldLanguage == "None")
			{
				newIniFile.Write("TypesettingSpecs", "ppLanguage", "Other");
				newIniFile.Write("TypesettingSpecs", "ppHyphenation", "No hyphenation");
			}
			else if (oldLanguage == "hyphenatedWords.txt")
			{
				newIniFile.Write("TypesettingSpecs", "ppLanguage", "Other");
				newIniFile.Write("TypesettingSpecs", "ppHyphenation", "Paratext - hyphenatedWords.txt");
			}
			else
			{
				newIniFile.Write("TypesettingSpecs", "ppLanguage", "Other");
				newIniFile.Write("TypesettingSpecs", "ppHyphenation", "No hyphenation");
				// An unknown name still gets a usable setting, and the name is traced so it can be
				// seen in diagnostics.
				Trace.TraceInformation("old language = " + oldLanguage);
				ErrorUtils.FirstTimeTraceFail("Unexpected language");
			}
			// A value starting with "y" in any case keeps a footer page number on the first page;
			// anything else hides first-page headers.
			newIniFile.Write("TypesettingSpecs", "ppFirstPageHeaders",
				GetValue("ShowPageNumberFirstPage", "Yes").StartsWith("y", StringComparison.InvariantCultureIgnoreCase)
				? FirstPageHeadersOptions.FooterPageNumber.ToString()
				: FirstPageHeadersOptions.NoHeaders.ToString());
			newIniFile.Write("TypesettingSpecs", "ppSecondaryTextOffset", "0 em");

			var bodyFontSize = UnitUtilities.ConvertStringValueToUnits(GetValue("FontSize", "9 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
			var bodyLineHeightPT = UnitUtilities.ConvertStringValueToUnits(GetValue("SpacingInterline", "10 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
			// Math.Round rounds halves to even by default, so a 9 pt body gives 22.5, which rounds
			// to 22, for a synthetic "22 pt" title.
			var syntheticTitleMainSize = (Math.Round(bodyFontSize * 2.5)).ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt";
			var titleMainSizeInPoints = UnitUtilities.ConvertStringValueToUnits(GetValue("TitleMainSize", syntheticTitleMainSize), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
			// The title leading is a whole multiple of the body line height, with the factor taken
			// from PrettyDarnCloseCeiling of title size over line height.
			var titleMainLeadingInPoints = bodyLineHeightPT * MathUtilities.PrettyDarnCloseCeiling(titleMainSizeInPoints / bodyLineHeightPT);
			newIniFile.Write("TypesettingSpecs", "ppTitleMainLeading", titleMainLeadingInPoints.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");
			newIniFile.Write("TypesettingSpecs", "ppIDVersion", MigrateIDVersion(GetValue("IDVersion", "CS6")));

			// Reconstruct the "old" Center Gutter Rule Clipping properties, and then try to fit those into the new Center Gutter Rule Offset properties.
			var oldCenterGutterRuleTopClipping = bodyLineHeightPT - UnitUtilities.ConvertStringValueToUnits(GetValue("ColumnGutterRuleTopOffset", "0 mm"), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
			// The old top offset in millimetres is subtracted from one body line height in points.
			// For example, 10 pt with "0 mm" gives "10 pt".
			newIniFile.Write("TypesettingSpecs", "ppColumnGutterRuleTopOffset", oldCenterGutterRuleTopClipping.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");
			var oldCenterGutterRuleBottomClipping = UnitUtilities.ConvertStringValueToUnits(GetValue("ColumnGutterRuleBottomOffset", "0 mm"), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
			// The bottom offset gains 0.3 of the body font size, so "0 mm" with a 9 pt body gives
			// "2.7 pt".
			newIniFile.Write("TypesettingSpecs", "ppColumnGutterRuleBottomOffset", (oldCenterGutterRuleBottomClipping + bodyFontSize * 0.3).ToString("0.######", System.Globalization.CultureInfo.InvariantCulture) + " pt");

			// initialize the new font name properties to the new general font name property
			newIniFile.Write("TypesettingSpecs", "ppFNoteCallerFontName", GetValue("FontName", "Times New Roman"));
			newIniFile.Write("TypesettingSpecs", "ppEFNoteCallerFontName", GetValue("FontName", "Times New Roman"));
			newIniFile.Write("TypesettingSpecs", "ppXRefCallerFontName", GetValue("FontName", "Times New Roman"));
			newIniFile.Write("TypesettingSpecs", "ppGlossaryCallerFontName", GetValue("FontName", "Times New Roman"));
			newIniFile.Write("TypesettingSpecs", "ppFNoteFormatCalleesLikeCallers", "No");
			newIniFile.Write("TypesettingSpecs", "ppXRefFormatCalleesLikeCallers", "No");
			newIniFile.Write("TypesettingSpecs", "ppEFNoteFormatCalleesLikeCallers", "No");

            // running head separator
		    newIniFile.Write("TypesettingSpecs", "ppRunningHeaderBookNameChapterSeparator", "figurespace");

			// GetValue strips the pp prefix, so this reads ppDiglotSecondaryProject as usual. The
			// GUID is written only when a project by that name is found.
			var diglotSecondaryProject = ScrTextCollection.Find(GetValue("ppDiglotSecondaryProject", ""), false, false);
			if (diglotSecondaryProject != null)
				newIniFile.Write("TypesettingSpecs", "ppDiglotSecondaryProjectGuid", diglotSecondaryProject.Guid.ToString());

			// Save is called once, after every change above has been made to the loaded file.
			newIniFile.Save();
		}

		/// <summary>
		/// Turns an adjustment setting into Yes or No: "0" gives "No", and any other non-empty
		/// value gives "Yes". An empty or missing value, or any exception while reading the file,
		/// returns defaultValue instead.
		/// </summary>
		static string GetBooleanAdjustmentProperty(string section, string property, string defaultValue, ScrText newProject,
			string newJobName)
		{
			try
			{
				var retVal = GetAdjustmentProperty(section, property, "", newProject, newJobName);
				if (string.IsNullOrEmpty(retVal))
					return defaultValue;
				return retVal != "0" ? "Yes" : "No";
			}
			catch
			{
				return defaultValue;
			}
        }

        /// <summary>
        /// Opens and loads the job's adjustment-properties file afresh on every call, then reads
        /// one value from it.
        /// </summary>
        static string GetAdjustmentProperty(string section, string property, string defaultValue, ScrText newProject, string newJobName)
		{
			var intendedCommandlineAdjustmentIniFile = new IniFile(PathUtilities.GetAdjustmentPropertiesPath(newProject, newJobName));
			intendedCommandlineAdjustmentIniFile.Load();
			return intendedCommandlineAdjustmentIniFile.Read(section, property, defaultValue);
		}


		/// <summary>
		/// Calculate the value that ppMarginTop should be based on PA 6.2 vs 7.0 header settings
		/// </summary>
		protected static string CalculatePA70TopMargin(string margin, string headerSpaceBelow, string headerFontSize, string ascenderPadding)
		{
			// A bare margin number is taken as millimetres, while the header space below is taken
			// as points and converted to millimetres.
			var top = UnitUtilities.ConvertStringValueToUnits(margin, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			top -= UnitUtilities.ConvertStringValueToUnits(headerSpaceBelow, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			// To work out the headerHeight, we use the running header font size.
			var headerHeight = UnitUtilities.ConvertStringValueToUnits(headerFontSize, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			// The padding is measured in ems of the running-header font size, which is already
			// converted to millimetres above.
			top -= UnitUtilities.ConvertStringValueToUnits(ascenderPadding, MeasuringUnits.MuMillimeters, headerHeight, MeasuringUnits.MuEm);
			return top.ToString("0.###", System.Globalization.CultureInfo.InvariantCulture) + " mm";
		}

		/// <summary>
		/// Calculate the value that margin bottom should be based on PA 6.2 vs 7.0 header and footer settings
		/// </summary>
		protected static string CalculatePA70BottomMargin(string margin, string headerSpaceBelow, string headerFontSize, string descenderPadding, string ascenderPadding, string bodyLeading)
		{
			// For example, with defaults of 12 mm, 10 pt space below, 10 pt leading, 9 pt header
			// and 0.3 em, this gives about 12 − 3.528 − 3.528 + 0.353 − 0.953 = 4.345 mm.
			var bottom = UnitUtilities.ConvertStringValueToUnits(margin, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			bottom -= UnitUtilities.ConvertStringValueToUnits(headerSpaceBelow, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			// Subtract the body leading, then add 1 pt as a safety margin.
			bottom -= UnitUtilities.ConvertStringValueToUnits(bodyLeading, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			bottom += UnitUtilities.ConvertStringValueToUnits("1 pt", MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			// To work out the headerHeight, we use the running header font size.
			var headerHeight = UnitUtilities.ConvertStringValueToUnits(headerFontSize, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			// As in the top-margin calculation, ems are sized by the header font, not by the body
			// font.
			bottom -= UnitUtilities.ConvertStringValueToUnits(descenderPadding, MeasuringUnits.MuMillimeters, headerHeight, MeasuringUnits.MuEm);
			// ascender padding not used in this calculation.
			return bottom.ToString("0.###", System.Globalization.CultureInfo.InvariantCulture) + " mm";
		}

		/// <summary>
		/// Calculate the value that ppNoteFrameBottomInset should be based on PA 6.2 vs 7.0 header and footer settings
		/// </summary>
		protected static string CalculateNoteFrameBottomInsetSetting(
			string pageHeightString,
			string topMarginString,
			string bottomMarginString,
			string headerLeadingString,
			string headerFontSizeString,
			string bodyFontSizeString,
			string bodyDescenderPaddingString,
			string headerSpaceBelowString,
			string hasFooterString,
			string bodyLeadingString,
			// old or new behavior
			bool breakingChange
			)
		{
			// Basic job settings from the properties file
			var docPageHeight = UnitUtilities.ConvertStringValueToUnits(pageHeightString, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			// AKA top margin
			var docFirstBaselineOffset = UnitUtilities.ConvertStringValueToUnits(topMarginString, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			// Amount from bottom of frametext to bottom of page
			var docBottomMargin = UnitUtilities.ConvertStringValueToUnits(bottomMarginString, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			// All inputs are converted to millimetres so that PAUtilities receives one unit, and
			// MuMillimeters is passed to it as well.
			var ssHeaderFont = UnitUtilities.ConvertStringValueToUnits(headerFontSizeString, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			// Header leading is measured in ems of the header font, while body descender padding
			// below is measured in ems of the body font.
			var ssHeaderLeading = UnitUtilities.ConvertStringValueToUnits(headerLeadingString, MeasuringUnits.MuMillimeters, ssHeaderFont, MeasuringUnits.MuEm);
			var ssBodyFont = UnitUtilities.ConvertStringValueToUnits(bodyFontSizeString, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			var ssBodyDescenderPadding = UnitUtilities.ConvertStringValueToUnits(bodyDescenderPaddingString, MeasuringUnits.MuMillimeters, ssBodyFont, MeasuringUnits.MuEm);
			var ssRunningHeaderSpaceBelow = UnitUtilities.ConvertStringValueToUnits(headerSpaceBelowString, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
			// Only the exact string "Yes" counts as having a footer.
			var userDefinedFlag = hasFooterString == "Yes";
			var ssBodyLeading = UnitUtilities.ConvertStringValueToUnits(bodyLeadingString, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);

			// The result is formatted with up to six decimals and a culture-independent dot,
			// matching how note-frame values are written elsewhere.
			return PAUtilities.CalculateNoteFrameBottomInsetSpacing(
					docPageHeight, docFirstBaselineOffset, docBottomMargin, ssHeaderLeading, ssHeaderFont,
					ssBodyFont, ssBodyDescenderPadding, ssRunningHeaderSpaceBelow, userDefinedFlag, ssBodyLeading, MeasuringUnits.MuMillimeters, breakingChange)
				.ToString("0.######", CultureInfo.InvariantCulture) + " mm";
		}

		/// <summary>
		/// Renames files whose names start with a key of specialBookRenamingDictionary, replacing
		/// that prefix with the key's value and keeping the rest of the name. Only files directly
		/// inside the job folder and its import folder are checked.
		/// </summary>
		static void FixCncTdxNdxFileNames(string jobDirectory)
		{
			void FixFileNames(IEnumerable<string> filePaths)
			{
				foreach (var filePath in filePaths)
				{
					var fileName = Path.GetFileName(filePath);
					// ReSharper disable once LoopCanBeConvertedToQuery
					foreach (var outlierBook in specialBookRenamingDictionary)
					{
						// The prefix match ignores case, so a lower-case file name is renamed too.
						if (!fileName.StartsWith(outlierBook.Key, StringComparison.OrdinalIgnoreCase)) continue;
						var newFileName = Path.Combine(Path.GetDirectoryName(filePath), outlierBook.Value + fileName.Substring(outlierBook.Key.Length));
						if (File.Exists(newFileName))
						{
							// When both names exist, the newer file survives. If the timestamps
							// are equal, the else branch runs and the renamed old file replaces
							// the existing one.
							if (File.GetLastWriteTime(newFileName) > File.GetLastWriteTime(filePath))
							{ // The newer file already exists - destroy the old file
								File.Delete(filePath);
							}
							else
							{ // The existing file is older - replace it with the renamed old file
								File.Delete(newFileName);
								File.Move(filePath, newFileName);
							}
						}
						else
						{
							File.Move(filePath, newFileName);
						}
					}
				}
			}
			// The job folder is handled before the import folder, and GetFiles returns top-level
			// files only, not subfolders.
			FixFileNames(Directory.GetFiles(jobDirectory));
			var workspaceDirectory = PathUtilities.GetImportDirectory(jobDirectory);
			FixFileNames(Directory.GetFiles(workspaceDirectory));
		}

		/// <summary>
		/// A data version read from the job is returned unchanged. Only PA2 to PA4 jobs, which have
		/// none, get a synthetic "N.0.0.0"; a null version from any other job type throws.
		/// </summary>
		static string FixOldDataVersion(string parsedDataVersion, JobCreatedTypes sourceVersion)
		{
			if (parsedDataVersion != null)
				return parsedDataVersion;
			switch (sourceVersion)
			{
				case JobCreatedTypes.PA2: return "2.0.0.0";
				case JobCreatedTypes.PA3: return "3.0.0.0";
				case JobCreatedTypes.PA4: return "4.0.0.0";
				default: throw new NotSupportedException("PA5+ jobs should have a data version.");
			}
		}

		/// <summary>
		/// Turns an old header setting into the tag form. Versions starting with "6.1" are returned
		/// unchanged. For 2.x to 4.x, user-defined first and last entries become style tags and the
		/// named references use the "h" suffix, while other versions use "s".
		/// </summary>
		static string ConvertHeader(string headerString, string versionNumber, string userDefinedHeaderStyle)
		{
			var suffix = "s";
			if (versionNumber.StartsWith("6.1", StringComparison.Ordinal))
				return headerString;
			if (versionNumber.StartsWith("2.", StringComparison.Ordinal) || versionNumber.StartsWith("3.", StringComparison.Ordinal) || versionNumber.StartsWith("4.", StringComparison.Ordinal))
			{
				if (headerString == "UserDefinedFirst")
					return "<\\" + userDefinedHeaderStyle + ".f>";
				if (headerString == "UserDefinedLast")
					return "<\\" + userDefinedHeaderStyle + ".l>";
				suffix = "h";
			}

			// "None" and "PageNumber" pass through. Each reference name maps to a tag, e.g.
			// ChapterRefFirst becomes "<bc.f.s>", or "<bc.f.h>" for 2.x to 4.x.
			switch (headerString)
			{
				case "Unused":
					throw new ArgumentException("This shouldn't happen. The header contents string should never be 'Unused' unless something has gone wrong.");
				case "None":
					return headerString;
				case "PageNumber":
					return headerString;
				case "ChapterRefRange":
					return "<bc.r." + suffix + ">";
				case "ChapterRefFirst":
					return "<bc.f." + suffix + ">";
				case "ChapterRefLast":
					return "<bc.l." + suffix + ">";
				case "ChapterVerseRefRange":
					return "<bcv.r." + suffix + ">";
				case "ChapterVerseRefFirst":
					return "<bcv.f." + suffix + ">";
				case "ChapterVerseRefLast":
					return "<bcv.l." + suffix + ">";
				default:
					var result = "";
					// The capturing group makes Regex.Split keep each "<...>" tag as its own
					// element between the plain text parts.
					foreach (var part in Regex.Split(headerString, "(<[^>]*>)"))
					{
						if (part.StartsWith("<", StringComparison.Ordinal))
						{
							// A tag containing any "s" or "h" is kept as it is, and other tags get
							// ".s" added. For example, "Page <bc.f>" becomes "Page <bc.f.s>",
							// while "<bc.f.h>" stays.
							if (part.Contains("s") || part.Contains("h"))
								result += part;
							else
								result += part.Replace(">", ".s>");
						}
						else
						{
							result += part;
						}
					}
					return result;
			}
		}

		#endregion
	}
}
