using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Users;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant
{
	/// <summary>
	/// Exports the layout's paragraph and character styles, compares them with the stylesheet the
	/// job's specifications generate, and appends the differences to the job's current style file
	/// (the VB program's ClsExportStyles does the same for its documents).
	/// </summary>
	public class ExportStyles
	{
		private readonly Document idDoc;
		private readonly ScrText scrText;
		private readonly PADocPreferences docPreferences;
		private readonly Job job;

		public ExportStyles(Document idDoc, ScrText scrText, PADocPreferences docPreferences, Job job)
		{
			this.idDoc = idDoc;
			this.scrText = scrText;
			this.docPreferences = docPreferences;
			this.job = job;
		}

		/// <summary>
		/// Writes the styles whose settings in the layout differ from the generated ones into the
		/// job's current style file (a section's file, e.g. NT_current.txt) and a copy of it in the
		/// import folder; with displayMessage the user is told where.
		/// </summary>
		public void ExportModifiedStylesToCurrent(bool displayMessage, PADocument paDocument)
		{
			// The part of the document name before ".indd" names the section.
			var docName = idDoc.Name.Substring(0, idDoc.Name.IndexOf(".indd", StringComparison.Ordinal));
			var exportFilespec = Path.Combine(job.ImportDirectory, "stylesExport.txt");
			var docPrefix = PAUtilities.GetSectionPrefix(docName);
			if (docPrefix.Length > 0)
				docPrefix += "_";
			// Jobs made before PA 2 keep the file beside their documents.
			var currentFilespec = job.JobCreationPaVersion < JobCreatedTypes.PA2
				? idDoc.FilePath.TrimEnd('\\', '/') + Path.DirectorySeparatorChar + docPrefix + "current.txt"
				: Path.Combine(job.JobDirectory, docPrefix + "current.txt");
			var docCurrentFilespec = Path.Combine(job.ImportDirectory, scrText.Name + "_" + docName + "_current.txt");
			var objectStylesMasterDoc = Path.Combine(job.JobDirectory, "ObjectStylesMasterDoc.indd");
			var usingSavedStyle = job.JobSpecs.GetValue("ppUseSavedStylesheet").Equals("current", StringComparison.OrdinalIgnoreCase);

			if (!ExportLayoutStyles(exportFilespec, objectStylesMasterDoc, paDocument))
				return;
			var layoutStyles = ParseStylesheet(File.ReadAllText(exportFilespec, Encoding.Unicode));
			paDocument.ProgressFormSetValue(9);
			var generatedStyles = ParseStylesheet(GetJobStyles(docName));
			paDocument.ProgressFormSetValue(10);

			// In the file "current=" holds the layout's value and "original=" the generated one.
			var diffStyles = layoutStyles.Select(style => CompareStyle(generatedStyles.FirstOrDefault(s => s.Key == style.Key), style, layoutStyles, generatedStyles))
				.Where(s => s.Length > 0).ToList();

			if (!usingSavedStyle)
				File.Delete(currentFilespec);
			else if (!File.Exists(currentFilespec) && File.Exists(docCurrentFilespec))
				File.Copy(docCurrentFilespec, currentFilespec);
			if (BreakingChanges.GetValue(job.JobSpecs.GetSavedSpecs(), BreakingChangesEnum.LeftCenterRightCapital) && job.JobSpecs.GetValue("ppRTL") == "Yes")
				diffStyles = diffStyles.Select(SwapRTL).ToList();

			ExportDifferences(currentFilespec, diffStyles);
			File.Copy(currentFilespec, docCurrentFilespec, true);
			var jobCurrent = Path.Combine(job.JobDirectory, "current.txt");
			if (!File.Exists(jobCurrent))
				File.WriteAllText(jobCurrent, "# Initially created empty by PA export styles when a non-canonical book was being exported.\r\n", Encoding.Unicode);
			if (displayMessage)
				UI.TestableMessageBox("Finished exporting stylesheet to " + currentFilespec, Localizer.Str("Finished exporting stylesheet to ") + currentFilespec,
					Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		/// <summary>Left and right swap in the values written for a right-to-left job (through a placeholder, so no swap is undone).</summary>
		private static string SwapRTL(string s)
		{
			const string prop = "\r\n\t";
			const string align = prop + "pTextAlignment:\tcurrent=";
			return s.Replace(prop + "pLeftIndent:", prop + "pRRiigghhttIndent:").Replace(prop + "pRightIndent:", prop + "pLeftIndent:")
				.Replace(align + "Left", align + "RRiigghhtt").Replace(align + "Right", align + "Left")
				.Replace(align + "JustifyLeft", align + "JustifyRRiigghhtt").Replace(align + "JustifyRight", align + "JustifyLeft")
				.Replace(prop + "pRuleBelowLeftIndent:", prop + "pRuleBelowRRiigghhttIndent:").Replace(prop + "pRuleBelowRightIndent:", prop + "pRuleBelowLeftIndent:")
				.Replace(prop + "pRuleAboveLeftIndent:", prop + "pRuleAboveRRiigghhttIndent:").Replace(prop + "pRuleAboveRightIndent:", prop + "pRuleAboveLeftIndent:")
				.Replace("RRiigghhtt", "Right");
		}

		/// <summary>The stylesheet the job's specifications generate for the document's book (problems are shown).</summary>
		private string GetJobStyles(string docName)
		{
			var specs = job.JobSpecs.GetSavedSpecs();
			specs["ppIdNumericalVersion"] = PAGlobal.IDVersion.FullReleaseNumber;
			specs["ppJobFolder"] = job.JobDirectory;
			var text = scrText.GetText(new VerseRef(docPreferences.GuessBookNum, 1, 1), false, true);
			PALog.Init();
			var stylesheet = PrimaryInDesignStylesheet.CreateInDesignStylesheet(specs, text, PAUtilities.GetSectionPrefix(docName), false, docName);
			var result = PALog.Result();
			if (!result.Item1)
				UI.TestableMessageBox(result.Item2, result.Item3, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
			return string.Join("\r\n", stylesheet.CharStyles.Values.Concat(stylesheet.ParaStyles.Values).Select(style => style.Definition));
		}

		/// <summary>The paragraph and character style definitions of a tagged-text stylesheet (a repeated style: its first definition).</summary>
		private static List<ExportStyle> ParseStylesheet(string stylesheet)
		{
			var lines = stylesheet.Split(new[] { "\r\n" }, StringSplitOptions.None);
			// A stylesheet on one line is split at its definitions.
			if (lines.Length < 5)
				lines = Regex.Split(stylesheet, "(?=<Define)");
			var styles = new List<ExportStyle>();
			foreach (var line in lines.Where(l => l.StartsWith("<DefinePara", StringComparison.Ordinal) || l.StartsWith("<DefineChar", StringComparison.Ordinal)))
			{
				var style = new ExportStyle(line);
				if (!styles.Any(s => s.Key == style.Key))
					styles.Add(style);
			}
			return styles;
		}

		/// <summary>
		/// Exports every style of the layout: a copy of the document (ObjectStylesMasterDoc.indd)
		/// is cut down to one page with one frame holding a paragraph in each paragraph style and a
		/// word in each character style, whose story is exported as tagged text; the copy, with the
		/// layout's object styles, is exported as the job's ObjectStylesMasterDoc.idml.
		/// </summary>
		private bool ExportLayoutStyles(string exportFilespec, string objectStylesMasterDoc, PADocument paDocument)
		{
			File.Copy(idDoc.FullName, objectStylesMasterDoc, true);
			var copy = (Document)PAGlobal.IDApp.Open(objectStylesMasterDoc, true);
			paDocument.ProgressFormSetValue(3);
			for (var i = copy.Pages.Count; i >= 2; i--)
				copy.Pages.IDItem(i).Delete();
			var page = copy.Pages.IDFirst();
			for (var i = page.PageItems.Count; i >= 1; i--)
				IDO.Delete(page.PageItems[i]);
			paDocument.ProgressFormSetValue(4);
			page = copy.Pages.Add(idLocationOptions.idAtEnd);
			copy.Pages.IDFirst().Delete();
			var frame = page.TextFrames.IDAdd();
			IDUtilities.SetStoryDirection(frame, docPreferences);
			paDocument.ProgressFormSetValue(5);

			var story = frame.ParentStory;
			// Styles whose names start with "[" are the host's own.
			foreach (var style in copy.ParagraphStyles.IDToList().Where(s => !s.Name.StartsWith("[", StringComparison.Ordinal)))
			{
				var ip = story.InsertionPoints.IDLast();
				ip.Contents = style.Name + "\r";
				IDUtilities.MyApplyParagraphStyle(ip.Paragraphs.IDLast(), style, true);
			}
			paDocument.ProgressFormSetValue(6);
			foreach (var style in copy.CharacterStyles.IDToList().Where(s => !s.Name.StartsWith("[", StringComparison.Ordinal)))
			{
				var ip = story.InsertionPoints.IDLast();
				ip.Contents = style.Name + " ";
				IDUtilities.MyApplyCharacterStyle(ip.Characters.IDFirst(), style);
			}
			var exported = IDUtilities.ExportStoryToFile(story, exportFilespec, false);
			frame.Delete();
			paDocument.ProgressFormSetValue(7);
			// The copy keeps no styles of its own.
			foreach (var style in copy.ParagraphStyles.IDToList().Where(s => !s.Name.StartsWith("[", StringComparison.Ordinal)).Reverse())
				style.Delete();
			paDocument.ProgressFormSetValue(8);
			foreach (var style in copy.CharacterStyles.IDToList().Where(s => !s.Name.StartsWith("[", StringComparison.Ordinal)).Reverse())
				style.Delete();
			copy.Save();
			IDO.Export(copy, idExportFormat.idInDesignMarkup, PathUtilities.GetObjectStylesPath(job.JobDirectory));
			copy.Close(idSaveOptions.idYes);
			return exported;
		}

		/// <summary>Each number as its parsed value ("12.500pt" as "12.5pt"), so that number formats alone differ in nothing.</summary>
		private static string StandardizeValues(string s) =>
			Regex.Replace(s, @"([0-9]+\.?[0-9]*)", m => ParseUtilities.ParseDouble(m.Value).ToString());

		/// <summary>
		/// "[key]" and a line "tag:\tcurrent=...\toriginal=..." for each setting of the style whose
		/// value (its own, or the one it inherits) differs; "" when none does. A style of the layout
		/// that the generated stylesheet lacks is marked so.
		/// </summary>
		private string CompareStyle(ExportStyle generated, ExportStyle layout, List<ExportStyle> layoutStyles, List<ExportStyle> generatedStyles)
		{
			var inGenerated = generated != null;
			generated = generated ?? new ExportStyle();
			var header = "\r\n[" + layout.Key + "]" + (inGenerated ? "" : " ===style not in original stylesheet===");
			var replacements = new StringBuilder();
			var reported = new List<string>();
			var alwaysReport = layout.StyleName.StartsWith("i", StringComparison.Ordinal) && layout.StyleName.IndexOf("_", StringComparison.Ordinal) > 0;

			void Report(string tagName, string current, string original)
			{
				if (replacements.Length == 0)
					replacements.Append(header);
				replacements.Append("\r\n\t" + tagName + ":\tcurrent=" + (current.Length == 0 ? "*default*" : current) +
					"\toriginal=" + (original.Length == 0 ? "*none*" : original));
			}

			foreach (var layoutFeature in layout.Features)
			{
				var generatedFeature = generated.Features?.FirstOrDefault(f => f.TagName == layoutFeature.TagName);
				string current, original;
				if (layoutFeature.Value != "" && (generatedFeature == null || layoutFeature.Value != generatedFeature.Value))
				{
					current = layoutFeature.Value;
					original = generatedFeature?.Value ?? "";
				}
				else
				{
					current = layout.GetLowestCommonValue(layoutFeature.TagName, layoutStyles);
					original = generatedFeature == null ? "" : generated.GetLowestCommonValue(layoutFeature.TagName, generatedStyles);
				}
				if (StandardizeValues(original) != StandardizeValues(current) || alwaysReport)
				{
					reported.Add(layoutFeature.TagName);
					Report(layoutFeature.TagName, current, original);
				}
			}

			// The settings only the generated style has; a paragraph style based on nothing takes
			// the value the document gives it.
			var isOrphanedChildStyle = layout.GetBasedOnName() == null && layout.Key.Contains("DefineParaStyle");
			foreach (var generatedFeature in (generated.Features ?? new List<ExportStyleFeature>()).Where(f => !reported.Contains(f.TagName)))
			{
				var layoutFeature = layout.Features?.FirstOrDefault(f => f.TagName == generatedFeature.TagName);
				string current, original;
				if (generatedFeature.Value != "" && (layoutFeature == null || layoutFeature.Value != generatedFeature.Value))
				{
					original = generatedFeature.Value;
					current = layoutFeature == null ? layout.GetLowestCommonValue(generatedFeature.TagName, layoutStyles) : layoutFeature.Value;
				}
				else
				{
					current = layout.GetLowestCommonValue(generatedFeature.TagName, layoutStyles);
					original = generated.GetLowestCommonValue(generatedFeature.TagName, generatedStyles);
				}
				if (StandardizeValues(original) == StandardizeValues(current))
					continue;
				if (current.Length == 0 && isOrphanedChildStyle)
				{
					current = layout.GetCurrentValue(generatedFeature.TagName, idDoc);
					if (StandardizeValues(original) == StandardizeValues(current))
						continue;
				}
				Report(generatedFeature.TagName, current, original);
			}
			return replacements.ToString();
		}

		/// <summary>Appends a header line and the differences to the style file (UTF-16, as it is read).</summary>
		private static void ExportDifferences(string filespec, List<string> diffStyles)
		{
			var allStyles = File.Exists(filespec) ? File.ReadAllText(filespec, Encoding.Unicode) : "";
			if (allStyles.Length > 5)
				allStyles += "\r\n\r\n";
			const string headerLine = "# ========== Styles exported by {0} at {1} using PA {2} ==========";
			// The program's test mode writes fixed words, so the file is the same from run to run.
			allStyles += (UI.TestMode ? string.Format(headerLine, "User", "Date", "Version")
				: string.Format(headerLine, RegistrationInfo.UserName, DateTime.Now.ToString("u"), PAGlobal.AppVersion)) + "\r\n";
			File.WriteAllText(filespec, allStyles + string.Concat(diffStyles) + "\r\n", Encoding.Unicode);
		}
	}
}
