using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Base.CommonForms;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Documents;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// The job specifications form: its construction, start, project and job selection, and the
	/// jobs it runs (new job, books, creating and appending documents).
	/// </summary>
	public partial class JobSpecificationsForm : Form
	{
		#region Fields
		/// <summary>The job whose specifications the form shows; null while none is selected.</summary>
		public Job Job { get; private set; }

		/// <summary>The job the form was opened for (the open document's job), selected first.</summary>
		private readonly Job startingJob;
		/// <summary>All the controls whose names start with "pp", by name.</summary>
		private Dictionary<string, Control> ppControls = new Dictionary<string, Control>();
		/// <summary>The books whose documents the Create and Append buttons make.</summary>
		private BookSet selectedBooks = new BookSet();
		private BreakingChanges breakingChanges = new BreakingChanges();
		/// <summary>Set while the form fills its controls in code, so their handlers do not treat it as user edits.</summary>
		private bool programmaticChanges;
		/// <summary>The name of a job whose specifications are shown but not changed; "" for none.</summary>
		private string readOnlyJob = "";
		/// <summary>The controls that a template marked with "*" and that stay disabled.</summary>
		private readonly HashSet<string> disabledControlNames = new HashSet<string>();
		private HashSet<string> unrecognizedFonts = new HashSet<string>();
		private string lastSelectedStylesheetName = "";
		/// <summary>The saved stylesheet choice as last loaded or saved, to tell whether it changed.</summary>
		private string ppUseSavedStylesheetTag = "None";
		/// <summary>The optimize fit values from before the first adjustment, for Reset.</summary>
		private readonly Dictionary<MeasurementTextBox, string> cachedAdjustmentValues = new Dictionary<MeasurementTextBox, string>();
		/// <summary>The states of the check boxes and number boxes as the designer made them: their defaults.</summary>
		private readonly Dictionary<string, string> designerDefaults = new Dictionary<string, string>();
		/// <summary>The fonts known without InDesign; the form's own font catalog when InDesign has none.</summary>
		private readonly SortedDictionary<string, FontFamilyItem> noIDFontCatalog = new SortedDictionary<string, FontFamilyItem>();
		private string currentFontCatalogKey = "";
		private bool needPAE525Report = true;
		#endregion

		#region Construction
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// A form with no job selected at first (the last project and job used are selected when
		/// it opens).
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public JobSpecificationsForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource("PA7");

			PAGE_FIT_CONTROLS = new Control[] { ppPageHeight, ppMarginTop, ppMarginBottom, ppSpacingInterlineHeader,
				ppFontRunningHeaderSize, ppFontSize, ppDescenderPadding, ppRunningHeaderSpaceBelow, ppHasFooter, ppSpacingInterline };
			ppControls = GatherAllPPControls();
			foreach (var control in ppControls.Values.Where(c => c is CheckBox || c is CheckedGroupBox || c is NumericUpDown))
				designerDefaults[control.Name] = ControlValue(control);
			// New jobs get every breaking change; a job's own values replace these when it loads.
			breakingChanges.SetValues();
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// A form that opens on the given job (null: as the form without a job).
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public JobSpecificationsForm(Job job) : this()
		{
			startingJob = job;
		}
		#endregion

		#region Form events
		/// ------------------------------------------------------------------------------------
		private void JobSpecificationsForm_Load(object sender, EventArgs e)
		{
			if (!DebugUtilities.CatchClickExceptions(LoadForm))
				Close();
		}

		/// <summary>
		/// Fills the lists, sets up the measurement and font boxes and selects the starting project,
		/// InDesign version and job.
		/// </summary>
		private void LoadForm()
		{
			programmaticChanges = true;
			try
			{
				PopulateSpecificationComboBoxes();
				ConfigureFontStyleComboBoxes();
				ConfigureMeasurementBoxes();
				foreach (var textBox in ppControls.Values.OfType<FontAwareTextBox>())
					textBox.SetFontDropDown(FontFamilyComboBoxFor(textBox.Name));
				SetSpecificationDefaults();
				SetTags();
				ConfigureToolTips();
				SetTabOrder();
				// The extended layout's tab shows only for its job type (ChangeJobType), once the
				// controls on it have been set up.
				tabControlJobSpecifications.TabPages.Remove(tabPageCustomLayout);

				var lastProjectGuid = HexId.FromStr(PAGlobal.AppSettings.GetSetting("Current", "LastParatextProjectGuid", ""));
				var project = startingJob?.ScrText ?? (lastProjectGuid == null ? null : ScrTextCollection.FindById(lastProjectGuid));
				FormUtilities.FillPAProjectCombo(ppPtwProject, project);
				FormUtilities.FillPAProjectCombo(ppDiglotSecondaryProject);
				FormUtilities.SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("Current", "LastIDVersion", ""), ppIDVersion);
				FormUtilities.SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("Current", "LastIDVersionRegion", ""), ppIDVersionRegion);
			}
			finally
			{
				programmaticChanges = false;
			}

			ChangeProject();
			if (scrText != null)
			{
				string jobName = startingJob?.JobName ?? PAGlobal.AppSettings.GetSetting("Current", "LastTypesettingJob", "");
				if (FormUtilities.SetComboBoxIndex(jobName, ppJobName))
					ChangeJob();
			}
			SetJobSpecificationsState(JobSpecificationsState.Normal);
			EnableDisableControls();
		}

		/// ------------------------------------------------------------------------------------
		private void JobSpecificationsForm_Shown(object sender, EventArgs e)
		{
			ready = true;
			FormUtilities.FrontForm(this);
		}

		/// ------------------------------------------------------------------------------------
		private void JobSpecificationsForm_FormClosed(object sender, FormClosedEventArgs e)
		{
			// The page layout form belongs to this form's job.
			if (customLayoutForm != null && !customLayoutForm.IsDisposed)
				customLayoutForm.Dispose();
			customLayoutForm = null;
			if (scrText != null)
				PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", Job?.JobName ?? "");
		}

		/// ------------------------------------------------------------------------------------
		private void tabControlJobSpecifications_DrawItem(object sender, DrawItemEventArgs e)
		{
			FormUtilities.DrawVerticalTabControl((TabControl)sender, e);
		}
		#endregion

		#region Running the form's commands
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Runs a command of the form, reporting what it throws to the user. A command started
		/// while another one runs (by the first one setting a control) is not run. With refreshUI,
		/// the controls are enabled or disabled afterwards to fit what the command changed.
		/// </summary>
		/// <returns>false when the command did not run through</returns>
		/// ------------------------------------------------------------------------------------
		private bool ClickExecute(Action action, bool refreshUI = false)
		{
			bool result = DebugUtilities.CatchClickExceptions(action);
			if (refreshUI && !IsDisposed)
				DebugUtilities.CatchEventExceptions(() => EnableDisableControls());
			return result;
		}
		#endregion

		#region Project and job selection
		/// ------------------------------------------------------------------------------------
		private void ppPtwProject_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (resettingIndex || programmaticChanges)
				return;
			ClickExecute(ChangeProject, true);
		}

		/// <summary>
		/// Takes the project selected in the project list: its jobs and books.
		/// </summary>
		private void ChangeProject()
		{
			var newProject = ppPtwProject.SelectedItem as ScrText;
			// The old job's changes are saved first; Cancel goes back to the old project.
			if (newProject != scrText && Job != null && !SaveChanges())
			{
				resettingIndex = true;
				ppPtwProject.SelectedItem = scrText;
				resettingIndex = false;
				return;
			}

			scrText = newProject;
			ppPtwProject.Tag = scrText;
			Job = null;
			ppJobName.Tag = "";
			if (scrText == null)
			{
				ppJobName.Items.Clear();
				selectedBooks = new BookSet();
			}
			else
			{
				ActiveCacheUtilities.RecordActiveNames(scrText.Directory, null, null);
				PopulateJobComboBoxForScrText(scrText, ppJobName);
				// All the books of the project start out selected.
				selectedBooks = new BookSet(scrText.Settings.BooksPresentSet);
				PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProject", scrText.Settings.AnnotatedName);
				PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProjectGuid", scrText.Guid.Id);
			}
			buttonBooks.Text = BookSetX.Summary(selectedBooks, scrText);
			EnableDisableControls();
		}

		/// ------------------------------------------------------------------------------------
		private void ppJobName_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (resettingIndex || programmaticChanges)
				return;
			ClickExecute(ChangeJob, true);
		}

		/// <summary>
		/// Loads the job selected in the job list (saving the old one's changes first).
		/// </summary>
		private void ChangeJob()
		{
			if (scrText == null)
				return;
			InnerChangeJob(Job?.JobName ?? "", ppJobName.Text, false);
			buttonBooks.Text = BookSetX.Summary(selectedBooks, scrText);
			EnableDisableCreateAppendButtons();
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Fills a job list with the jobs of the project: the folders of its jobs folder that hold
		/// job specifications, by name.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public static void PopulateJobComboBoxForScrText(ScrText project, ComboBox jobCombo)
		{
			jobCombo.BeginUpdate();
			jobCombo.Items.Clear();
			if (project != null && Directory.Exists(PathUtilities.GetJobsDirectory(project)))
			{
				foreach (var jobDirectory in Directory.GetDirectories(PathUtilities.GetJobsDirectory(project))
					.Where(d => File.Exists(PathUtilities.GetJobSpecsPath(d)))
					.OrderBy(d => Path.GetFileName(d), StringComparer.OrdinalIgnoreCase))
				{
					jobCombo.Items.Add(Path.GetFileName(jobDirectory));
				}
			}
			jobCombo.EndUpdate();
		}

		/// ------------------------------------------------------------------------------------
		private void ppDiglotSecondaryProject_SelectedIndexChanged(object sender, EventArgs e)
		{
			DebugUtilities.CatchEventExceptions(() =>
			{
				string oldJob = ppDiglotSecondaryProjectJob.Text;
				PopulateJobComboBoxForScrText(ppDiglotSecondaryProject.SelectedItem as ScrText, ppDiglotSecondaryProjectJob);
				FormUtilities.SetComboBoxIndex(oldJob, ppDiglotSecondaryProjectJob);
				if (!programmaticChanges)
					EnableDisableControls();
			});
		}

		/// ------------------------------------------------------------------------------------
		private void ppIDVersion_SelectedIndexChanged(object sender, EventArgs e)
		{
			ChangeIDVersion();
		}

		/// ------------------------------------------------------------------------------------
		private void ppIDVersionRegion_SelectedIndexChanged(object sender, EventArgs e)
		{
			ChangeIDVersion();
		}

		/// <summary>
		/// The job types, composers and fonts depend on the InDesign version and region.
		/// </summary>
		private void ChangeIDVersion()
		{
			DebugUtilities.CatchEventExceptions(() =>
			{
				PopulateJobTypeCombo();
				PopulateComposers();
				if (UpdateFontCatalog(""))
					PopulateFontCombos();
				if (programmaticChanges)
					return;
				PAGlobal.AppSettings.SaveSetting("Current", "LastIDVersion", ppIDVersion.Text);
				PAGlobal.AppSettings.SaveSetting("Current", "LastIDVersionRegion", ppIDVersionRegion.Text);
				EnableDisableControls();
			});
		}
		#endregion

		#region New job
		/// ------------------------------------------------------------------------------------
		private void ButtonCreate_New_Job_Click(object sender, EventArgs e)
		{
			ClickExecute(CreateNewJob, true);
		}

		/// <summary>
		/// Asks for the name of a new job of the selected project and makes it: its folder, its
		/// InDesign book and its specifications (the current job's or the defaults).
		/// </summary>
		private void CreateNewJob()
		{
			if (scrText == null)
				throw new InvalidPADataException("You must select a project before you can create a new job.",
					Localizer.Str("You must select a project before you can create a new job."));
			if (string.IsNullOrEmpty(ppIDVersion.Text))
				throw new InvalidPADataException("You must select an InDesign version before you can create a new job.",
					Localizer.Str("You must select an InDesign version before you can create a new job."));
			if (string.IsNullOrEmpty(ppIDVersionRegion.Text))
				throw new InvalidPADataException("You must select an InDesign region before you can create a new job.",
					Localizer.Str("You must select an InDesign region before you can create a new job."));

			string jobName;
			if (UI.TestMode)
			{
				jobName = UI.InputBoxResponse;
			}
			else
			{
				using (var form = new InputBoxForm())
				{
					form.Text = Localizer.Str("New Job");
					form.PromptText = Localizer.Str("Name of the new job:");
					form.ScrText = scrText;
					if (form.PAShowDialog() != DialogResult.OK)
						return;
					jobName = form.FieldText.Trim();
				}
			}
			PathUtilities.CheckJobNameValidity(jobName);
			if (ppJobName.Items.Cast<string>().Any(j => j.Equals(jobName, StringComparison.OrdinalIgnoreCase)))
			{
				UI.TestableMessageBox("A job with this name already exists.", Localizer.Str("A job with this name already exists."),
					Localizer.Str("New Job"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return;
			}
			// The open job's changes are saved before anything is made.
			if (!SaveChanges())
				return;
			newJobResetSpecs = Job == null || UI.TestableMessageBox("Do you want the new job to use the existing settings?",
				Localizer.Str("Do you want the new job to use the existing settings?"), Localizer.Str("New Job"),
				MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes;

			var oldJob = Job;
			string jobDirectory = PathUtilities.GetJobDirectory(scrText, jobName);
			Directory.CreateDirectory(PathUtilities.GetDebugPath(jobDirectory));
			Directory.CreateDirectory(PathUtilities.GetImportDirectory(jobDirectory));
			// The current job's stylesheet comes along when its settings do.
			if (!newJobResetSpecs && ppUseSavedStylesheet == "Current" && File.Exists(Path.Combine(oldJob.JobDirectory, "current.txt")))
				File.Copy(Path.Combine(oldJob.JobDirectory, "current.txt"), Path.Combine(jobDirectory, "current.txt"), true);

			creatingNewJob = true;
			try
			{
				breakingChanges.SetValues();
				if (newJobResetSpecs)
				{
					programmaticChanges = true;
					try
					{
						SetSpecificationDefaults();
					}
					finally
					{
						programmaticChanges = false;
					}
				}

				ppJobName.Items.Add(jobName);
				resettingIndex = true;
				ppJobName.SelectedItem = jobName;
				resettingIndex = false;
				// The old job was saved above, so it is not saved again as the new one loads.
				Job = null;
				InnerChangeJob("", jobName, false);
				SetTags();
				// The job's InDesign book (copying and migrating a job take it along).
				if (EnsureIDIsRunning())
				{
					Job.InitJobBook();
					Job.JobBook?.Save();
				}
				creatingNewJob = false;
				SaveChanges(null, null, true);
				readOnlyJob = "";
			}
			finally
			{
				creatingNewJob = false;
				newJobResetSpecs = false;
			}
			Trace.TraceInformation("~~~ New job: {0}", jobName);
		}
		#endregion

		#region Books and documents
		/// ------------------------------------------------------------------------------------
		private void ButtonBooks_Click(object sender, EventArgs e)
		{
			ClickExecute(SelectBooks, true);
		}

		/// <summary>
		/// Lets the user choose the books whose documents are made.
		/// </summary>
		private void SelectBooks()
		{
			if (scrText == null)
				throw new InvalidPADataException("You must select a project before you can select books.",
					Localizer.Str("You must select a project before you can select books."));
			if (UI.TestMode)
			{
				selectedBooks = new BookSet(new[] { UI.InputBoxResponse });
			}
			else
			{
				using (var form = new BookChooserForm(Localizer.Str("Books To Typeset"), scrText.Settings.BooksPresentSet, selectedBooks, scrText))
				{
					if (form.PAShowDialog() != DialogResult.OK)
						return;
					selectedBooks = (BookSet)form.SelectedPassages;
				}
			}
			buttonBooks.Text = BookSetX.Summary(selectedBooks, scrText);
			EnableDisableCreateAppendButtons();
		}

		/// ------------------------------------------------------------------------------------
		private void ButtonCreateIDDocs_Click(object sender, EventArgs e)
		{
			ClickExecute(CreateDocs, true);
		}

		/// ------------------------------------------------------------------------------------
		private void ButtonAppendToOpenDocument_Click(object sender, EventArgs e)
		{
			ClickExecute(AppendDocs, true);
		}

		/// <summary>
		/// Saves the specifications and makes the InDesign documents of the selected books in the
		/// job's book. Shift skips the confirmation.
		/// </summary>
		private void CreateDocs()
		{
			bool skipConfirmation = (Control.ModifierKeys & Keys.Shift) != 0;
			DebugUtilities.LogKeys("CreateDocs", skipConfirmation);
			var userChoices = PrepareToMakeDocuments();
			if (userChoices == null)
				return;

			if (!skipConfirmation && !UI.TestMode)
			{
				var docsToOverwrite = selectedBooks.SelectedBookNumbers
					.Select(b => PAUtilities.BookFileNameDigits(b) + Canon.BookNumberToId(b))
					.Where(b => Directory.EnumerateFiles(Job.JobDirectory, b + "*.indd").Any()).ToList();
				using (var form = new ConfirmationForm(Job, selectedBooks, docsToOverwrite, new List<string>(),
					Localizer.Str("Create Documents"), new List<string>(), new OperationOptions()))
				{
					if (form.PAShowDialog() != DialogResult.OK)
						return;
				}
			}

			TrackUsage(userChoices, "Create");
			Trace.TraceInformation("~~~ {0}", "Create " + selectedBooks.AllIds());
			ActiveCacheUtilities.RecordActiveNames(scrText.Directory, Job.JobName,
				PAUtilities.BookFileNameDigits(selectedBooks.FirstSelectedBookNum) + Canon.BookNumberToId(selectedBooks.FirstSelectedBookNum));
			Job.AddDocsToJob(selectedBooks, this, false, false);
		}

		/// <summary>
		/// Saves the specifications and appends the selected book to the open InDesign document.
		/// </summary>
		private void AppendDocs()
		{
			var userChoices = PrepareToMakeDocuments();
			if (userChoices == null)
				return;
			if (PAGlobal.IDApp.Documents.Count == 0)
				throw new InvalidPADataException("You must have a document open before using this command",
					Localizer.Str("You must have a document open before using this command"));
			if (!ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument appendedDoc, out PABook appendedBook))
				return;
			// Appending a book onto itself would erase the document rather than add to it.
			if (selectedBooks.SelectedBookIds.Contains(appendedDoc.Preferences.BookId))
				throw new InvalidPADataException("You are not allowed to append a book onto itself.",
					Localizer.Str("You are not allowed to append a book onto itself."));
			Job.JobBook = appendedBook;

			TrackUsage(userChoices, "Append");
			Trace.TraceInformation("~~~ {0}", "Append " + selectedBooks.AllIds());
			ActiveCacheUtilities.RecordActiveNames(scrText.Directory, Job.JobName,
				PAUtilities.BookFileNameDigits(selectedBooks.FirstSelectedBookNum) + Canon.BookNumberToId(selectedBooks.FirstSelectedBookNum));
			Job.AddDocsToJob(selectedBooks, this, false, true);
		}

		/// <summary>
		/// Checks the specifications and saves them before documents are made.
		/// </summary>
		/// <returns>the user's choices, or null when they do not pass</returns>
		private Dictionary<string, string> PrepareToMakeDocuments()
		{
			if (scrText == null || Job == null)
				throw new InvalidPADataException("You must select a project and a job before you can create documents.",
					Localizer.Str("You must select a project and a job before you can create documents."));
			if (selectedBooks.Count == 0)
				throw new InvalidPADataException("You must select the books to typeset.", Localizer.Str("You must select the books to typeset."));
			if (!ValidateTopFields() || !EnsureIDIsRunning())
				return null;
			var userChoices = GatherUserChoices(true);
			if (!ValidateUISpecs(false, true))
				return null;
			AdjustDefaultHeadingValues(userChoices);
			Job.JobSpecs = SaveSpecs(userChoices);
			return userChoices;
		}

		/// <summary>
		/// Records the use of the program for each book of the job.
		/// </summary>
		private void TrackUsage(Dictionary<string, string> userChoices, string action)
		{
			var secondary = userChoices["ppDiglot"] == "Yes" ? ppDiglotSecondaryProject.SelectedItem as ScrText : null;
			string jobType = secondary != null ? "Diglot" : IsStudyBible() ? "Custom" : "Basic";
			foreach (var bookId in selectedBooks.SelectedBookIds)
				UsageUtilities.TrackProjectUsage(jobType, scrText, secondary, action, bookId);
		}

		/// <summary>
		/// Makes the template of the current specifications (the template form asks for its name).
		/// </summary>
		private void CreateTemplate()
		{
			if (scrText == null || Job == null)
				throw new InvalidPADataException("You must select a project and a job before you can create a template.",
					Localizer.Str("You must select a project and a job before you can create a template."));
			Job.JobSpecs = SaveSpecs(GatherUserChoices(false));
			var stylesheet = ppUseSavedStylesheet == "None" || ppUseSavedStylesheet == "Current" ? "" : ppUseSavedStylesheet;
			Template.CreateTemplate(Job, stylesheet);
			PopulateStylesheets(true);
		}

		/// <summary>
		/// Brings the specifications of the secondary job of a diglot up to date, the way this form
		/// saves them (the form is not shown).
		/// </summary>
		private void PrepareSecondaryJobSpecifications(ScrText secondaryProject, Job secondaryJob)
		{
			programmaticChanges = true;
			try
			{
				PopulateSpecificationComboBoxes();
				ConfigureFontStyleComboBoxes();
				ConfigureMeasurementBoxes();
				FormUtilities.FillPAProjectCombo(ppPtwProject, secondaryProject);
				FormUtilities.FillPAProjectCombo(ppDiglotSecondaryProject);
				scrText = secondaryProject;
				Job = secondaryJob;
				SetSpecificationDefaults();
				LoadControlsFromSavedData(secondaryJob);
				ChangeJobType();
			}
			finally
			{
				programmaticChanges = false;
			}
			secondaryJob.JobSpecs = SaveSpecs(GatherUserChoices(false));
		}

		/// <summary>
		/// Print on demand: checks the page size against the printer's sizes and shows the print on
		/// demand settings when it does not fit (or when asked to).
		/// </summary>
		/// <returns>true when the job already fits without the dialog</returns>
		private bool SetupPODJob(bool mustShowDialog)
		{
			var calculator = new PODCalculator(customPODWidth ?? "", customPODHeight ?? "");
			bool sizeOkay = calculator.PageSizeOkay((int)Math.Round(ppPageWidth.GetStandardizedValue(MeasuringUnits.MuMillimeters)),
				(int)Math.Round(ppPageHeight.GetStandardizedValue(MeasuringUnits.MuMillimeters)));
			if (sizeOkay && !mustShowDialog)
				return true;
			using (var form = new NewPODSettingsForm(calculator))
			{
				if (form.PAShowDialog() != DialogResult.Cancel)
				{
					customPODWidth = calculator.CustomWidth + " mm";
					customPODHeight = calculator.CustomHeight + " mm";
				}
			}
			return false;
		}
		#endregion

		#region The page values the custom page layout form shares
		public string PageWidth { get => ppPageWidth.Text; set => ppPageWidth.SetValue(value); }
		public string PageHeight { get => ppPageHeight.Text; set => ppPageHeight.SetValue(value); }
		public string MarginTop { get => ppMarginTop.Text; set => ppMarginTop.SetValue(value); }
		public string MarginBottom { get => ppMarginBottom.Text; set => ppMarginBottom.SetValue(value); }
		public string MarginInside { get => ppMarginInside.Text; set => ppMarginInside.SetValue(value); }
		public string MarginOutside { get => ppMarginOutside.Text; set => ppMarginOutside.SetValue(value); }
		/// <summary>The height of the running header's frame in mm.</summary>
		public double HeaderFrameMMs => ppSpacingInterlineHeader.GetStandardizedValue(MeasuringUnits.MuMillimeters);
		/// <summary>The space between the running header and the body in mm.</summary>
		public double HeaderSpaceBelowMMs => ppRunningHeaderSpaceBelow.GetStandardizedValue(MeasuringUnits.MuMillimeters);
		public bool HasFooter => ppHasFooter.Checked;
		#endregion
	}
}
