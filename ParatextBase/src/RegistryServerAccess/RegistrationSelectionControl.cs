using System;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using Paratext.Data.RegistryServerAccess;
using Paratext.Data.Users;
using Paratext.Data.Languages;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.Themes;
using Paratext.Base.Themes;
using Paratext.Base.Themes.HtmlUI;

namespace Paratext.Base.RegistryServerAccess
{
	/// <summary>
	/// UI for selecting a registration.  Also listens to parent form's Activated event.
	/// </summary>
	[System.ComponentModel.DefaultEvent("SelectedItemChanged")]
	public class RegistrationSelectionControl : UserControl
	{
		private Paratext7ProjectInfo projInfo;
		private ScrText scrText;
		private ScrText baseScrText;
		private bool initialized;
		private bool setupCalled;
		private bool controlLoaded;
		private bool ignoreNextParentActivation;
		private ProjectSettingsOverrides projectSettingsOverrides;
		private bool offlineRegistrationAllowed;
		private bool allowDerivedProjectRegistration;
		private bool errorMessageDisplayed;
		private System.ComponentModel.IContainer components;
		private TableLayoutPanel tableLayoutPanel1;
		private ThemeExtender theme;
		private HtmlFormattedLabel lblMessage;

		private string defaultBackColorName = "background_light_gray";
		[System.ComponentModel.DefaultValue ("background_light_gray")]
		public string BackColorName
		{
			get
			{
				return defaultBackColorName;
			}
			set
			{
				defaultBackColorName = value;
				this.BackColor = ThemeEx.GetColor(Theme.Current, value);
				this.Invalidate();
			}
		}

		/// <summary>
		/// Constructor.  If you use this one, you need to call Initialize separately.
		/// </summary>
		public RegistrationSelectionControl()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
			this.BackColor = ThemeEx.GetColor(Theme.Current, defaultBackColorName);
		}

		/// <summary>
		/// The project registration to which the control has been changed.  If the user
		/// selects a new project registration, this property will change about the
		/// same time as the SelectedItemChanged event is raised.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		[System.ComponentModel.DesignerSerializationVisibility (System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public ProjectMetadata ProjectRegistration { get; private set; }

		/// <summary>
		/// If true, allows a One-Time Exception no connection migration.  Don't allow
		/// this option in a normal run; it should only be enabled if a migration fails
		/// because the project doesn't contain a 'registered.xml' file in its 'local' folder.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		[System.ComponentModel.DesignerSerializationVisibility (System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public bool OfflineRegistrationAllowed
		{
			get
			{
				return this.offlineRegistrationAllowed;
			}

			set
			{
				if (value && projInfo != null &&
					!projInfo.TranslationInfo.Type.NeedOwnProjectLicense())
				{
					// There is no checkbox, so we need to check it to proceed
					OfflineRegistrationConfirmed = value;
				}

				offlineRegistrationAllowed = value;
			}
		}

		/// <summary>
		/// Returns true if the user has clicked the 'I do not have access to the Internet,
		/// but want to migrate the project now.' link.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		[System.ComponentModel.DesignerSerializationVisibility (System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public bool OfflineRegistrationConfirmed { get; private set; }

		/// <summary>
		/// If true, the 'Manage registration...' link is not shown.
		/// </summary>
		public bool HideManageRegistrationLink { get; set; }


		private string ProjectFullName
		{
			get
			{
				if (projectSettingsOverrides != null)
					return projectSettingsOverrides.ProjectFullName;

				if (scrText == null)
					return "";

				return scrText.Settings.FullName;
			}
		}

		private LanguageId ProjectLanguageId
		{
			get
			{
				if (projectSettingsOverrides != null)
					return projectSettingsOverrides.ProjectLanguageId;

				return scrText?.Settings.LanguageID;
			}
		}

		private Enum<ProjectType> ProjectTypeValue
		{
			get
			{
				if (projectSettingsOverrides != null)
					return projectSettingsOverrides.ProjectTypeValue;

				if (scrText == null)
					return projInfo?.TranslationInfo.Type ?? ProjectType.Standard;

				return scrText.Settings.TranslationInfo.Type;
			}
		}

		private HexId BaseProjectGuidValue
		{
			get
			{
				if (projectSettingsOverrides != null)
					return projectSettingsOverrides.BaseProjectGuid;

				return scrText?.Settings.TranslationInfo.BaseProjectGuid ?? projInfo?.TranslationInfo.BaseProjectGuid;
			}
		}

		/// <summary>
		/// Fires when the loading state of the control changes.  This gives the parent
		/// form an opportunity to show feeback that the control didn't yet load the project
		/// registration because Initialize has not been called, or that there is a delay
		/// because Paratext is waiting for load information from the server.
		/// </summary>
		public event LoadingStateChangedDelegate LoadingStateChanged;
		public delegate void LoadingStateChangedDelegate(RegistrationLoadingState changedToLoading);

		/// <summary>
		/// Fires when loading the registration was cancelled or failed.
		/// </summary>
		public event EventHandler HandleCancel;

		/// <summary>
		/// Fires when the project has a valid registration associated with it.  You usually
		/// should check the Visibility property to verify that this is the registration
		/// you want to handle before taking any action.
		/// </summary>
		public event EventHandler ProjectRegistered;

		/// <summary>
		/// Fires when the user clicks 'Register online...'
		/// </summary>
		public event EventHandler ProjectRegistrationStarted;

		/// <summary>
		/// Initialize the controls for a project-info of our project.
		/// </summary>
		/// <param name="newProjInfo">project info : project folder</param>
		public void Initialize(Paratext7ProjectInfo newProjInfo)
		{
			ScrText newBaseScrText = null;

			if (newProjInfo.TranslationInfo.Type.SharesProjectLicenseWithParent())
			{
				newBaseScrText = newProjInfo.TranslationInfo.BaseScrText;
			}

			InitializeInternal(newProjInfo, null, newBaseScrText);
		}

		/// <summary>
		/// Initialize the control(s) for an existing project.
		/// </summary>
		/// <param name="newScrText">The ScrText object for the existing project</param>
		/// <param name="newBaseScrText">The ScrText object for the base project, if project is a derivative</param>
		/// <param name="newProjectSettingsOverrides">The overridden settings that are typically retrieved from
		/// a dialog used to edit the StyleSheet. Items represented in this set *override* values in newScrText</param>
		/// <param name="allowDerivedProjectRegistration">Whether the registration interface should allow a derived project
		/// to configure its registration, rather than the default behavior of the derived project reporting the
		/// registration of its base project</param>
		public void Initialize(ScrText newScrText, ScrText newBaseScrText, ProjectSettingsOverrides newProjectSettingsOverrides, bool allowDerivedProjectRegistration)
		{
			projectSettingsOverrides = newProjectSettingsOverrides;
			this.allowDerivedProjectRegistration = allowDerivedProjectRegistration;

			InitializeInternal(null, newScrText, newBaseScrText);
		}

		/// <summary>
		/// Initialize the controls for an existing project.
		/// </summary>
		/// <param name="newProjInfo">projectInfo of online project</param>
		/// <param name="newScrText"></param>
		/// <param name="newBaseScrText"></param>
		private void InitializeInternal(Paratext7ProjectInfo newProjInfo, ScrText newScrText, ScrText newBaseScrText)
		{
			projInfo = newProjInfo;
			scrText = newScrText;
			baseScrText = newBaseScrText;
			initialized = false;

			// Setup was successfully run
			setupCalled = true;

			// If the control has already been loaded, update the dropdown
			if (controlLoaded)
				UpdateProjectDropdownAsync(true);
		}

		public void IgnoreNextParentActivation ()
		{
			ignoreNextParentActivation = true;
		}

		private void RegistrationSelectionControl_Load(object sender, EventArgs e)
		{
			// Detect whether they activate the parent form; in that case, re-check
			// the registration code because they just entered one.
			var parentForm = FindForm();
			if (parentForm == null)
				return;

			parentForm.Activated += parentForm_Activated;
			controlLoaded = true;

			// If the data was set up before the control was loaded, update the dropdown
			if (setupCalled)
				UpdateProjectDropdownAsync(true);
		}

		/// <summary>
		/// User added registration info to the parent form, so recheck registration
		/// status and reload the license if allowed.
		/// </summary>
		private void parentForm_Activated(object sender, EventArgs e)
		{
			if (!ignoreNextParentActivation && initialized)
				UpdateProjectDropdownAsync(false);

			ignoreNextParentActivation = false;
		}

		const string offlineMigrationCheckBox = "offlineMigration";
		private void lblMessage_LinkClicked(string target)
		{
			if (target == "register:new")
			{
				if (projInfo != null)
				{
					RegistryServer.AddNewProject(
						projInfo.ShortName, projInfo.FullName, projInfo.Guid,
						projInfo.Language, projInfo.TranslationInfo.Type, projInfo.TranslationInfo.BaseProjectGuid,
						RegistrationInfo.DefaultUser);
				}
				else if (scrText != null)
				{
					ProjectRegistrationStarted?.Invoke(this, EventArgs.Empty);

					RegistryServer.AddNewProject(scrText.Name, ProjectFullName,
						scrText.Guid, ProjectLanguageId, ProjectTypeValue, BaseProjectGuidValue,
						scrText.User);
				}
				else
				{
					Process.Start(InternetAccess.RegistryServer + "/projects/new");
				}
			}
			else if (target == "view:registration")
			{
				HexId projectGuid = null;
				if (scrText != null)
					projectGuid = scrText.Guid;
				else if (ProjectRegistration != null)
					projectGuid = ProjectRegistration.ProjectGuid;

				RegistryServer.ViewRegistration(projectGuid);
			}
			else if (LabelCheckBoxSpan.ParseLinkTarget(target, out string checkBoxId, out bool checkBoxChecked) &&
					 checkBoxId == offlineMigrationCheckBox)
			{
				// We have no parent ControlCheckBoxSpan to listen to CheckChanged events, so we
				// need explicitly do the logic we listen for ourselves. Also we're not sure if
				// the link was clicked from a checkbox span at all, but it seems to be adequate.
				OfflineRegistrationConfirmed = checkBoxChecked;
				ProjectRegistered?.Invoke(this, EventArgs.Empty);
			}
		}


		/// <summary>
		/// Do a registry update in the background, calling when choices are available
		/// </summary>
		private void UpdateProjectDropdownAsync(bool forceUpdate = true)
		{
			LoadingStateChanged?.Invoke(RegistrationLoadingState.StartedLoading);
			ProgressUtils.ExecuteInBackgroundSingleAsync(this,
				Localizer.Str("Getting available registrations..."),
				CancelModes.AutoCancel,
				(be) => UpdateProjectDropdown(be, forceUpdate),
				() => HandleCancel?.Invoke(this, EventArgs.Empty),
				(ex) => { ErrorReporter.Default.ReportException(ex); HandleCancel?.Invoke(this, EventArgs.Empty); }
			);
		}

		/// <summary>
		/// Do a registry update, calling when choices are available
		/// </summary>
		private void UpdateProjectDropdown(BackgroundExecution backgroundExecution, bool forceUpdate)
		{
			// Update the meta data.  You can force an update with a stale copy of the list
			// if you don't care whether it's stale or not, but to determine whether a refresh
			// should be done, you should get an updated list.
			if ((scrText == null) || ((scrText.Guid != null) && scrText.ProjectRegistrationAllowed))
			{
				// if we are forcing an update or there is no cached metadata, we should wait for
				// latest metadata
				if (!RegistryMetaDataManager.Default.PollForMetaData(scrText) && !forceUpdate && initialized)
					return;
			}

			if (backgroundExecution.IsDisposed)
				return;

			// Scan the LicenseManager to see if there's an associated license
			ProjectRegistration = FindExistingLicense();
			initialized = true;

			// Delay some UI operations until after we return from this method - this
			// is to ensure that their completion notification will follow our
			// own LoadingStateChanged event.
			ProgressUtils.InvokeLaterOnUIThread(() =>
				{
					if (backgroundExecution.IsDisposed)
						return;

					LoadingStateChanged?.Invoke(RegistrationLoadingState.FinishedLoading);

					string message;
					string testProject = Localizer.Str("(Test or Training Project)");
					string confidential = Localizer.Str("(Confidential)");
					lblMessage.BackColorName = defaultBackColorName;
					tableLayoutPanel1.BackColor = ThemeEx.GetColor(Theme.Current, defaultBackColorName);
					if (ProjectTypeValue == ProjectType.NotSelected)
					{
						lblMessage.SetSpans(new ILabelSpan[]
						{
							new LabelTextSpan(Localizer.Str("Project type must be selected before project can be registered."))
						});
					}
					else if (ProjectTypeValue.SharesProjectLicenseWithParent() && !allowDerivedProjectRegistration)
					{
						string baseProjectRegistrationStatus;
						if (baseScrText != null)
							baseProjectRegistrationStatus = baseScrText.Permissions.LicenseType == ProjectLicenseType.NoLicense ? Localizer.Str("Unregistered") : Localizer.Str("Registered");
						else
							baseProjectRegistrationStatus = Localizer.Str("Base Project not selected");

						lblMessage.SetSpans(new ILabelSpan[]
						{
							new LabelTextSpan(baseProjectRegistrationStatus),
							new LabelNewLineSpan(),
							new LabelTextSpan(Localizer.Str("This type of project inherits the registration of its base project."))
						});
					}
					// Are projects of this type not registered
					else if (ProjectTypeValue.ProjectTypeNotRegistered())
					{
						string text = Localizer.Str("{0} projects are not registered, but can use Send/Receive to the Internet.");
						lblMessage.SetSpans(new ILabelSpan[]
						{
							new LabelTextSpan(string.Format(text, ProjectTypeValue.LocalizedString()))
						});
					}
					// Registered, but not as a revoked or expired license
					else if ((scrText != null) && scrText.Permissions.LicenseType.IsValidRegisteredProject())
					{
						// Special handling - if the project registration settings changed or the
						// registration was removed, notify again. Only if the project is writable.
						if (ProjectRegistered != null && scrText.FileManager.IsWritable &&
							((ProjectRegistration != null && RegistrationSettingsChanged()) ||
							 RegistryServer.Default.HasProjectRegistrationBeenRemoved(scrText)))
						{
							ProjectRegistered(this, EventArgs.Empty);
						}

						string msg;
						string result = Localizer.Str("Registered.");
						var visibility = (ProjectRegistration != null) ?
							ProjectRegistration.Visibility : scrText.Settings.Visibility;
						if (visibility == ProjectVisibility.TestProject)
							msg = result + " " + testProject;
						else if (visibility == ProjectVisibility.Confidential)
							msg = result + " " + confidential;
						else
							msg = result;

						// If the host doesn't want the link, don't show it.
						if (HideManageRegistrationLink)
						{
							lblMessage.SetSpans(new ILabelSpan[]
								{
									new LabelTextSpan(msg)
								});
						}
						else
						{
							// If the host wants the link, show it as a normal hyperlink along-side
							// the registration information.
							lblMessage.SetSpans(new ILabelSpan[]
								{
									new LabelTextSpan(msg + "  "),
									ManageRegistrationMessage()
								});
						}
					}
					// Not a registered project, and different ways the user can register the project
					else if (OfflineRegistrationAllowed)
					{
						lblMessage.SetSpans(new ILabelSpan[]
						{
							new LabelCheckBoxSpan(offlineMigrationCheckBox, OfflineRegistrationConfirmed, new ILabelSpan[]
							{
								new LabelTextSpan(Localizer.Str("I do not have access to the Internet, but I want to migrate the project now.")),
								new LabelNewLineSpan(),
								new LabelTextSpan(Localizer.Str("\t (I will register the project in Project properties later, when I am online)"))
							})
						});
					}
					// Offer a change of registration if the current one isn't still valid
					else if (ProjectRegistration != null)
					{
						LabelTextSpan regStatus;
						string bkgnd = "background_light_green";
						if (ProjectRegistration.ValidLicense)
						{
							string result = Localizer.Str("Project successfully registered.");
							string msg;
							if (ProjectRegistration.Visibility == ProjectVisibility.TestProject)
								msg = result + " " + testProject;
							else if (ProjectRegistration.Visibility == ProjectVisibility.Confidential)
								msg = result + " " + confidential;
							else
								msg = result;
							regStatus = new LabelTextSpan(msg + "  ");
						}
						else
						{
							regStatus = new LabelTextSpan(Localizer.Str("Registration exists, but is revoked or expired.") + "  ");
							bkgnd = "background_orange";
						}

						lblMessage.BackColorName = bkgnd;
						tableLayoutPanel1.BackColor = ThemeEx.GetColor(Theme.Current, bkgnd);
						LabelImageSpan statusImageSpan = new LabelImageSpan(ProjectRegistration.ValidLicense ? "checkmark_black" : "warning", true);

						// If the host doesn't want the link, don't show it.
						if (HideManageRegistrationLink)
						{
							lblMessage.SetSpans(new ILabelSpan[] { statusImageSpan, regStatus });
						}
						else
						{
							// If the host wants the link, show it as a normal hyperlink along-side
							// the registration information.
							lblMessage.SetSpans(new ILabelSpan[] { statusImageSpan, regStatus, ManageRegistrationMessage() });
						}

						ProjectRegistered?.Invoke(this, EventArgs.Empty);
					}
					// History has not yet been created for this project
					else if ((scrText == null) && (projInfo.Guid == null))
					{
						lblMessage.SetSpans(new ILabelSpan[]
						{
							new LabelTextSpan(Localizer.Str("Project has no history. It will need to be migrated first and then registered."))
						});
					}
					// If we got here then this is a project with no registration information
					// Show the Register Online link if the user is an administrator or consultant
					else if ((scrText == null) || scrText.Permissions.AmAdministrator || scrText.Permissions.AmConsultant)
					{
						if (RegistryServer.IsAvailable)
						{
							lblMessage.SetSpans(new ILabelSpan[]
							{
								new LabelButtonSpan("register:new", "background_gray", "text_normal", "background_dark_gray", "", "", new ILabelSpan[]
								{
									new LabelImageSpan("launch_browser"),
									new LabelTextSpan(Localizer.Str("Register online..."))
								})
							});
						}
						else
						{
							lblMessage.SetSpans(new ILabelSpan[]
							{
								ManageRegistrationMessage()
							});
						}
					}
					// Must be a viewer, so no registration link
					else
					{
						lblMessage.SetSpans(new ILabelSpan[]
						{
							new LabelTextSpan(Localizer.Str("Unregistered."))
						});
					}
				});
		}

		private ILabelSpan ManageRegistrationMessage()
		{
			if (InternetAccess.Status == InternetUse.Disabled)
			{
				return new LabelTextSpan(Localizer.Str("Paratext Registry is not currently available because Internet access is disabled on 'Paratext > Paratext settings'."));
			}

			if (RegistryServer.IsAvailable)
			{
				string langId = ProjectRegistration?.LanguageId.DisplayId;
				if (!string.IsNullOrEmpty(langId) && PathUtils.IsReservedFileName(langId) && !errorMessageDisplayed)
				{
					var update = "";
					if (langId == "prn")
					{
						update = "prn-Arab";
					}
					else
					{
						update = langId + "-Latn"; // Default to latin for now.
					}

					string msg = Localizer.Str("The language name specified in the Paratext Registry for this project is not valid: " + langId + "\n\n") +
					             Localizer.Str("Follow the steps below to update this language to a valid name such as: " + update + "\n") +
					             Localizer.Str("\t1. Cancel the Project properties dialog.\n") +
					             Localizer.Str("\t2. Go to the Paratext Registry to update the language name.\n") +
					             Localizer.Str("\t3. Then, in Paratext, re-open Project properties.");
					ignoreNextParentActivation = true; // for the Alert to not cause double alerts
					errorMessageDisplayed = true;
					AlertResult result = Alert.Show(
						msg,
						Localizer.Str("Invalid language name in Paratext Registry."), AlertButtons.OK, AlertLevel.Error);

				}
				else
				{
					errorMessageDisplayed = false;
				}
				return new LabelLinkSpan("view:registration", new ILabelSpan[]
				{
					new LabelTextSpan(Localizer.Str("Manage registration..."), null, new TextStyle("text_link"))
				});
			}

			// If we're currently not connected to the Internet, and we currently
			// have valid registration information, just say it's not available
			ParatextUser user = (scrText != null) ? scrText.User : RegistrationInfo.DefaultUser;
			if (!user.IsValid)
			{
				return new LabelTextSpan(Localizer.Str("Paratext Registry is not currently available because your Paratext registration code is invalid or out-of-date."));
			}

			// Just say that we can't manage registration.
			return new LabelTextSpan(Localizer.Str("Paratext Registry is not currently available."));
		}

		/// <summary>
		/// When an existing registration is found, we need to determine whether the
		/// registration changed since the last time they logged in, or whether they
		/// need a network refresh because the meta data info is out of date for
		/// the current project.
		/// </summary>
		/// <returns></returns>
		private bool RegistrationSettingsChanged()
		{
			if ((scrText == null) || (ProjectRegistration == null))
				return false;

			if (scrText.Settings.LanguageID == null)
				return true;

			if (scrText.Permissions.LicenseType.IsValidRegisteredProject() != ProjectRegistration.ValidLicense)
				return true;

			bool rc = (scrText.Settings.FullName != ProjectRegistration.FullName) ||
				(scrText.Settings.Copyright != ProjectRegistration.Copyright) ||
				(scrText.Settings.Visibility != ProjectRegistration.Visibility) ||
				(scrText.Settings.LanguageID.Id != ProjectRegistration.LanguageId.Id);

			return rc;
		}

		// Use the cached value, but if it cannot accept us for a user license, use the
		// most up to date license we have (assume server didn't get any updates in
		// that time)
		// Also on startup we may be building our cached copy and registration info is async.
		private static bool haveUpdatedAllLicenes;
		/// <summary>
		/// Tries to determine existing license.  On error uses the cached value (if it
		/// can) or all updated licences for the current user (if it needs to)
		/// </summary>
		/// <returns></returns>
		private ProjectMetadata FindExistingLicense()
		{
			ProjectMetadata result = null;
			if (projInfo != null)
				result = RegistryMetaDataManager.Default.GetMatchingMetaData(projInfo);
			else if (scrText != null)
				result = RegistryMetaDataManager.Default.GetMatchingMetaData(scrText);

            // get all licences unless we are confident we have an up to date copy
			var allLicenses = !haveUpdatedAllLicenes ? RegistryServer.Default.GetLicensesForUserProjects(true) : null;

			if (result != null && !result.ValidLicense)
			{
				if (allLicenses != null)
				{
					result.License = allLicenses.FirstOrDefault(l => l.ProjectId == result.ProjectGuid);
				}
				else if (haveUpdatedAllLicenes)
				{
					result.License = RegistryServer.Default.GetProjectLicense(result.ProjectGuid, true);
				}
			}

			haveUpdatedAllLicenes = true;
			return result;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}

			try
			{
				base.Dispose(disposing);
			}
			catch
			{
				// Bogus code is used to hide problems with hiding window
				// that is not completely constructed (for example, double-
				// opening this dlg box)
				// so we need to ignore any exceptions that come up.
			}
		}

		private void InitializeComponent()
		{
			this.tableLayoutPanel1 = new TableLayoutPanel();
			this.lblMessage = new HtmlFormattedLabel();
			this.theme = new ThemeExtender();
			this.tableLayoutPanel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.theme)).BeginInit();
			this.SuspendLayout();
			// 
			// tableLayoutPanel1
			// 
			this.tableLayoutPanel1.AutoSize = true;
			this.tableLayoutPanel1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.tableLayoutPanel1.ColumnCount = 1;
			this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
			this.tableLayoutPanel1.Controls.Add(this.lblMessage, 0, 0);
			this.tableLayoutPanel1.Dock = DockStyle.Fill;
			this.tableLayoutPanel1.Location = new Point(0, 0);
			this.tableLayoutPanel1.Margin = new Padding(0);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.tableLayoutPanel1.RowCount = 1;
			this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
			this.tableLayoutPanel1.Size = new Size(36, 50);
			this.tableLayoutPanel1.TabIndex = 16;
			this.theme.SetThemeForeColor(this.tableLayoutPanel1, "text_normal");
			// 
			// lblMessage
			// 
			this.lblMessage.Anchor = AnchorStyles.Left | AnchorStyles.Right;
			this.lblMessage.AutoSize = true;
			this.lblMessage.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.lblMessage.LabelPadding = new Padding(3);
			this.lblMessage.Location = new Point(3, 15);
			this.lblMessage.Name = "lblMessage";
			this.lblMessage.Size = new Size(30, 20);
			this.lblMessage.TabIndex = 0;
			this.theme.SetThemeForeColor(this.lblMessage, "text_normal");
			this.lblMessage.LinkClicked += this.lblMessage_LinkClicked;
			// 
			// RegistrationSelectionControl
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.AutoSize = true;
			this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.Controls.Add(this.tableLayoutPanel1);
			this.MinimumSize = new Size(0, 50);
			this.Name = "RegistrationSelectionControl";
			this.Size = new Size(36, 40);
			this.Load += this.RegistrationSelectionControl_Load;
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.theme)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
