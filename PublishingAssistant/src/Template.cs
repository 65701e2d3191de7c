using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Documents;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// Style templates: a job's specifications saved as a template (.isty, or a template bundle .tb)
	/// in the styles and templates folder, and the style sections of template and current style
	/// files ("[DefineParaStyle:name]" and a "\ttag:\tcurrent=...\toriginal=..." line for each
	/// changed setting, as style export writes them). The VB program's ClsTemplate makes templates
	/// the same way.
	/// </summary>
	public static class Template
	{
		private const string NotInOriginalMark = " ===style not in original stylesheet===";

		/// <summary>
		/// Asks for the template's name (and sample image) and writes the template from the job's
		/// specifications, the styles of the template the job uses (jobStylesheet, "" for none) and,
		/// when chosen, the job's current style files.
		/// </summary>
		public static DialogResult CreateTemplate(Job job, string jobStylesheet)
		{
			if (!PromptForStyleChangesInDoc(job))
				return DialogResult.Cancel;
			string templateName, sampleImage;
			bool useCurrentFiles;
			using (var form = new CreateTemplateForm(job))
			{
				if (form.PAShowDialog() == DialogResult.Cancel)
					return DialogResult.Cancel;
				templateName = form.TemplateName;
				sampleImage = form.TemplateSampleImageFileName;
				useCurrentFiles = form.UseCurrentFiles;
			}
			var stylesAndTemplates = PathUtilities.StylesAndTemplatesDirectory;
			if (File.Exists(Path.Combine(stylesAndTemplates, templateName)) &&
				UI.TestableMessageBox("A template with this name already exists. Do you want to overwrite it?",
					Localizer.Str("A template with this name already exists. Do you want to overwrite it?"), Localizer.Str("Create Template"),
					MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) == DialogResult.Cancel)
				return DialogResult.Cancel;
			var isIsty = templateName.EndsWith(".isty", StringComparison.OrdinalIgnoreCase);
			templateName = Path.GetFileNameWithoutExtension(templateName);

			var istyPath = Path.Combine(job.JobDirectory, templateName + ".isty");
			// "Base.isty" is the template Base, "Base.tb" its bundle's tb_Base.
			var templatePrefix = jobStylesheet.EndsWith(".isty", StringComparison.Ordinal) ? Path.GetFileNameWithoutExtension(jobStylesheet)
				: jobStylesheet.EndsWith(".tb", StringComparison.Ordinal) ? "tb_" + Path.GetFileNameWithoutExtension(jobStylesheet) : "";
			var fileText = "# Publishing Assistant Generated Template:" + templateName + "\r\n" +
				(sampleImage != "" ? "#SampleImage=" + templateName + ".isty.jpg\r\n" : "") + GetJobSpecsAsText(job.JobSpecs.GetSavedSpecs());
			var newFiles = new List<string>();
			AddTemplateStyles(job, templatePrefix, templateName, ref fileText, newFiles);
			var currentFiles = useCurrentFiles ? FileUtils.GetFilesInFolder(job.JobDirectory, "*current.txt", false) : new List<FileInfo>();
			if (!SaveCurrentFilesToChildTemplates(currentFiles, newFiles, ref fileText, istyPath))
				return DialogResult.Cancel;
			File.WriteAllText(istyPath, fileText, Encoding.Unicode);
			newFiles.Add(istyPath);
			if (sampleImage != "")
				SaveSampleImage(sampleImage, istyPath + ".jpg", newFiles);

			// The files move to the styles and templates folder; a bundle then takes them in.
			var added = new List<string>();
			foreach (var createdFile in newFiles)
			{
				var newFileName = Path.Combine(stylesAndTemplates, Path.GetFileName(createdFile));
				FileUtils.CopyFile(createdFile, newFileName, true);
				added.Add(newFileName);
				File.Delete(createdFile);
				if (newFileName.EndsWith(".isty", StringComparison.Ordinal))
					istyPath = newFileName;
			}
			if (!isIsty)
			{
				var bundlePath = Path.Combine(stylesAndTemplates, templateName + ".tb");
				File.Delete(bundlePath);
				new TemplateBundle(bundlePath, false).WriteFilesToZip(job, templateName);
				added.ForEach(File.Delete);
				istyPath = bundlePath;
			}
			UI.TestableMessageBox("Successfully created template: \r\n\r\n" + istyPath, Localizer.Str("Successfully created template: ") + "\r\n\r\n" + istyPath,
				Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information);
			return DialogResult.OK;
		}

		/// <summary>
		/// With the job's document open, asks whether to take its style changes in first (Yes
		/// exports them to the current style file); false only when the user cancels.
		/// </summary>
		private static bool PromptForStyleChangesInDoc(Job job)
		{
			if (PAGlobal.IDApp == null || PAGlobal.IDApp.Documents.Count == 0 ||
				!ActiveCacheUtilities.GetActiveDocument(out PADocument doc, out PABook book) || book.IdBook.Name != job.JobName + ".indb")
				return true;
			var message = string.Format("Do you wish to include any style changes found in the open InDesign document \"{0}\"?", doc.IDDoc.Name) +
				"\r\nSelecting \"Yes\" will run \"Export styles to current\"";
			var localized = string.Format(Localizer.Str("Do you wish to include any style changes found in the open InDesign document \"{0}\"?"), doc.IDDoc.Name) +
				"\r\n" + Localizer.Str("Selecting \"Yes\" will run \"Export styles to current\"");
			var answer = UI.TestableMessageBox(message, localized, Localizer.Str("Create Template"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
			if (answer == DialogResult.Yes)
				doc.DoExportCurrent(job, false);
			return answer != DialogResult.Cancel;
		}

		/// <summary>The job's specifications as "ppName=value" lines, without those that tie them to the job and its project.</summary>
		private static string GetJobSpecsAsText(Dictionary<string, string> specs)
		{
			var jobOwn = new[] { "ppUseSavedStylesheet", "ppTypesettingJob", "ppPtwProject", "ppProjectName", "ppProjectGuid", "ppJobName",
				"ppJobFolder", "ppDiglotSecondaryProject", "ppDiglotSecondaryProjectGuid", "ppDiglotSecondaryProjectJob" };
			return string.Concat(specs.Where(s => s.Key.StartsWith("pp", StringComparison.Ordinal) && !jobOwn.Contains(s.Key))
				.Select(s => s.Key + "=" + s.Value + "\r\n"));
		}

		/// <summary>
		/// The styles of the template the job uses go into the new template's text, and its child
		/// templates (Base_intro.istyp, ...) to the job folder under the new name.
		/// </summary>
		private static void AddTemplateStyles(Job job, string templateName, string newTemplateName, ref string fileText, List<string> writtenFiles)
		{
			if (templateName == "")
				return;
			var stylesAndTemplates = PathUtilities.StylesAndTemplatesDirectory;
			var templateText = "";
			FileUtilities.MyReadFileUnicode(Path.Combine(stylesAndTemplates, templateName + ".isty"), ref templateText);
			var styles = Regex.Split(templateText, @"\[Define");
			fileText += "\r\n\r\n# Begin section: styles from template " + templateName + "\r\n" +
				string.Concat(styles.Skip(1).Select(style => "[Define" + style)) +
				"\r\n# End section: styles from template " + templateName + "\r\n";
			foreach (var child in FileUtils.GetFilesInFolder(stylesAndTemplates, templateName + "_*"))
			{
				var outFile = Path.Combine(job.JobDirectory, newTemplateName + child.Name.Substring(templateName.Length));
				FileUtils.CopyFile(child.FullName, outFile, true);
				writtenFiles.Add(outFile);
			}
		}

		/// <summary>
		/// The job's current.txt becomes a section of the template; each section's file
		/// (intro_current.txt) a child template (Name_intro.istyp). False when the user stops after
		/// a file could not be read.
		/// </summary>
		private static bool SaveCurrentFilesToChildTemplates(List<FileInfo> currentFiles, List<string> writtenFiles, ref string fileText, string istyPath)
		{
			foreach (var file in currentFiles)
			{
				var text = "";
				if (!FileUtilities.MyReadFileUnicode(file.FullName, ref text) &&
					UI.TestableMessageBox("Problem encountered reading file: " + file.FullName + "\r\n\r\nDo you want to continue without it?",
						Localizer.Str("Problem encountered reading file: ") + file.FullName + "\r\n\r\n" + Localizer.Str("Do you want to continue without it?"),
						Localizer.Str("Warning!"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.No)
					return false;
				if (file.Name.Equals("current.txt", StringComparison.OrdinalIgnoreCase))
				{
					fileText += "\r\n\r\n# Begin section: current.txt \r\n" + text + "\r\n# End section: current.txt\r\n";
					continue;
				}
				var childPath = Path.ChangeExtension(istyPath, null) + "_" + Path.GetFileNameWithoutExtension(file.Name.Replace("_current", "")) + ".istyp";
				if (writtenFiles.Contains(childPath))
				{
					var existing = "";
					FileUtilities.MyReadFileUnicode(childPath, ref existing);
					File.WriteAllText(childPath, existing + "\r\n# Begin section: current.txt \r\n" + text + "\r\n# End section: current.txt\r\n", Encoding.Unicode);
				}
				else
				{
					File.WriteAllText(childPath, fileText + "\r\n" + text, Encoding.Unicode);
					writtenFiles.Add(childPath);
				}
			}
			return true;
		}

		/// <summary>The sample image, at most 800 by 800 with its proportions kept, as a JPEG beside the template (a failure is only reported).</summary>
		private static void SaveSampleImage(string imagePath, string jpgPath, List<string> writtenFiles)
		{
			try
			{
				using (var image = Image.FromFile(imagePath))
				{
					var scale = Math.Min(800.0 / image.Width, 800.0 / image.Height);
					using (var resized = new Bitmap((int)(image.Width * scale), (int)(image.Height * scale)))
					{
						using (var graphics = Graphics.FromImage(resized))
						{
							graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
							graphics.DrawImage(image, 0, 0, resized.Width, resized.Height);
						}
						resized.Save(jpgPath, ImageFormat.Jpeg);
					}
				}
				writtenFiles.Add(jpgPath);
			}
			catch (Exception e)
			{
				UI.TestableMessageBox(e.Message, e.Message, Localizer.Str("Create Template"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// The styles of a template or current style file by their "[DefineParaStyle:name]" header,
		/// each with its settings (current and original values).
		/// </summary>
		public static Dictionary<string, TemplateStyle> ParseTemplateStyles(string text)
		{
			var styles = new Dictionary<string, TemplateStyle>();
			TemplateStyle style = null;
			foreach (var line in text.Split(new[] { "\r\n", "\n" }, StringSplitOptions.None))
			{
				if (line.StartsWith("[", StringComparison.Ordinal) && line.Contains("]"))
				{
					var key = line.Substring(0, line.IndexOf(']') + 1);
					style = new TemplateStyle(line.Contains(NotInOriginalMark));
					styles[key] = style;
				}
				else if (style != null && line.StartsWith("\t", StringComparison.Ordinal))
				{
					var match = Regex.Match(line, "^\t([^:\t]+):\tcurrent=([^\t]*)\toriginal=(.*)$");
					if (match.Success)
						style.Features[match.Groups[1].Value] = new TemplateStyleFeature(match.Groups[1].Value, match.Groups[2].Value, match.Groups[3].Value);
				}
			}
			return styles;
		}

		/// <summary>The styles written back in the form ParseTemplateStyles reads.</summary>
		public static string FormatTemplateStyles(Dictionary<string, TemplateStyle> styles) =>
			string.Concat(styles.Select(style => "\r\n" + style.Key + (style.Value.NotInOriginal ? NotInOriginalMark : "") +
				string.Concat(style.Value.Features.Values.Select(f => "\r\n\t" + f.Name + ":\tcurrent=" + f.Current + "\toriginal=" + f.Original))));
	}
}
