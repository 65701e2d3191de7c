using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// The InDesign tagged-text stylesheet of the book being converted (the primary column of a
	/// diglot): the job's saved stylesheet, with the styles that the converted text uses marked
	/// as used so that only they are written (AsStr).
	/// </summary>
	public class PrimaryInDesignStylesheet : InDesignStylesheet
	{
		private static readonly Regex ParaStyleTag = new Regex(@"<ParaStyle:([^>]+)>");
		private static readonly Regex CharStyleTag = new Regex(@"<CharStyle:([^>]+)>");

		public PrimaryInDesignStylesheet(Dictionary<string, string> vrs, string bookName, string jobName) : base(vrs, bookName, jobName)
		{
		}

		/// <summary>
		/// Reads the default stylesheet, its default style given the job's size and leading where it
		/// sets none (as the document's text defaults give it), takes on it the styles the job names
		/// (ppUseSavedStylesheet: "Current" for the job's Current.txt, a template "x.isty" or "x.tb"
		/// (tb_x.isty) in the styles and templates folder) and marks the styles used by the text.
		/// </summary>
		public static PrimaryInDesignStylesheet CreateInDesignStylesheet(Dictionary<string, string> vrs, string text, string section,
			bool suppressCurrentTxtError, string bookName)
		{
			var jobName = vrs.TryGetValue("ppJobName", out var name) ? name : "";
			var stylesheet = new PrimaryInDesignStylesheet(vrs, bookName, jobName);
			var path = StylesheetPath(vrs, suppressCurrentTxtError, jobName);
			stylesheet.ParseStyleSheet(File.ReadAllText(PathUtilities.DefaultStyleSheetPath));
			// The default style takes the job's size and leading where it sets none, as the document's text defaults give
			// them (the saved specifications may hold a measurement "ppX" empty, its value in "ssX").
			foreach (var feature in new Dictionary<string, string> { { "cSize", "FontSize" }, { "cLeading", "SpacingInterline" } })
				if (stylesheet.ParaStyles.TryGetValue("default", out var style) && !style.HasFeature(feature.Key))
					style.MergeFeature(feature.Key, UnitUtilities.ConvertStringValueToUnits(vrs["pp" + feature.Value] != "" ? vrs["pp" + feature.Value] : vrs["ss" + feature.Value],
						MeasuringUnits.MuPoints, MeasuringUnits.MuPoints).ToString(System.Globalization.CultureInfo.InvariantCulture));
			// A saved style file (current.txt, a template) holds only each style's changed settings
			// ("[DefineParaStyle:name]", a line "\ttag:\tcurrent=...\toriginal=..." each): their
			// current values go on the stylesheet's styles, a style it lacks added.
			if (path != PathUtilities.DefaultStyleSheetPath)
				foreach (var saved in Template.ParseTemplateStyles(File.ReadAllText(path)))
				{
					var styles = saved.Key.StartsWith("[DefinePara", System.StringComparison.Ordinal) ? stylesheet.ParaStyles : stylesheet.CharStyles;
					var styleName = saved.Key.Substring(saved.Key.IndexOf(':') + 1).TrimEnd(']');
					if (!styles.ContainsKey(styleName))
						styles[styleName] = TaggedTextStyle.Create("<" + saved.Key.Substring(1, saved.Key.IndexOf(':') - 1) + ":" + styleName + ">");
					foreach (var feature in saved.Value.Features.Values)
						styles[styleName].MergeFeature(feature.Name, feature.Current);
				}
			stylesheet.MarkUsedMarkers(text ?? "");
			return stylesheet;
		}

		private static string StylesheetPath(Dictionary<string, string> vrs, bool suppressCurrentTxtError, string jobName)
		{
			vrs.TryGetValue("ppUseSavedStylesheet", out var saved);
			saved = saved ?? "";
			if (saved.EndsWith(".tb", System.StringComparison.Ordinal))
				saved = "tb_" + saved.Substring(0, saved.Length - 3) + ".isty";
			if (saved.EndsWith(".isty", System.StringComparison.OrdinalIgnoreCase))
			{
				var templatePath = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, saved);
				if (File.Exists(templatePath))
					return templatePath;
			}
			else if (saved == "Current" && vrs.TryGetValue("ppJobFolder", out var jobFolder))
			{
				var currentPath = Path.Combine(jobFolder, "current.txt");
				if (File.Exists(currentPath))
					return currentPath;
				if (!suppressCurrentTxtError)
					PALog.Warning($"{jobName}: \"{currentPath}\" is missing, so the default stylesheet is used.",
						string.Format(Localizer.Str("{0}: \"{1}\" is missing, so the default stylesheet is used."), jobName, currentPath));
			}
			if (!File.Exists(PathUtilities.DefaultStyleSheetPath))
				throw new InvalidPADataException($"The stylesheet \"{PathUtilities.DefaultStyleSheetPath}\" is missing.",
					string.Format(Localizer.Str("The stylesheet \"{0}\" is missing."), PathUtilities.DefaultStyleSheetPath));
			return PathUtilities.DefaultStyleSheetPath;
		}

		/// <summary>The leading of the default paragraph style, as the tagged text writes it.</summary>
		public string Leading => GetAbsoluteMarkerValue("default", "cLeading");

		/// <summary>The value of a feature of a paragraph style, taken from the styles it is based on where it has none.</summary>
		public string GetAbsoluteMarkerValue(string marker, string feature) =>
			ParaStyles.TryGetValue(marker, out var style) ? style.GetValueConsideringInheritance(feature, ParaStyles) : "";

		public bool HasSpaceBefore(string marker)
		{
			var value = GetAbsoluteMarkerValue(marker, "pSpaceBefore");
			return value != "" && ParseUtilities.SafeParseDouble(Regex.Replace(value, "[^0-9.]", "")) > 0;
		}

		public bool HasColumnSpan(string marker)
		{
			var value = GetAbsoluteMarkerValue(marker, "pSpanColumnType");
			return value != "" && value != "SingleColumn";
		}

		/// <summary>Marks a paragraph style used, making a placeholder (with a warning) for an unknown one.</summary>
		public void CheckParaStyle(string marker)
		{
			CheckAndWarnForUnknownParagraphStyle(marker);
			ParaStyles[marker].Used = true;
		}

		/// <summary>Marks a character style used, making a placeholder (with a warning) for an unknown one.</summary>
		public void CheckCharStyle(string styleName)
		{
			if (!CharStyles.ContainsKey(styleName))
				CharStyles[styleName] = WarnForUnknownCharacterStyle(styleName, null);
			CharStyles[styleName].Used = true;
		}

		/// <summary>Marks the paragraph and character styles that tagged text uses.</summary>
		public void MarkUsedMarkers(string taggedText)
		{
			foreach (Match match in ParaStyleTag.Matches(taggedText))
				CheckParaStyle(match.Groups[1].Value);
			foreach (Match match in CharStyleTag.Matches(taggedText))
			{
				var styleName = match.Groups[1].Value;
				if (!CharStyles.ContainsKey(styleName))
					CharStyles[styleName] = WarnForUnknownCharacterStyle(styleName, taggedText);
				CharStyles[styleName].Used = true;
			}
		}

		/// <summary>The same for the text of study Bible notes, which goes into their own frames (its tags escaped in the hidden text that carries it).</summary>
		public void MarkUsedSBNoteMarkers(string noteText) => MarkUsedMarkers(noteText.Replace(@"\<", "<").Replace(@"\>", ">"));

		public void LogCharStyles(string method, string label) =>
			PALog.Progress(method, label, string.Join(", ", CharStyles.Where(s => s.Value.Used).Select(s => s.Key)));

		public string AsStr() => AsStr(null);
	}
}
