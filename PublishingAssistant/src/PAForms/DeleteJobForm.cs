/*
 * A dialog for choosing a project, one of its jobs and an action, and then carrying the action
 * out. The action can delete the job's local folder, delete the job from the server, archive it on
 * the server, or archive it and delete it locally. Choosing a project fills the job list, and
 * choosing a job rebuilds the action list from the job's sharing permissions and archive state. OK
 * checks the choices, asks the user to close InDesign before any delete, confirms deletions and
 * then performs them. When opened with a caller's project and job combo box, a successful local
 * delete also removes the job from that combo box.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Paratext.Base;
using Paratext.Data;
using PublishingAssistant.Properties;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	public class DeleteJobForm : Form
	{
		/// <summary>
		/// Project the jobs belong to. It is set when the project selection changes, or by
		/// DeleteJob if still null, and is read by JobDirectory and PopulateJobs.
		/// </summary>
		protected ScrText ScrText;
		/// <summary>
		/// Caller's project and job combo box. Both stay null when the parameterless constructor is
		/// used.
		/// </summary>
		readonly ScrText _outsideProject;
		readonly ComboBox _outsideJobComboBox;
		/// <summary>
		/// True from Shown until FormClosing.
		/// </summary>
		bool _isReady;
		#region Windows Form Designer generated code

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Gendarme.Rules.Correctness", "EnsureLocalDisposalRule",
			Justification = "components is managed by Control base class.")]
		private System.ComponentModel.IContainer components;

		internal Button uiCancelButton;

		internal FlowLayoutPanel uiFlowLayoutPanel;

		internal Button uiOKButton;

		private Label uiProjectLabel;

		protected ComboBox uiProjectComboBox;

		internal ComboBox uiJobComboBox;

		private Label uiJobLabel;

		private TableLayoutPanel uiTableLayoutPanel;

		internal ComboBox uiActionComboBox;

		private Label uiActionLabel;

		protected override void Dispose(bool disposing)
		{
			if (disposing)	{
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			uiCancelButton = new Button();
			uiFlowLayoutPanel = new FlowLayoutPanel();
			uiOKButton = new Button();
			uiProjectLabel = new Label();
			uiProjectComboBox = new ComboBox();
			uiJobComboBox = new ComboBox();
			uiJobLabel = new Label();
			uiTableLayoutPanel = new TableLayoutPanel();
			uiActionComboBox = new ComboBox();
			uiActionLabel = new Label();
			uiFlowLayoutPanel.SuspendLayout();
			uiTableLayoutPanel.SuspendLayout();
			SuspendLayout();
			uiCancelButton.Anchor = AnchorStyles.None;
			uiCancelButton.DialogResult = DialogResult.Cancel;
			uiCancelButton.Location = new System.Drawing.Point(470, 3);
			uiCancelButton.Name = "uiCancelButton";
			uiCancelButton.Size = new System.Drawing.Size(67, 23);
			uiCancelButton.TabIndex = 1;
			uiCancelButton.Text = "Cancel";
			uiFlowLayoutPanel.AutoSize = true;
			uiTableLayoutPanel.SetColumnSpan(uiFlowLayoutPanel, 2);
			uiFlowLayoutPanel.Controls.Add(uiCancelButton);
			uiFlowLayoutPanel.Controls.Add(uiOKButton);
			uiFlowLayoutPanel.Dock = DockStyle.Fill;
			uiFlowLayoutPanel.FlowDirection = FlowDirection.RightToLeft;
			uiFlowLayoutPanel.Location = new System.Drawing.Point(0, 86);
			uiFlowLayoutPanel.Margin = new Padding(0);
			uiFlowLayoutPanel.Name = "uiFlowLayoutPanel";
			uiFlowLayoutPanel.Size = new System.Drawing.Size(540, 30);
			uiFlowLayoutPanel.TabIndex = 13;
			uiOKButton.Anchor = AnchorStyles.None;
			uiOKButton.DialogResult = DialogResult.OK;
			uiOKButton.Location = new System.Drawing.Point(397, 3);
			uiOKButton.Name = "uiOKButton";
			uiOKButton.Size = new System.Drawing.Size(67, 23);
			uiOKButton.TabIndex = 2;
			uiOKButton.Text = "OK";
			uiOKButton.Click += uiOKButton_Click;
			uiProjectLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			uiProjectLabel.AutoSize = true;
			uiProjectLabel.Location = new System.Drawing.Point(7, 6);
			uiProjectLabel.Margin = new Padding(3, 6, 3, 0);
			uiProjectLabel.Name = "uiProjectLabel";
			uiProjectLabel.Size = new System.Drawing.Size(44, 15);
			uiProjectLabel.TabIndex = 12;
			uiProjectLabel.Text = "Project";
			uiProjectComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			uiProjectComboBox.FormattingEnabled = true;
			uiProjectComboBox.Location = new System.Drawing.Point(57, 3);
			uiProjectComboBox.Name = "uiProjectComboBox";
			uiProjectComboBox.Size = new System.Drawing.Size(480, 23);
			uiProjectComboBox.TabIndex = 11;
			uiProjectComboBox.SelectedIndexChanged += localProjectComboBox_SelectedIndexChanged;
			uiJobComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			uiJobComboBox.FormattingEnabled = true;
			uiJobComboBox.Location = new System.Drawing.Point(57, 32);
			uiJobComboBox.Name = "uiJobComboBox";
			uiJobComboBox.Size = new System.Drawing.Size(480, 23);
			uiJobComboBox.TabIndex = 9;
			uiJobComboBox.SelectedIndexChanged += uiJobComboBox_SelectedIndexChanged;
			uiJobLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			uiJobLabel.AutoSize = true;
			uiJobLabel.Location = new System.Drawing.Point(26, 35);
			uiJobLabel.Margin = new Padding(3, 6, 3, 0);
			uiJobLabel.Name = "uiJobLabel";
			uiJobLabel.Size = new System.Drawing.Size(25, 15);
			uiJobLabel.TabIndex = 8;
			uiJobLabel.Text = "Job";
			uiTableLayoutPanel.AutoSize = true;
			uiTableLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			uiTableLayoutPanel.ColumnCount = 2;
			uiTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 10f));
			uiTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 90f));
			uiTableLayoutPanel.Controls.Add(uiActionComboBox, 1, 2);
			uiTableLayoutPanel.Controls.Add(uiActionLabel, 0, 2);
			uiTableLayoutPanel.Controls.Add(uiFlowLayoutPanel, 0, 3);
			uiTableLayoutPanel.Controls.Add(uiProjectLabel, 0, 0);
			uiTableLayoutPanel.Controls.Add(uiProjectComboBox, 1, 0);
			uiTableLayoutPanel.Controls.Add(uiJobLabel, 0, 1);
			uiTableLayoutPanel.Controls.Add(uiJobComboBox, 1, 1);
			uiTableLayoutPanel.Location = new System.Drawing.Point(15, 12);
			uiTableLayoutPanel.Name = "uiTableLayoutPanel";
			uiTableLayoutPanel.RowCount = 4;
			uiTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 29f));
			uiTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 29f));
			uiTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 28f));
			uiTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 30f));
			uiTableLayoutPanel.Size = new System.Drawing.Size(540, 116);
			uiTableLayoutPanel.TabIndex = 14;
			uiActionComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			uiActionComboBox.FormattingEnabled = true;
			uiActionComboBox.Location = new System.Drawing.Point(57, 61);
			uiActionComboBox.Name = "uiActionComboBox";
			uiActionComboBox.Size = new System.Drawing.Size(480, 23);
			uiActionComboBox.TabIndex = 14;
			uiActionLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			uiActionLabel.AutoSize = true;
			uiActionLabel.Location = new System.Drawing.Point(9, 64);
			uiActionLabel.Margin = new Padding(3, 6, 3, 0);
			uiActionLabel.Name = "uiActionLabel";
			uiActionLabel.Size = new System.Drawing.Size(42, 15);
			uiActionLabel.TabIndex = 13;
			uiActionLabel.Text = "Action";
			AcceptButton = uiOKButton;
			AutoScaleDimensions = new System.Drawing.SizeF(7f, 15f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			CancelButton = uiCancelButton;
			ClientSize = new System.Drawing.Size(780, 203);
			Controls.Add(uiTableLayoutPanel);
			Font = new System.Drawing.Font("Segoe UI", 9f);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "DeleteJobForm";
			StartPosition = FormStartPosition.CenterParent;
			Text = "Archive or Delete Job";
			FormClosing += DeleteJobForm_FormClosing;
			Load += DeleteJobForm_Load;
			Shown += DeleteJobForm_Shown;
			uiFlowLayoutPanel.ResumeLayout(false);
			uiTableLayoutPanel.ResumeLayout(false);
			uiTableLayoutPanel.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}

		#endregion

		public DeleteJobForm()
		{
			InitializeComponent();
			NetLoc.ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// Chains to the parameterless constructor, so the controls exist and are localized before
		/// the icon and caller state are set.
		/// </summary>
		public DeleteJobForm(ScrText project, ComboBox comboBox) : this()
		{
			Icon = ResourceUtilities.GetIconResource("PA7");
			_outsideProject = project;
			_outsideJobComboBox = comboBox;
		}

		private void DeleteJobForm_Load(object sender, EventArgs e)
		{
			// If the wrapped setup reports an exception, the form closes instead of showing half
			// initialized.
			if (!DebugUtilities.CatchEventExceptions(delegate {
				PAGlobal.AppSettings.SetFormPosition(this, true);

				FormUtilities.FillPAProjectCombo(uiProjectComboBox, null);

				if (_outsideProject != null)
				{
					// Setting the project raises its SelectedIndexChanged handler, which refills
					// the jobs and clears the job text. The caller's job name must therefore be
					// copied after this line.
					uiProjectComboBox.SelectedItem = _outsideProject;
					uiJobComboBox.Text = _outsideJobComboBox.Text; // Later, this may change, based upon what is in the project.
					uiJobComboBox.Select();
				}
				else
				{
					uiProjectComboBox.Select();
				}

				// Scales the fixed layout by DPI. For example, a factor of 1.5 gives a height of 7
				// + 246 = 253 and a width of 882.
				var scalingFactor = FormUtilities.DpiScalingFactor(this);
				Height = 7 + (int)Math.Round(164 * scalingFactor);
				Width = (int)Math.Round(588 * scalingFactor);
				uiTableLayoutPanel.RowStyles[0].Height = (float)Math.Round(29d * scalingFactor);
				uiTableLayoutPanel.RowStyles[1].Height = (float)Math.Round(29d * scalingFactor);
				uiTableLayoutPanel.RowStyles[2].Height = (float)Math.Round(28d * scalingFactor);
				uiTableLayoutPanel.RowStyles[3].Height = (float)Math.Round(30d * scalingFactor);
				uiCancelButton.Height = (int)Math.Round(23 * scalingFactor);
				uiOKButton.Height = (int)Math.Round(23 * scalingFactor);

			})) Close();
		}

		/// <summary>The folder of the project's job of that name (the VB program's form names its own jobs' folder).</summary>
		protected virtual string JobDirectory(string jobName) => PathUtilities.GetJobDirectory(ScrText, jobName);

		/// <summary>Lists the project's jobs.</summary>
		protected virtual void PopulateJobs() => JobSpecificationsForm.PopulateJobComboBoxForScrText(ScrText, uiJobComboBox);

		/// <summary>
		/// Removes the job's local folder and, on success, updates the caller's combo box. Returns
		/// false without deleting anything for an empty name or a separator entry.
		/// </summary>
		protected bool DeleteJob(string jobName)
		{
			if (jobName == "" || jobName.StartsWith("==============", StringComparison.Ordinal)) return false;
			// Loads the project from the combo box when no project has been chosen through the
			// selection handler yet.
			if (!string.IsNullOrEmpty(uiProjectComboBox.Text) && ScrText == null)
				ScrText = uiProjectComboBox.GetProjectFromProjectCombo();
			string jobDirectory = JobDirectory(jobName);

			// On failure a warning is shown and the caller's combo box is left unchanged.
			if (!FileUtils.SHDeleteFolderNoFallback(jobDirectory))
			{
				DeleteJobFailedWarning();
				return false;
			}

			FixUpJobComboBoxes(jobName);

			return true;
		}

		private void FixUpJobComboBoxes(string jobName)
		{
			// Acts only when the dialog's selected project is the same object the caller passed
			// in.
			if (_outsideProject != uiProjectComboBox.SelectedItem) return;

			_outsideJobComboBox.Items.Remove(jobName);
			// Clears the caller's selection if the deleted job was the one shown there.
			if (_outsideJobComboBox.Text == jobName) _outsideJobComboBox.SelectedIndex = -1;
		}

		static void DeleteJobFailedWarning()
		{
			UI.TestableMessageBox(
				"The job could not be deleted. If InDesign is open, you should close it and try again.",
				NetLoc.Localizer.Str("The job could not be deleted. If InDesign is open, you should close it and try again."),
				NetLoc.Localizer.Str("Delete Job"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		/// <summary>
		/// Mirrors the layout for right-to-left interfaces once the form is visible.
		/// </summary>
		private void DeleteJobForm_Shown(object sender, EventArgs e)
		{
			DebugUtilities.CatchEventExceptions(delegate
			{
				if (PAGlobal.UiIsRTL)
					this.SetControlsToRTL();

				_isReady = true;
				_isReady.UseVariable();
			});
		}

		private void uiOKButton_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(delegate
			{
				// OK's DialogResult would close the dialog even when a check below throws. It is
				// reset here and set back to OK only after the action succeeds.
				DialogResult = DialogResult.None;

				Cursor = Cursors.WaitCursor;

				// Uses SelectedItem, not Text, so a typed name that is not in the list gives null
				// and the error below.
				var jobName = (string)uiJobComboBox.SelectedItem;
				PtxUtils.ErrorUtils.LogParameters("jobName", jobName);
				if (string.IsNullOrWhiteSpace(jobName))
				{
					throw new InvalidPADataException("You must select a job before you can delete it.",
						NetLoc.Localizer.Str("You must select a job before you can delete it."));
				}

				var action = (ListItem)uiActionComboBox.SelectedItem;

				if (action == null)
				{
					throw new InvalidPADataException("You must select an action.", NetLoc.Localizer.Str("You must select an action."));
				}

				var itemValue = (FormAction)action.Key;
				// Only actions that remove local files ask the user to close InDesign; archiving
				// alone does not.
				if (itemValue == FormAction.DeleteLocal || itemValue == FormAction.DeleteGlobal || itemValue == FormAction.ArchiveAndDelete)
				{
					IDUtilities.PromptUserToCloseInDesign();
				}
				if (itemValue == FormAction.DeleteLocal)
				{
					// Delete local copy of job
					
					const string message = "Would you like to delete \"{0}\" from your computer?";
					var directory = JobDirectory(jobName);
					string msg = string.Format(message, directory);
					string localized = string.Format(NetLoc.Localizer.Str(message), directory);
					if (DialogResult.Yes == UI.TestableMessageBox(msg, localized, NetLoc.Localizer.Str("Delete Job"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
					{
						DeleteJob(jobName);
					}
				}
				else
				{
					// Every action other than a local delete works on the server, so it needs a
					// send/receivable job and an administrator.
					var sharedJob = new SharedJob(new Job(jobName, uiProjectComboBox.GetProjectFromProjectCombo(), null));

					if (!sharedJob.GetPermissions().IsSendReceivable || !sharedJob.GetPermissions().IsAdministrator())
					{
						throw new InvalidPADataException("Either this job is not shared or you are not the administrator. You cannot perform this operation on the Internet server.", NetLoc.Localizer.Str("Either this job is not shared or you are not the administrator. You cannot perform this operation on the Internet server."));
					}

					if (itemValue == FormAction.DeleteGlobal)
					{
						// Delete shared job

						var directory = JobDirectory(jobName);
						const string message = "Would you like to delete \"{0}\" from your computer and delete \"{1}\" from the Internet server?";
						string msg = string.Format(message, directory, jobName);
						string localized = string.Format(NetLoc.Localizer.Str(message), directory, jobName);
						if (DialogResult.Yes == UI.TestableMessageBox(msg, localized, NetLoc.Localizer.Str("Delete Job"),
							MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
						{
							// The server copy is deleted first. If the local delete then fails,
							// DeleteJob shows its own warning.
							sharedJob.DeleteFromServer();
							DeleteJob(jobName);
						}
					}
					else
					{
						// Archive and/or delete job

						if (sharedJob.IsArchived())
						{
							throw new InvalidPADataException("You cannot archive this job because it is already archived.", 
								NetLoc.Localizer.Str("You cannot archive this job because it is already archived."));
						}

						// Marks the job archived on the server and saves its configuration before
						// any local delete.
						sharedJob.ArchiveActivateOnServer(true);
						sharedJob.Configuration.Save();
						if(itemValue == FormAction.ArchiveAndDelete)
						{
							DeleteJob(jobName);
						}
					}
				}
				DialogResult = DialogResult.OK;
			});

			// Runs after the wrapped handler, so the wait cursor is cleared even when a check
			// throws.
			Cursor = Cursors.Default;
		}

		private void localProjectComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			Cursor = Cursors.WaitCursor;
			// Reloads the chosen project and its jobs, then clears the job text so no job from the
			// previous project stays shown.
			ScrText = uiProjectComboBox.GetProjectFromProjectCombo();
			PopulateJobs();
			Cursor = Cursors.Default;
			uiJobComboBox.Text = "";
			uiJobComboBox.Select();
		}

		private void DeleteJobForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			_isReady = false;
		}

		/// <summary>
		/// Offers four actions for a shared, unarchived job with an administrator, two when such a
		/// job is already archived, and only the local delete otherwise.
		/// </summary>
		private void uiJobComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			string local = NetLoc.Localizer.Str("Delete job from this computer only");
			string global = NetLoc.Localizer.Str("Delete job for all users");
			string archive = NetLoc.Localizer.Str("Archive job for all users");
			string archiveAndDelete = NetLoc.Localizer.Str("Archive job for all users and delete from this computer");

			Cursor = Cursors.WaitCursor;
			var sharedJob = new SharedJob(new Job((string)uiJobComboBox.SelectedItem, uiProjectComboBox.GetProjectFromProjectCombo(), null));
			var adminAndSendReceive = sharedJob.GetPermissions().IsSendReceivable && sharedJob.GetPermissions().IsAdministrator();
			if (adminAndSendReceive && !sharedJob.IsArchived())
			{
				// Rebuilds the action list only when its size changes. Moving between two shared,
				// unarchived jobs therefore keeps the action the user picked.
				if (uiActionComboBox.Items.Count != 4)
				{
					uiActionComboBox.Items.Clear();
					uiActionComboBox.Items.Add(new ListItem(local, FormAction.DeleteLocal));
					uiActionComboBox.Items.Add(new ListItem(global, FormAction.DeleteGlobal));
					uiActionComboBox.Items.Add(new ListItem(archive, FormAction.Archive));
					uiActionComboBox.Items.Add(new ListItem(archiveAndDelete, FormAction.ArchiveAndDelete));
					// Multi-choice lists start with no selection, so the user must pick an action
					// before OK.
					uiActionComboBox.SelectedIndex = -1;
				}
			}
			else if (adminAndSendReceive)
			{
				// Shared, but archived. It doesn't make sense to allow the user to choose to archive again.
				if (uiActionComboBox.Items.Count != 2)
				{
					uiActionComboBox.Items.Clear();
					uiActionComboBox.Items.Add(new ListItem(local, FormAction.DeleteLocal));
					uiActionComboBox.Items.Add(new ListItem(global, FormAction.DeleteGlobal));
					uiActionComboBox.SelectedIndex = -1;
				}
			}
			else
			{
				// Not shared or not admin.
				if (uiActionComboBox.Items.Count != 1)
				{
					uiActionComboBox.Items.Clear();
					uiActionComboBox.Items.Add(new ListItem(local, FormAction.DeleteLocal));
					// The only choice is selected at once.
					uiActionComboBox.SelectedIndex = 0;
				}
			}
			Cursor = Cursors.Default;
		}

		/// <summary>
		/// Values are stored as ListItem keys in the action combo box and cast back in the OK
		/// handler.
		/// </summary>
		private enum FormAction
		{
			DeleteLocal = 0,
			DeleteGlobal = 1,
			Archive = 2,
			ArchiveAndDelete = 3
		}
	}
}
