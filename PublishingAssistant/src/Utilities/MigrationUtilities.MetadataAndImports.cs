/*
 * Brings a job from an older version of the program up to the current format, working on its
 * document metadata, its InDesign document and the files in its import folder.
 * AddPA70MetadataValues fills in empty metadata with defaults and recomputes layout values, and
 * several of its steps read values set by earlier steps. AdjustImportFolderContents renames the
 * import files and re-encodes them. For sources older than PA6 it also rewrites lowercase ini keys
 * as text, then reloads each ini through IniFile to write the job, project and version keys and to
 * remove keys that are no longer used. The smaller helpers label diglot stories, strip braces from
 * values, add a hidden frame and replace text with conditional text.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows;
using Paratext.Data;
using System.Diagnostics;
using Paratext.Data.ProjectSettingsAccess;
using PtxUtils;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
	public partial class MigrationUtilities
	{
		/// <summary>
		/// Each step fills or derives a value in dmt. The order matters: the header size, interline
		/// spacing and space below are set first, because the margin and note inset calculations
		/// read them.
		/// </summary>
		private static void AddPA70MetadataValues(MigrationJob sourceJob, DocumentMetadata dmt, InDesign.Document idDocument, ScrText newProject, string newJobName, Dictionary<string, string> documentGuids)
		{
			// Returns the stored value, or defaultValue when that value is null or empty. It never
			// writes back to dmt.
			string GetValue(MtData parameterName, string defaultValue)
			{
				string value = dmt[parameterName];
				if (String.IsNullOrEmpty(value))
					value = defaultValue;
				return value;
			}

			// Set New 7.0 metadata values
			if (String.IsNullOrEmpty(dmt[MtData.mtFontRunningHeaderSize]))
			{
				// Takes the running header size from the "head" paragraph style, printed with
				// invariant culture and at most six decimals. For example, 8.5 becomes "8.5 pt".
				// If that style is absent, the default font size is copied instead.
				InDesign.ParagraphStyle headParagraphStyle = idDocument.ParagraphStyles.IDItemOrNull("head");
				if (headParagraphStyle != null)
					dmt[MtData.mtFontRunningHeaderSize] = headParagraphStyle.IDPointSize().ToString("0.######", CultureInfo.InvariantCulture) + " pt";
				else
					dmt[MtData.mtFontRunningHeaderSize] = dmt[MtData.mtDefaultFontSize];
			}

			if (String.IsNullOrEmpty(dmt[MtData.mtSpacingInterlineHeader]))
				dmt[MtData.mtSpacingInterlineHeader] = "0.7 em";

			// Defaults to the body line size, or to "10 pt" when that is empty as well.
			if (String.IsNullOrEmpty(dmt[MtData.mtHeaderSpaceBelow]))
				dmt[MtData.mtHeaderSpaceBelow] = GetValue(MtData.mtBodyLineSize, "10 pt");

			if (String.IsNullOrEmpty(dmt[MtData.mtDescenderPadding]))
				dmt[MtData.mtDescenderPadding] = "0.3 em";

			// Any value other than exactly "None" counts as CJK, including an empty one. For study
			// Bible, any value other than "no", ignoring case, counts as on.
			bool cjk = dmt[MtData.mtCJKLayout] != "None";
			bool studyBible = dmt[MtData.mtStudyBibleLayout].ToLowerInvariant() != "no";

			// A study Bible layout overrides CJK. For example, a CJK layout together with study
			// Bible on and a source that is not extended gives "CustomLayoutStandard".
			string jobType = "Standard";
			if (cjk)
				jobType = "CJKGrid";
			if (studyBible)
				jobType = "CustomLayout" + (sourceJob.IsCustomLayoutExtended ? "Extended" : "Standard");
			dmt[MtData.mtJobType] = jobType;

			dmt[MtData.mtCJKLayout] = (dmt[MtData.mtCJKLayout] == "None") ? "Horizontal" : dmt[MtData.mtCJKLayout];

			// Only derived when no value is stored: the result is "Yes" if any of the three footer
			// slots holds something other than "None" or "".
			if (String.IsNullOrEmpty(dmt[MtData.mtHasFooter]))
			{
				dmt[MtData.mtHasFooter] = "No";
				foreach (MtData footerElement in new MtData[] { MtData.mtFooterInside, MtData.mtFooterCenter, MtData.mtFooterOutside })
				{
					if (dmt[footerElement] != "None" && dmt[footerElement] != "")
						dmt[MtData.mtHasFooter] = "Yes";
				}
			}

			// Adjust Top and Bottom Margins (depend HeaderSpaceBelow value from above)
			if (String.IsNullOrEmpty(dmt[MtData.mtHeaderLocation]))
				dmt[MtData.mtHeaderLocation] = "Top";
			// Recomputed from the header values settled above. The bottom margin is adjusted only
			// when a footer is present.
			dmt[MtData.mtTopMargin] = CalculatePA70TopMargin(dmt[MtData.mtTopMargin], dmt[MtData.mtHeaderSpaceBelow],
				dmt[MtData.mtFontRunningHeaderSize], dmt[MtData.mtSpacingInterlineHeader]);
			if (dmt[MtData.mtHasFooter] == "Yes")
			{
				dmt[MtData.mtBottomMargin] = CalculatePA70BottomMargin(dmt[MtData.mtBottomMargin], dmt[MtData.mtHeaderSpaceBelow],
					dmt[MtData.mtFontRunningHeaderSize], dmt[MtData.mtSpacingInterlineHeader], dmt[MtData.mtDescenderPadding],
					dmt[MtData.mtBodyLineSize]);
			}

			// Handle Note Bottom Inset
			string calculatedNoteFrameBottomInset = CalculateNoteFrameBottomInsetSetting(GetValue(MtData.mtPageHeight, "215 mm"),
				GetValue(MtData.mtTopMargin, "5.3 mm"), GetValue(MtData.mtBottomMargin, "12 mm"),
				GetValue(MtData.mtSpacingInterlineHeader, "0.7 em"), GetValue(MtData.mtFontRunningHeaderSize, "9 pt"),
				GetValue(MtData.mtDefaultFontSize, "9 pt"), GetValue(MtData.mtDescenderPadding, "0.3 em"),
				GetValue(MtData.mtHeaderSpaceBelow, "10 pt"), GetValue(MtData.mtHasFooter, "No"), GetValue(MtData.mtBodyLineSize, "10 pt"), true);
			// An existing inset is kept only as its difference from the computed one, so 8 mm
			// stored against 6 mm computed becomes "2 mm". If the two are equal, it becomes
			// "0 mm".
			if (GetValue(MtData.mtNoteFrameBottomInsetSpacing, "") != "")
			{
				// Both insets are parsed as millimetres so that they can be compared as numbers.
				double oldNoteFrameBotInset = UnitUtilities.ConvertStringValueToUnits(GetValue(MtData.mtNoteFrameBottomInsetSpacing, ""),
					MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
				double newNoteFrameBotInset = UnitUtilities.ConvertStringValueToUnits(calculatedNoteFrameBottomInset,
					MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
				if (oldNoteFrameBotInset != newNoteFrameBotInset)
				{
					double noteFrameBottomInsetAdjustment = (oldNoteFrameBotInset - newNoteFrameBotInset);
					dmt[MtData.mtNoteFrameBottomInsetSpacing] = noteFrameBottomInsetAdjustment.ToString("0.######", CultureInfo.InvariantCulture)  + " mm";
				}
				else
				{
					dmt[MtData.mtNoteFrameBottomInsetSpacing] = "0 mm";
				}
			}
			else
			{
				// This is the default for a Customized 60 Note Style before the 61/70 version
				Update61NoteStyle(idDocument, dmt, calculatedNoteFrameBottomInset);
			}

			// Any stored value that starts with "hide", ignoring case, becomes "Yes", and
			// everything else becomes "No". An empty value defaults to hiding, so it gives "Yes".
			dmt[MtData.mtSingleChapterBookHideChapterNum] = GetValue(MtData.mtSingleChapterBookHideChapterNum, "Hide Chapter Number").StartsWith("hide", StringComparison.InvariantCultureIgnoreCase) ? "Yes" : "No";

			#region Handle FNote and XRef Callers
			// Caller sequences are always replaced with the new project's defaults. Migrated
			// values are not kept.
			dmt[MtData.mtFNoteCallerSequence] = TaggedTextUtilities.GetDefaultCallerSequence("f", newProject);
			dmt[MtData.mtEFNoteCallerSequence] = TaggedTextUtilities.GetDefaultCallerSequence("ef", newProject);
			dmt[MtData.mtXRefOnNewline] = GetValue(MtData.mtXRefOnNewline, "No");
			dmt[MtData.mtXRefCallerSequence] = TaggedTextUtilities.GetDefaultCallerSequence("x", newProject);
			// Cross references share the footnote sequence only when the project language defines
			// no cross-reference callers.
			dmt[MtData.mtXRefUseFNoteSequence] = String.IsNullOrWhiteSpace(newProject.Language.CrossReferenceCallers) ? "Yes" : "No";
			#endregion

			// A stored value is kept. Otherwise the space is 0.7 of the default font size: for
			// example, 9 pt gives "6.3 pt".
			dmt[MtData.mtImageToCaptionSpace] = GetValue(MtData.mtImageToCaptionSpace,
                ((UnitUtilities.ConvertStringValueToUnits(GetValue(MtData.mtDefaultFontSize, "9 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints)) * .7).ToString("0.######", CultureInfo.InvariantCulture) + " pt");

			// Centered chapter numbers are now called Heading.
			dmt[MtData.mtChapterNumber] = GetValue(MtData.mtChapterNumber, "Drop Cap").Replace("Centered", "Heading");
			// Similarly for Psalms.
			dmt[MtData.mtPsalmsChapterNumber] = GetValue(MtData.mtPsalmsChapterNumber, "Drop Cap").Replace("Centered", "Heading");

			// Add New first time PA70 Project Adjustments
			dmt[MtData.mtHideCaptions] = GetBooleanAdjustmentProperty("JobPrefs", "HideCaption", "No", newProject, newJobName);
			// A value starting with "y", ignoring case and defaulting to "Yes", maps to
			// FooterPageNumber. Anything else maps to NoHeaders.
			dmt[MtData.mtFirstPageHeaders] = GetValue(MtData.mtShowPageNumberFirstPage, "Yes").StartsWith("y", StringComparison.InvariantCultureIgnoreCase)
				? Enum.GetName( typeof(FirstPageHeadersOptions), FirstPageHeadersOptions.FooterPageNumber)
				: Enum.GetName( typeof(FirstPageHeadersOptions), FirstPageHeadersOptions.NoHeaders);
			// Always reset here, whatever was stored before.
			dmt[MtData.mtSecondaryTextOffset] = "0 em";

			// Reads the font style of the document's "default" paragraph style.
			dmt[MtData.mtDefaultFontStyle] = idDocument.ParagraphStyles.IDItem("default").FontStyle;
			dmt[MtData.mtIDVersion] = MigrateIDVersion(dmt[MtData.mtIDVersion]);

			// Column Gutter Rule should be measured from the average descender line for Column Gutter Rule.
			double defaultPointSize = UnitUtilities.ConvertStringValueToUnits(GetValue(MtData.mtDefaultFontSize, "9 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
			// The legacy offsets are converted from millimetres to points. The new top offset is
			// the body line size minus the legacy offset: with the defaults, 10 pt minus 0 mm
			// gives "10 pt".
			double legacyBodyLineSize = UnitUtilities.ConvertStringValueToUnits(GetValue(MtData.mtBodyLineSize, "10 pt"), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints);
			double legacyColumnGutterRuleOffset = UnitUtilities.ConvertStringValueToUnits(GetValue(MtData.mtColumnGutterRuleTopOffset, "0 mm"), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
			dmt[MtData.mtColumnGutterRuleTopOffset] = (legacyBodyLineSize - legacyColumnGutterRuleOffset).ToString("0.######", CultureInfo.InvariantCulture) + " pt";
			double legacyColumnGutterRuleBottomOffset = UnitUtilities.ConvertStringValueToUnits(GetValue(MtData.mtColumnGutterRuleBottomOffset, "0 mm"), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
			// The bottom offset is the legacy offset plus 0.3 of the default font size. With the
			// defaults, 0 mm plus 9 × 0.3 gives "2.7 pt".
			dmt[MtData.mtColumnGutterRuleBottomOffset] = (legacyColumnGutterRuleBottomOffset + (defaultPointSize * 0.3)).ToString("0.######", CultureInfo.InvariantCulture) + " pt";

			// Always overwritten, whatever separator was stored.
			dmt[MtData.mtRunningHeaderBookNameChapterSeparator] = "figurespace";

			// The secondary project's guid is recorded only when a project with the stored name is
			// found.
			ScrText secondaryText = ScrTextCollection.Find(GetValue(MtData.mtDiglotSecondaryProject, ""));
			if (secondaryText != null)
			{
				dmt[MtData.mtDiglotSecondaryProjectGuid] = secondaryText.Guid.ToString();
			}

			// The document guid is looked up by the document name without a trailing ".indd",
			// ignoring case. When there is no entry, the fact is only traced and mtGuid is left as
			// it is.
			string docKey = StringUtilities.EnsureNotEndsWith(idDocument.Name, ".indd", StringComparison.InvariantCultureIgnoreCase);
			if (documentGuids.TryGetValue(docKey, out string guid))
			{
				dmt[MtData.mtGuid] = guid;
			}
			else
			{
				Trace.TraceInformation("### There was no document guid defined for " + idDocument.Name);
			}
		}


		// In 7.0 used to work with PA60 Main Titles. 
		private static IDTextFrame SetupHiddenTextFrame(InDesign.Document doc, InDesign.Page pg, InDesign.Layer hiddenLayer, PADocPreferences docPrefs, InDesign.ObjectStyle hiddenFrameStyle)
		{
			// Adds a frame on the hidden layer that covers the whole page. Its label is "toc"
			// followed by the page name, and its story direction and object style come from the
			// arguments.
			IDTextFrame frmHidden = pg.TextFrames.IDAdd(hiddenLayer);
			frmHidden.Label = "toc" + frmHidden.MyParentPage().Name;
			frmHidden.Name = "HiddenIntroFrame";
			frmHidden.GeometricBounds = pg.IDBounds();
			// When the new frame does not sit on a page, it is moved onto pg explicitly.
			if (frmHidden.ParentPage == null)
				frmHidden.Move(pg);
			frmHidden.SetStoryDirection(docPrefs);
			doc.ApplyObjectStyleToObject(frmHidden, hiddenFrameStyle, false, false);
			return frmHidden;
		}

		private static string SourceVersionToString(JobCreatedTypes sourceVersion)
		{
			return ((int)sourceVersion + 1).ToString() + ".0.0.0";
		}

		private static void FixDiglotStoryLabels(InDesign.Document doc, DocumentMetadata dmt)
		{
			// Only diglot documents are relabelled. Calling this twice would append the suffixes
			// twice.
			if (dmt[MtData.mtDiglot] == "Yes")
			{
				// Stops at the first matching frame. Frames threaded into the same story would
				// otherwise append the suffix more than once.
				foreach (IDTextFrame frame in doc.TextFrames.IDToList())
				{
					if (frame.Label == "body_DiglotSecondaryText")
					{
						frame.ParentStory.Label += "_secondary";
						break;
					}
				}

				// Same as above for the primary body story, which gets "_primary".
				foreach (IDTextFrame frame in doc.TextFrames.IDToList())
				{
					if (frame.Label == "body")
					{
						frame.ParentStory.Label += "_primary";
						break;
					}
				}
			}
		}

		private static void RemoveAllBracesFromMetadata(DocumentMetadata dm)
		{
			// Every MtData key is visited, and one surrounding pair of braces is removed: "{Yes}"
			// becomes "Yes".
			foreach (MtData value in Enum.GetValues(typeof(MtData)))
			{
				dm[value] = StringUtilities.EnsureNotEndsWith(StringUtilities.EnsureNotStartsWith(dm[value], "{", StringComparison.Ordinal), "}", StringComparison.Ordinal);
			}
		}

		private static void ReplaceTsrWithConditionalText(InDesign.TextStyleRange tsr, InDesign.Condition c, string data)
		{
			// The insertion point is taken before the range is emptied so that the new text lands
			// where the old text began.
			InDesign.InsertionPoint ip = tsr.InsertionPoints.IDFirst();
			tsr.Contents = "";
			// Resets the character formatting to the document's first character style before
			// inserting, then applies the condition to the inserted text.
			ip.ApplyCharacterStyle(tsr.IDParentUntilClassEncountered<InDesign.Document>().CharacterStyles.IDFirst());
			ip.Contents = data;
			ip.ApplyCondition(c);
		}

		private static void ReplaceParagraphWithConditionalText(InDesign.Paragraph p, InDesign.Condition c, string data)
		{
			// The paragraph style is captured before the contents are cleared, and it is reapplied
			// once the new text is in place.
			InDesign.ParagraphStyle ps = p.IDAppliedParagraphStyle();
			p.Contents = "";
			InDesign.InsertionPoint ip = p.InsertionPoints.IDFirst();
			ip.ApplyCharacterStyle(p.IDParentUntilClassEncountered<InDesign.Document>().CharacterStyles.IDFirst());
			// A trailing "\r" is ensured so that the replacement still ends the paragraph.
			ip.Contents = StringUtilities.EnsureEndsWith(data, "\r", StringComparison.Ordinal);
			ip.AppliedParagraphStyle = ps;
			ip.ApplyCondition(c);
		}

		private static void AdjustPrimaryImportFolderContents(MigrationJob sourceJob, ScrText newProject, string newJobName, string newJobPath, Dictionary<string, string> documentGuids)
		{
			string importDirectory = PathUtilities.GetImportDirectory(newProject, newJobName);
			// The primary project's import folder is handled with isPrimary set to true.
			AdjustImportFolderContents(sourceJob, newProject, newJobName, newJobPath, importDirectory, true, documentGuids);
		}

		private static void AdjustImportFolderContents(MigrationJob sourceJob, ScrText newProject, string newJobName, string newJobPath, string importDirectory, bool isPrimary, Dictionary<string, string> documentGuids)
		{
			// Creates the folder if it is missing, so that the file enumeration below never fails
			// on an absent directory.
			if (!Directory.Exists(importDirectory))
			{
				Directory.CreateDirectory(importDirectory);
			}
			if (sourceJob.JobCreatedVersion < JobCreatedTypes.PA6)
			{
				// Files from sources older than PA6 whose names match "?????.txt" get a "_combo"
				// suffix. For example, "01GEN.txt" becomes "01GEN_combo.txt".
				string[] files = Directory.GetFiles(importDirectory, "?????.txt");
				foreach (var fileName in files)
				{
					System.IO.File.Move(fileName, StringUtilities.EnsureNotEndsWith(fileName, ".txt", StringComparison.Ordinal) + "_combo.txt");
				}
			}

			// The file list is read again here, after the renames, so it holds the new names.
			foreach (string fname in Directory.GetFiles(importDirectory))
			{
				string fnameUpdated = fname;
				if (sourceJob.JobCreatedVersion < CurrentVersion)
				{
					if (isPrimary)
					{
						string fileName = Path.GetFileName(fname);
						if (fileName.StartsWith(sourceJob.ProjectName, StringComparison.OrdinalIgnoreCase))
						{
							// Drops the project name and the one character after it. With project
							// "ABC", "ABC_01GEN.txt" becomes "01GEN.txt".
							string postProjectName = fileName.Substring(sourceJob.ProjectName.Length + 1);
							// Removing the file name from the full path leaves the directory, into
							// which the shortened name is combined.
							string newFilename = Path.Combine(StringUtilities.EnsureNotEndsWith(fname, fileName, StringComparison.Ordinal), postProjectName);
							System.IO.File.Move(fname, newFilename);
							fnameUpdated = newFilename;
						}
					}
					else
					{
						// The same renaming as above, using the secondary project name for a
						// secondary folder.
						string fileName = Path.GetFileName(fname);
						if (fileName.StartsWith(sourceJob.SecondaryProjectName, StringComparison.OrdinalIgnoreCase))
						{
							string postProjectName = fileName.Substring(sourceJob.SecondaryProjectName.Length + 1);
							string newFilename = Path.Combine(StringUtilities.EnsureNotEndsWith(fname, fileName, StringComparison.Ordinal), postProjectName);
							System.IO.File.Move(fname, newFilename);
							fnameUpdated = newFilename;
						}
					}
				}

				// Notes files from sources older than PA6 are read as UTF-16 and written back as
				// UTF-8.
				if (fnameUpdated.EndsWith("_notes.txt", StringComparison.OrdinalIgnoreCase) && sourceJob.JobCreatedVersion < JobCreatedTypes.PA6)
				{
					string contentsUnicode = System.IO.File.ReadAllText(fnameUpdated, Encoding.Unicode);
					System.IO.File.WriteAllText(fnameUpdated, contentsUnicode, Encoding.UTF8);
				}

				if (fnameUpdated.EndsWith(".ini", StringComparison.OrdinalIgnoreCase))
				{
					IniFile iniFile;
					if (sourceJob.JobCreatedVersion < JobCreatedTypes.PA6)
					{
						// PA2 ini files are read as UTF-8, and other sources older than PA6 are
						// read as UTF-16.
						string contents = System.IO.File.ReadAllText(fnameUpdated, (sourceJob.JobCreatedVersion == JobCreatedTypes.PA2) ? Encoding.UTF8 : Encoding.Unicode);
						contents = contents.Replace("\\s", " "); // Scripture ref separator
						// Runs in a single pass, so three newlines in a row become two.
						contents = contents.Replace("\n\n", "\n");

						// Adjust metadata from lowercase to CamelCase
						foreach (string propertyName in DocumentMetadata.PropertyNames())
						{
							// Keys are rebuilt with a "pp" prefix. A lowercase "key = " becomes
							// the camel-case "Key=". For example, a property whose name ends in
							// FooterInside turns "ppfooterinside = " into "ppFooterInside=".
							string mtDataName = "pp" + propertyName.Substring(2);
							contents = contents.Replace(mtDataName.ToLowerInvariant() + " = ", mtDataName + "=");
						}
						// Adjust metadata from lowercase to CamelCase (Job Prefs entries added for PA50)
						IniFile specsFile = new IniFile(PathUtilities.GetJobSpecsPath(newProject, newJobName));
						specsFile.Load();
						foreach (var kvp in specsFile.ReadSection("TypesettingSpecs"))
						{
							if (kvp.Key.StartsWith("pp", StringComparison.Ordinal))
							{
								contents = contents.Replace(kvp.Key.ToLowerInvariant() + " = ", kvp.Key + "=");
							}
						}

						// Explicit replacements follow for keys that neither list above covers.
						// Several of them also rename the key, for example "centered" becomes
						// "Heading".
						contents = contents.Replace("ppsbnoteframenames = ", "ppSbNoteFrameNames=");
						contents = contents.Replace("ppidnumericalversion = ", "ppIdNumericalVersion=");
						contents = contents.Replace("ppsbbodycolcount = ", "ppSBBodyColCount=");
						contents = contents.Replace("ppsbbodyframeleft = ", "ppSBBodyFrameLeft=");
						contents = contents.Replace("ppsbbodyframeright = ", "ppSBBodyFrameRight=");
						contents = contents.Replace("ppsbmergedtext", "ppSBMergedText=");
						contents = contents.Replace("ppnamesdescriptionbasedon = ", "ppNamesDescriptionBasedOn=");
						contents = contents.Replace("ppnamesdescriptivefont = ", "ppNamesDescriptiveFont=");
						contents = contents.Replace("ppconcdescriptionitalic = ", "ppConcDescriptionItalic=");
						contents = contents.Replace("ppnameschapterfont = ", "ppNamesChapterFont=");
						contents = contents.Replace("ppconcdescriptioninclude = ", "ppConcDescriptionInclude=");
						contents = contents.Replace("ppnamesseesinclude = ", "ppNamesSeesInclude=");
						contents = contents.Replace("ppconcbookchapterwidth = ", "ppConcBookChapterWidth=");
						contents = contents.Replace("ppconcfontsize = ", "ppConcFontSize=");
						contents = contents.Replace("ppconcdescriptionindent = ", "ppConcDescriptionIndent=");
						contents = contents.Replace("ppnamesdescriptionitalic = ", "ppNamesDescriptionItalic=");
						contents = contents.Replace("ppnamesfontsize = ", "ppNamesFontSize=");
						contents = contents.Replace("ppnamesdescriptioninclude = ", "ppNamesDescriptionInclude=");
						contents = contents.Replace("ppnamesrepeatbooknames = ", "ppNamesRepeatBookNames=");
						contents = contents.Replace("ppconcdescriptionnextline = ", "ppConcDescriptionNextLine=");
						contents = contents.Replace("ppconcchapterverseseparator = ", "ppConcChapterVerseSeparator=");
						contents = contents.Replace("ppnamesfontname = ", "ppNamesFontName=");
						contents = contents.Replace("ppconcdescriptionbasedon = ", "ppConcDescriptionBasedOn=");
						contents = contents.Replace("ppconcfontname = ", "ppConcFontName=");
						contents = contents.Replace("ppconcrefwidth = ", "ppConcRefWidth=");
						contents = contents.Replace("ppconccolwidth = ", "ppConcColWidth=");
						contents = contents.Replace("ppnamesseesnextline = ", "ppNamesSeesNextLine=");
						contents = contents.Replace("ppconcchapterformatbold = ", "ppConcChapterFormatBold=");
						contents = contents.Replace("ppnamesdescriptionindent = ", "ppNamesDescriptionIndent=");
						contents = contents.Replace("ppconcseesbasedon = ", "ppConcSeesBasedOn=");
						contents = contents.Replace("ppconcseesinclude = ", "ppConcSeesInclude=");
						contents = contents.Replace("ppnameschapterverseseparator = ", "ppnamesChapterVerseSeparator=");
						contents = contents.Replace("ppconcseesnextline = ", "ppConcSeesNextLine=");
						contents = contents.Replace("ppnamesmultiplierprefix = ", "ppNamesMultiplierPrefix=");
						contents = contents.Replace("ppconcdescriptivefont = ", "ppConcDescriptiveFont=");
						contents = contents.Replace("ppconcchapterfont = ", "ppConcChapterFont=");
						contents = contents.Replace("ppnamesdescriptionnextline = ", "ppNamesDescriptionNextLine=");
						contents = contents.Replace("ppnameschapterformatbold = ", "ppNamesChapterFormatBold=");
						contents = contents.Replace("ppnamesseesbasedon = ", "ppNamesSeesBasedOn=");
						contents = contents.Replace("ppnamescol1width = ", "ppNamesCol1Width=");
						contents = contents.Replace("ppnamescol2width = ", "ppNamesCol2Width=");
						contents = contents.Replace("ppnamescol3width = ", "ppNamesCol3Width=");
						contents = contents.Replace("ppseparatenotesfile = ", "ppSeparateNotesFile=");
						contents = contents.Replace("ppspacingtitlecenteredchapterinterline = ", "ppSpacingTitleHeadingChapterInterline=");
						contents = contents.Replace("ppspacingtitlecenteredchaptermarginbottom = ", "ppSpacingTitleHeadingChapterMarginBottom=");
						contents = contents.Replace("ppfonttitlecenteredchaptersize = ", "ppFontTitleHeadingChapterSize=");
						contents = contents.Replace("ppspacingtitlecenteredchaptermargintop = ", "ppSpacingTitleHeadingChapterMarginTop=");
						contents = contents.Replace("ppfonttitlecenteredchapterstyle = ", "ppFontTitleHeadingChapterStyle=");
						contents = contents.Replace("ppfootnotecallerfontstyle = ", "ppFootnoteCallerFontStyle=");
						contents = contents.Replace("ppfootnotereferencefontstyle = ", "ppFootnoteReferenceFontStyle=");
						contents = contents.Replace("ppcrossreferencecallerfontstyle = ", "ppCrossReferenceCallerFontStyle=");
						contents = contents.Replace("ppfootnoteincludereference = ", "ppFootnoteIncludeReference=");
						contents = contents.Replace("ppspacebetweenftandxt = ", "ppSpaceBetweenFtAndXt=");
						contents = contents.Replace("pprunningheaderincludeverses = ", "ppRunningHeaderIncludeVerses=");
						contents = contents.Replace("pprunningheaderreferencelocation = ", "ppRunningHeaderReferenceLocation=");
						contents = contents.Replace("pprunningheaderpagenumberlocation = ", "ppRunningHeaderPageNumberLocation=");
						
						// The whole pptypesettingjob line is dropped, including its value.
						contents = Regex.Replace(contents, "pptypesettingjob = .*\n", ""); // All updated values are now unneeded

						// Any line still starting with "pp", a lowercase letter and " =" was not
						// converted. The exception names every such key and is thrown before this
						// ini is rewritten.
						var matches = Regex.Matches(contents, "^(pp[a-z][a-zA-Z0-9]*) =", RegexOptions.Multiline);
						if (matches.Count > 0)
						{
							throw new FormatException($"The ini file contains {matches.Count} unconverted fields. List: {String.Join(",", matches.Cast<Match>().Select(x => x.Groups[1].Value))}");
						}

						// UpdateIni applies further version-specific edits to the text before it
						// is saved.
						contents = UpdateIni(contents, fnameUpdated, sourceJob.JobCreatedVersion);

						System.IO.File.WriteAllText(fnameUpdated, contents, Encoding.UTF8);

						// Remove Merged Text, which might be different
						if (contents.Contains("ppSBMergedText"))
						{
							// The file is reread as lines. The ppSBMergedText line is dropped
							// together with the lines that follow it, up to the next line starting
							// with "pp".
							List<string> fileContents = System.IO.File.ReadAllLines(fnameUpdated, Encoding.UTF8).ToList();
							List<string> newFileContents = new List<string>();
							bool skip = false;
							foreach (string line in fileContents)
							{
								if (line.Contains("ppSBMergedText"))
								{
									skip = true;
								}
								else if (line.StartsWith("pp", StringComparison.Ordinal) & skip)
								{
									skip = false;
								}
								if (!skip)
								{
									newFileContents.Add(line);
								}
							}
							System.IO.File.WriteAllLines(fnameUpdated, newFileContents, Encoding.UTF8);
						}

						// Works on the file on disk, which is why the text has to be written
						// before this call.
						AddPA70ImportINIValues(fnameUpdated, newProject, newJobName, documentGuids);
					}
					iniFile = new IniFile(fnameUpdated); // Must re-initialize since we modified outside of IniFile
					iniFile.Load();
					// Removed from every ini, whatever its source version.
					iniFile.Remove("Settings", "ppTypesettingJob");
					iniFile.Remove("Settings", "ppFootnoteReferenceFontStyle");
					if (isPrimary)
					{
						// Only the primary ini receives the new job folder, the job name and the
						// project identity.
						iniFile.Write("Settings", "ppJobFolder", newJobPath);
						iniFile.Write("Settings", "ppJobName", newJobName);
						iniFile.Write("Settings", "ppPtwProject", newProject.Settings.AnnotatedName);
						iniFile.Write("Settings", "ppProjectGuid", newProject.Guid.Id);
						iniFile.Write("Settings", "ppProjectName", newProject.Name);
						// Writes the current value back, or "Yes" when there is none, so that the
						// key is always present.
						iniFile.Write("Settings", "ppShowFigReference", iniFile.Read("Settings", "ppShowFigReference", "Yes"));
						// For sources of PA3 or earlier, the secondary diglot column width is
						// converted as well.
						if (sourceJob.JobCreatedVersion <= JobCreatedTypes.PA3)
							iniFile.Write("Settings", "ppDiglotSecondaryProjectColWidth", FixDiglotColumnWidth(iniFile.Read("Settings", "ppDiglotSecondaryProjectColWidth", "")));
					}

					// Every ini is stamped with the current data and program versions.
					iniFile.Write("Settings", "ppPADataVersion", PAGlobal.AppDataVersion);
					iniFile.Write("Settings", "ppPAProgramVersion", PAGlobal.AppVersion);

					// Last thing to do is deal with breaking changes
					if (sourceJob.JobCreatedVersion < JobCreatedTypes.PA6)
					{
						// For sources older than PA6, each breaking change under development is
						// set from its table value, and then any change still missing gets a
						// value.
						foreach (KeyValuePair<BreakingChangesEnum, bool> kvp in BreakingChanges.UnderDevelopment)
						{
							BreakingChanges.SetValue(iniFile, kvp.Key, kvp.Value);
						}
						BreakingChanges.SetMissingValues(iniFile, true);
					}

					// Clean out no longer used Vars
					iniFile.Remove("Settings", "OutputFile");
					// Obsolete keys are removed after the writes above.
					iniFile.Remove("Settings", "IndividualBooks");
					iniFile.Remove("Settings", "ppRunningHeaderIncludeVerses");
					iniFile.Remove("Settings", "ppRunningHeaderPageNumberLocation");
					iniFile.Remove("Settings", "ppRunningHeaderReferenceLocation");

					// Nothing done through IniFile reaches the file until this save.
					iniFile.Save();
				}
			}
		}
	}
}
