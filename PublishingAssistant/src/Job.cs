using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Documents;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using SIL.Scripture;
using PublishingAssistant.Extensions;

namespace PublishingAssistant
{
	/// <summary>
	/// A typesetting job: a named folder (PathUtilities.GetJobDirectory) inside a project's PA7
	/// folder holding its JobSpecs.ini, JobSettings.xml, AdjustmentProps.ini, the tagged text of
	/// its books (Import) and the InDesign book (jobName.indb) with the books' documents.
	/// </summary>
	public class Job
	{
		private JobSpecs jobSpecs;
		private JobSettings jobSettings;
		private readonly string jobDirectory;

		public Job(string jobName, ScrText scrText, PABook jobBook = null) : this(jobName, null, scrText, jobBook)
		{
		}

		/// <summary>A job whose folder is not the usual one (jobs of older versions: the VB program's callers).</summary>
		public Job(string jobName, string jobDirectory, ScrText scrText, PABook jobBook)
		{
			this.jobDirectory = jobDirectory;
			JobName = jobName;
			ScrText = scrText;
			JobBook = jobBook;
			// The adjustment properties take their defaults until the job's file is written.
			AdjustmentProps = new AdjustmentProperties(PathUtilities.GetAdjustmentPropertiesPath(JobDirectory));
		}

		public string JobName { get; }
		public ScrText ScrText { get; }
		/// <summary>"Project \\ Job", as SharedJob.FriendlyName (the sharing forms show it).</summary>
		public string FriendlyName => ScrText?.Name + " \\ " + JobName;

		public PABook JobBook { get; set; } // the VB job specifications form sets it to the open document's book
		public AdjustmentProperties AdjustmentProps { get; set; }

		public string JobDirectory => jobDirectory ?? PathUtilities.GetJobDirectory(ScrText, JobName);
		public string JobPath => JobDirectory;
		public string JobSpecsPath => PathUtilities.GetJobSpecsPath(JobDirectory);
		public string ImportDirectory => PathUtilities.GetImportDirectory(JobDirectory);
		public string ImportPath => ImportDirectory;
		public string ImportDiglotDirectory => PathUtilities.GetImportDiglotDirectory(JobDirectory);
		public string ImportPathDiglot => ImportDiglotDirectory;
		/// <summary>The changes files (changes.txt, headerchanges.txt, ...) stand in the job folder.</summary>
		public string ChangesDirectory => JobDirectory;
		public string ChangesPath => ChangesDirectory;
		public string DebugDirectory => PathUtilities.GetDebugPath(JobDirectory);
		public string DebugPath => DebugDirectory;
		public HexId ProjectGuid => ScrText.Guid;

		/// <summary>The job's specifications (its JobSpecs.ini), read when first needed; callers that have just saved them set them.</summary>
		public JobSpecs JobSpecs
		{
			get => jobSpecs ?? (jobSpecs = new JobSpecs(JobName, ScrText, false, JobSpecsPath));
			set => jobSpecs = value;
		}

		/// <summary>The job's settings (JobSettings.xml), read when first needed.</summary>
		public JobSettings JobSettings => jobSettings ?? (jobSettings = JobSettings.Load(this));

		public string PADataVersion => JobSpecs.GetValue("ppPADataVersion");
		public string PAProgramVersion => JobSpecs.GetValue("ppPAProgramVersion");

		/// <summary>The program version that made the job (see MigrationJob).</summary>
		public JobCreatedTypes JobCreationPaVersion => new MigrationJob(JobDirectory).JobCreatedVersion;

		/// <summary>The custom page layout of a study Bible job.</summary>
		public SBPageDefinition SBPageDefinition => SBPageDefinition.InitializeFromFile(JobDirectory);

		/// <summary>Reads JobSpecs.ini again (after another program part wrote it).</summary>
		public void RefreshJobSpecs() => jobSpecs = null;

		/// <summary>Opens the job's InDesign book, making it when it does not exist yet; true when it was made.</summary>
		public bool InitJobBook()
		{
			var bookPath = Path.Combine(JobDirectory, JobName + ".indb");
			var isNew = !File.Exists(bookPath);
			var idBook = isNew
				? PAGlobal.IDApp.Books.Add(bookPath)
				: PAGlobal.IDApp.IDOpenBook(bookPath);
			JobBook = new PABook(idBook);
			return isNew;
		}

		/// <summary>
		/// Makes the tagged text of each book and an InDesign document from it, added to the job's
		/// book (or appended to the open document when appendToOpenDoc). With justCreateTaggedText
		/// (or PAGlobal.JustCreateTaggedTextFiles) only the tagged text files are written.
		/// </summary>
		public void AddDocsToJob(BookSet books, Form owner, bool createFromCurrentBook, bool appendToOpenDoc,
			bool justCreateTaggedText = false)
		{
			// An older version's job (the VB program's: its folder given) is read through the migration's conversion
			if (jobDirectory != null)
				JobSpecs = MigrationUtilities.ConvertedJobSpecs(this);
			var vrs = JobSpecs.GetSavedSpecs();
			// A spec left at its default is saved with an empty pp value and its value in effect as ss (JobSpecificationsForm);
			// the documents' preferences read it under the pp name (PADocPreferences, from the tagged text's ini file)
			foreach (var key in vrs.Keys.Where(k => k.StartsWith("pp", StringComparison.Ordinal) && vrs[k] == "").ToList())
				vrs[key] = JobSpecs.GetValue(key);
			vrs["ppJobFolder"] = JobDirectory;
			vrs["ppJobName"] = JobName;
			var options = new OperationOptions();
			// The stylesheets' problems (styles without defaults) are collected for all books and shown at the end
			PALog.Init();
			var customLayout = JobSpecs.JobType == JobTypes.CustomLayoutStandard || JobSpecs.JobType == JobTypes.CustomLayoutExtended;
			if (customLayout)
			{
				// The body text's columns and width, as the tagged text reads them: those of the body frame of the job's page layout
				var body = StudyBible.SBPageDefinition.InitializeFromFile(JobDirectory).FrameDefs["body"];
				(vrs["ppSBBodyColCount"], vrs["ppSBBodyFrameLeft"], vrs["ppSBBodyFrameRight"]) = (body.SbfCols.ToString(), body.SbfGeometricBounds[1], body.SbfGeometricBounds[3]);
			}
			foreach (var bookNum in books.SelectedBookNumbers)
			{
				CancelUtilities.CheckCancel();
				vrs["Books"] = Canon.BookNumberToId(bookNum);
				// The book's text: a study Bible's split into body and notes (SBUtilities.SplitBook), else the
				// book's USFM with the job's changes applied (as SplitBook reads it)
				if (customLayout)
					(vrs["ppScrBaseText"], vrs["ppSBNotes"]) = SBUtilities.SplitBook(bookNum, ScrText, this, vrs["ppTypesetFNotes"] != "No", vrs["ppTypesetXRefs"] != "No");
				else
					vrs["ppScrBaseText"] = ChangesTables.MapText(UsfmToken.NormalizeUsfm(ScrText, bookNum,
						ScrText.GetText(new VerseRef(bookNum, 1, 1) { Versification = ScrText.Settings.Versification }, false, true)), "Changes", this, "Text");
				// The book's names (the project's BookNames.xml) and running header (\h), which the document's preferences, headers and
				// table of contents entry (toc1, toc2, toc3: long, short, abbreviation) read
				vrs["ppDefaultHeader"] = System.Text.RegularExpressions.Regex.Match(vrs["ppScrBaseText"], @"\\h ([^\r\n\\]+)").Groups[1].Value.Trim();
				var bookNames = BookNames.Get(ScrText).GetBookNames().FirstOrDefault(names => names.BookCode == vrs["Books"]);
				var bookNameInfo = bookNames != null ? new DocBookNameInfo(bookNames) : new DocBookNameInfo(vrs["Books"]);
				bookNameInfo.DefaultHeader = vrs["ppDefaultHeader"];
				vrs["ppBookNameInfos"] = bookNameInfo.PackForBookMetaData();
				(vrs["toc1"], vrs["toc2"], vrs["toc3"]) = (bookNameInfo.LongName, bookNameInfo.ShortName, bookNameInfo.Abbreviation);
				var taggedText = new CreateInDesignTaggedText(ScrText, ScrText.ScrStylesheet(bookNum), vrs);
				var (createdBooks, textVariables) = taggedText.GenerateDocumentImportFiles();
				if (justCreateTaggedText || PAGlobal.JustCreateTaggedTextFiles || string.IsNullOrEmpty(createdBooks))
					continue;

				if (JobBook == null)
					InitJobBook();
				foreach (var created in createdBooks.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries))
				{
					var docName = created.Substring(created.LastIndexOfAny(new[] { '\\', '/' }) + 1);
					if (appendToOpenDoc && ActiveCacheUtilities.ActiveDocument != null)
					{
						ActiveCacheUtilities.ActiveDocument.Append(docName, options);
						continue;
					}
					var doc = PADocument.CreatePADocument(this, new BreakingChanges(vrs));
					doc.DoCreate(docName, JobBook, textVariables, options);
				}
			}
			JobBook?.Save();
			var problems = PALog.Result();
			if (!problems.Item1)
				UI.TestableMessageBox(problems.Item2, problems.Item3, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		/// <summary>
		/// Writes the USFM of the tagged text exported from the documents (allPreferences: the
		/// exported documents' preferences by document) into the books of the given project.
		/// </summary>
		public bool CreateUSFMFromTaggedText(Dictionary<string, Dictionary<string, string>> allPreferences, ScrText scrText)
		{
			var preferences = allPreferences.ToDictionary(p => p.Key, p =>
			{
				var values = new System.Collections.Specialized.NameValueCollection();
				foreach (var value in p.Value)
					values[value.Key] = value.Value;
				// The tagged text is in this job's folder (a job of its own folder, as since PA 3).
				values["ppJobFolder"] = JobDirectory;
				values["ppPA3Job"] = "True";
				return values;
			});
			new CreateUSFMFromInDesign().CreateUSFM(preferences, scrText);
			return true;
		}

		public override string ToString() => JobName;
	
		/// <summary>
		/// The text of the stylesheet the job specifications name: "Current" is the job's
		/// Current.txt, a name ending .isty (or .tb: tb_x.isty) that file in the styles and
		/// templates folder; "None", "" or a missing file give "" (the VB job specifications form
		/// reads it to load a template's specifications).
		/// </summary>
		public string ReadCurrentStylesheet(string templateName)
		{
			templateName = templateName ?? "";
			string path = null;
			if (templateName == "Current")
				path = System.IO.Path.Combine(JobDirectory, "current.txt");
			else if (templateName.EndsWith(".tb", StringComparison.OrdinalIgnoreCase))
				path = System.IO.Path.Combine(PathUtilities.StylesAndTemplatesDirectory, "tb_" + templateName.Substring(0, templateName.Length - 3) + ".isty");
			else if (templateName.EndsWith(".isty", StringComparison.OrdinalIgnoreCase))
				path = System.IO.Path.Combine(PathUtilities.StylesAndTemplatesDirectory, templateName);
			return path != null && System.IO.File.Exists(path) ? System.IO.File.ReadAllText(path) : "";
		}
}
}
