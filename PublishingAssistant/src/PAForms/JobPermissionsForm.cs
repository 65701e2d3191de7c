using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Users;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// The users of a shared job and their roles (one administrator; typesetters; observers), and
	/// through the book permissions which of them edits each book. Only the administrator changes
	/// them; the changes go into the job's Permissions.xml, shared at the next send/receive.
	/// </summary>
	public class JobPermissionsForm : SimpleDialogForm
	{
		private readonly ScrText scrText;
		private readonly SharedJob job;
		private readonly JobPermissions permissions;
		private readonly DataGridView uiUsersGrid = new DataGridView
		{
			AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false, Height = 220,
			AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
		};
		private readonly TextBox uiNewUserTextBox = new TextBox();

		public JobPermissionsForm(ScrText scrText, SharedJob job) : base("Job Permissions", new Size(480, 360))
		{
			this.scrText = scrText;
			this.job = job;
			permissions = job.JobPermissions.Clone();
			// The user who first shares the job is its administrator.
			if (!permissions.IsSendReceivable)
			{
				permissions.AddUser(RegistrationInfo.DefaultUser.Name);
				permissions.SetNewAdministrator(RegistrationInfo.DefaultUser.Name);
			}
			Text = job.FriendlyName + " - " + Text;
			var canEdit = permissions.IsAdministrator();
			uiUsersGrid.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = Localizer.Str("User"), ReadOnly = true });
			var roleColumn = new DataGridViewComboBoxColumn { HeaderText = Localizer.Str("Role"), ReadOnly = !canEdit };
			roleColumn.Items.AddRange(Enum.GetNames(typeof(JobRoles)));
			uiUsersGrid.Columns.Add(roleColumn);
			AddRow(null, uiUsersGrid);
			var addButton = new Button { Text = "Add", AutoSize = true, Enabled = canEdit };
			addButton.Click += (sender, e) => DebugUtilities.CatchClickExceptions(AddUser);
			var addPanel = new FlowLayoutPanel { AutoSize = true, WrapContents = false };
			uiNewUserTextBox.Width = 200;
			uiNewUserTextBox.Enabled = canEdit;
			addPanel.Controls.Add(uiNewUserTextBox);
			addPanel.Controls.Add(addButton);
			AddRow("New user:", addPanel);
			var booksButton = AddRow("Books:", new Button { Text = "Book permissions...", AutoSize = true, Enabled = canEdit });
			booksButton.Click += (sender, e) => DebugUtilities.CatchClickExceptions(EditBookPermissions);
			OkButton.Enabled = canEdit;
			FillGrid();
		}

		private void FillGrid()
		{
			uiUsersGrid.Rows.Clear();
			foreach (var user in permissions.Permissions.OrderBy(p => p.Value.Role).ThenBy(p => p.Key))
				uiUsersGrid.Rows.Add(user.Key, user.Value.Role.ToString());
		}

		/// <summary>The roles chosen in the list (one chosen administrator makes the others typesetters).</summary>
		private void TakeRoles()
		{
			uiUsersGrid.EndEdit();
			foreach (DataGridViewRow row in uiUsersGrid.Rows)
			{
				var user = (string)row.Cells[0].Value;
				var role = (JobRoles)Enum.Parse(typeof(JobRoles), (string)row.Cells[1].Value);
				if (permissions.Permissions[user].Role != role)
					permissions.ChangeRole(user, role);
			}
		}

		private void AddUser()
		{
			var user = uiNewUserTextBox.Text.Trim();
			if (user.Length == 0 || permissions.Permissions.ContainsKey(user))
				return;
			TakeRoles();
			permissions.AddUser(user);
			uiNewUserTextBox.Text = "";
			FillGrid();
		}

		/// <summary>Which of the users who are not observers edits each book.</summary>
		private void EditBookPermissions()
		{
			TakeRoles();
			var editingUsers = permissions.Permissions.Where(p => p.Value.Role != JobRoles.Observer).Select(p => p.Key).ToList();
			using (var form = new JobBookPermissionsForm(editingUsers, scrText, job, permissions))
				form.PAShowDialog(this);
		}

		protected override bool Accept()
		{
			TakeRoles();
			if (permissions.GetAdministrator() == null)
				return Refuse("The job must have an administrator.", Localizer.Str("The job must have an administrator."));
			permissions.Save();
			job.MakeDocumentsReadOnly();
			return true;
		}
	}
}
