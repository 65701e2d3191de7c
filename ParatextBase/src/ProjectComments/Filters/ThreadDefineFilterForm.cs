/*
 * Lets the user build a compound filter for comment threads from five groups of controls: status,
 * tags, people, a date range and free text. CurrentFilterInternal reads the controls into a
 * CustomCompoundFilter, adding one named setting per group that is not at its default.
 * UpdateForSelectedItem does the reverse: it first calls ResetFilter and then writes each stored
 * setting back into the controls. The status, user and date settings convert list indices to enum
 * values and back, so the order of list items matters. The tag grid and addedTags share row
 * indices, and the constructor must fill both lists before ResetFilter runs.
 */
using System;
using System.Collections.Generic;
 using System.ComponentModel;
 using System.Linq;
 using System.Windows.Forms;
 using NetLoc;
using Paratext.Base.Filters;
using Paratext.Base.Themes;
using Paratext.Data;
 using Paratext.Data.Filters;
using Paratext.Data.ProjectComments;
 using Paratext.Data.ProjectComments.Filters;
using Paratext.Data.ProjectComments.TagIcons;
using Paratext.Data.Themes;
 using Paratext.Data.Users;
using PtxUtils;
 using PtxUtils.UI;

namespace Paratext.Base.ProjectComments.Filters
{
	/// <summary>
	/// Control events all end in the parameterless UpdateFilterMatchStatus, so any change in any
	/// group is reported at once.
	/// </summary>
	public class ThreadDefineFilterForm : DefineFilterForm
	{
		/// <summary>
		/// Every project supplies people and tags. The first project alone is also passed to
		/// CommentManager.Get.
		/// </summary>
		private readonly List<ScrText> scrTexts;
		/// <summary>
		/// The first entry is null, for the "Any Tag" row.
		/// </summary>
		private readonly List<CommentTag> addedTags = new List<CommentTag>();
		private readonly List<CommentThread> comments;
		/// <summary>
		/// UpdateAdapter gives this adapter each new filter read from the controls.
		/// </summary>
		private readonly ThreadFilterSelectionAdapter filterAdapter;
		private readonly FilterUIManager<CommentThread> filterUIManager;
		private readonly LocationFilter<CommentThread> locationFilter;
		private IContainer components;

		/// <summary>
		/// This private constructor is needed because WindowsFormsDesigner requires a
		/// default constructor.
		/// </summary>
		private ThreadDefineFilterForm()
		{
			// The designer constructor skips the project setup below, so the lists hold only their
			// designer items.
			InitializeComponent();
			
			// Localizations
			
			NetLoc.ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// The main constructor of ThreadDefineFilterForm. This form allows users to select a specific
		/// filter for threaded comments.
		/// </summary>
		/// <param name="locationFilter">A location filter to be linked to the threadAdapter for this form</param>
		/// <param name="scrTexts">A list of all available projects</param>
		/// <param name="filterState">A predefined filter</param>
		/// <param name="filterManagers">Managers of the saved custom filters</param>
		public ThreadDefineFilterForm(LocationFilter<CommentThread> locationFilter, List<ScrText> scrTexts,
			IEnumerable<CustomFilterManager<CustomCompoundFilter>> filterManagers, CustomCompoundFilter filterState) :
			base(scrTexts, filterManagers, filterState)
		{
			// This must run first, because every later step uses controls that it creates.
			InitializeComponent();
			
			// Localizations
			
			NetLoc.ParatextLocalizer.Ctrl(this);

			// ---------------------------------------------------

			this.scrTexts = scrTexts;
			this.locationFilter = locationFilter;

			// This factory lets the adapter open a new instance of this form.
			filterAdapter = new ThreadFilterSelectionAdapter(scrTexts, (filter, list, filterMangers, fs) => new ThreadDefineFilterForm(filter, list, filterMangers, fs));
			filterUIManager = new FilterUIManager<CommentThread>(filterAdapter, new ToolStripDropDownButton(), new ToolStripDropDownButton(), new ToolStripButton(), new ToolStripButton());
			filterAdapter.FactoryLocationFilter = FactoryLocationFilterType.NotesPane;

			// scrTexts must hold at least one project, or indexing it throws.
			var commentManager = CommentManager.Get(scrTexts[0]);
			comments = commentManager.FindThreads(false, false).ToList();

			// With a null NullValue, the "Any Tag" row, which has no icon, shows an empty cell
			// instead of the default placeholder image.
			gridTags.Columns[0].DefaultCellStyle.NullValue = null;

			// Resource projects are ignored when deciding whether the global consultant statuses
			// are offered.
			var isGlobal = scrTexts.Any(scr => !scr.IsResourceProject &&
				scr.Settings.TranslationInfo.Type == ProjectType.GlobalConsultantNotes);

			// These three items follow the designer's five, so the status cast in
			// CurrentFilterInternal can reach them.
			if (isGlobal)
			{
				lstBxStatus.Items.Add(Localizer.Str("Unreviewed"));
				lstBxStatus.Items.Add(Localizer.Str("Accepted"));
				lstBxStatus.Items.Add(Localizer.Str("Declined"));
			}

			// This null entry stands for the "Any Tag" row, so that each index in addedTags is the
			// row index of the same tag in gridTags. Rows must always be added to both lists
			// together and in the same order.
			addedTags.Add(null);
			gridTags.Rows.Add(null, Localizer.Str("Any Tag"));

			// Each result carries a tag, its display name and the project whose icon set draws it.
			var tagsToAdd = ThreadFilterSelectionAdapter.GetTags(scrTexts);
			foreach (var tagToAdd in tagsToAdd)
			{
				addedTags.Add(tagToAdd.Tag);

				// Icons are looked up through each tag's own project, so tags from different
				// projects draw from their own sets.
				var icon = TagIconManager.GetIcon(tagToAdd.Tag.Icon, tagToAdd.ScrText);
				gridTags.Rows.Add(icon.ColorIcon, tagToAdd.Name);
			}

			// The user type has no selection yet, so this first list has no Team, unassigned or
			// reviewed entries. Each later change of user type rebuilds the list.
			PopulateUserList();

			PromptHelper.CreatePrompt(txtBxTextFilter, Localizer.Str("Text filter"),
				ThemeEx.GetColor(Theme.Current, "text_dimmed"), false);
			
			// This runs last because it selects the "Any Tag" row and the first status item, so
			// both must already exist.
			ResetFilter();
		}

		/// <summary>
		/// For example, 3:45 PM on a chosen day becomes midnight of that day, with the local
		/// offset.
		/// </summary>
		private static DateTimeOffset SimplifyDate(DateTimePicker dateTimePicker)
		{
			// Drop the time of day so that the entire day is filtered.
			return new DateTimeOffset(dateTimePicker.Value.Date);
		}

		/// <summary>
		/// Each read builds a new filter from the controls. For example, the text "abc" with the
		/// "Read" status (index 2) gives two settings: findText "abc" and status with the name of
		/// StatusTypes value 2. A form at its defaults gives a filter with no settings.
		/// </summary>
		protected override CustomCompoundFilter CurrentFilterInternal
		{
			get
			{
				var filter = new CustomCompoundFilter();

				if (!string.IsNullOrEmpty(txtBxTextFilter.Text))
				{
					filter.Settings.Add(new FilterSetting("findText", txtBxTextFilter.Text));
				}

				if (lstBxStatus.SelectedIndex > 0)
				{
					// The list index is cast straight to StatusTypes, so the list items must keep
					// the enum's order. The three global consultant entries are appended after the
					// five designer items and take indices 5 to 7.
					filter.Settings.Add(new FilterSetting("status", ((StatusFilter.StatusTypes)lstBxStatus.SelectedIndex).ToString()));
				}

				// Each selected row index is looked up in addedTags, which has the same order as
				// the rows, to get its tag.
				if (!gridTags.SelectedRows.Contains(gridTags.Rows[0]))
				{
					// Rows[0] is the "Any Tag" row, so this filter is applied if "Any Tag" is not selected
					filter.Settings.Add(ThreadFilterSelectionAdapter.CreateTagSetting(gridTags.SelectedRows.Cast<DataGridViewRow>().Select(sr => addedTags[sr.Index])));
				}

				if (cmbxUserActionType.SelectedIndex > 0)
				{
					// The combo box index is cast to the enum, so the combo box items must keep
					// the enum's order. Index 0 ("Not Filtered") adds no setting.
					var userActionType = (UserFilter.UserActionType)cmbxUserActionType.SelectedIndex;
					// The people list shows display strings, and GetSelectedUsers turns them into
					// the stored values.
					filter.Settings.Add(ThreadFilterSelectionAdapter.CreateUserSetting(userActionType, GetSelectedUsers()));
				}

				if (cmbxDateActionField.SelectedIndex > 0)
				{
					// The same index-to-enum rule applies here: "Changed", "Created" and
					// "Resolved" must stay at indices 1 to 3.
					var dateTypes = (DateFilter.DateTypes)cmbxDateActionField.SelectedIndex;
					// Both ends are cut to midnight. A range from 3:45 PM on one day to 9:00 AM on
					// the next is saved as midnight to midnight of those two days.
					filter.Settings.Add(ThreadFilterSelectionAdapter.CreateDateSetting(dateTypes,
						SimplifyDate(dtpickStart), SimplifyDate(dtpickEnd)));
				}

				return filter;
			}
		}

		/// <summary>
		/// Setting these controls raises their changed events, so the match status is updated
		/// several times during a reset.
		/// </summary>
		protected override void ResetFilter()
		{
			lstBxStatus.SelectedIndex = 0; // status any

			gridTags.ClearSelection();
			gridTags.Rows[0].Selected = true; // tags Any Tag

			cmbxUserActionType.SelectedIndex = 0; // users Not Filtered
			cmbxDateActionField.SelectedIndex = 0; // dates Not Filtered
			// This needs a non-empty people list, and the user-type change above has already
			// rebuilt it.
			lstBxPeople.SelectedIndex = 0; // People None Selected
			// The start date is set before the end date. Each picker's ValueChanged handler pushes
			// the other picker so that start is never after end.
			dtpickStart.Value = DateTime.Now.Date; // dates
			dtpickEnd.Value = DateTime.Now.Date;

			txtBxTextFilter.Text = ""; // text
		}

		protected override void UpdateAdapter()
		{
			// A fresh snapshot is taken, so edits made after this call do not reach the adapter
			// until it is called again.
			filterAdapter.CustomCompoundFilter = CurrentFilterInternal;
		}

		/// <summary>
		/// Setting names not handled by the switch are ignored, and settings are applied in the
		/// order they are stored.
		/// </summary>
		protected override void UpdateForSelectedItem(CustomCompoundFilter item)
		{
			// The form is reset first, so any setting missing from the item keeps its default.
			ResetFilter();

			foreach (var filter in item.Settings)
			{
				switch (filter.Name)
				{
					case "findText":
						txtBxTextFilter.Text = filter.Value;
						break;
					case "tags":
						gridTags.ClearSelection();
						// Only the tag rows named by the setting end up selected.
						foreach (var tag in ThreadFilterSelectionAdapter.GetTagsFromSetting(filter))
						{
							// The null check skips the "Any Tag" entry. A saved tag that no open
							// project has any more is ignored.
							var index = addedTags.FindIndex(t => t != null && t.Equals(tag));
							if (index != -1)
							{
								gridTags.Rows[index].Selected = true;
							}
						}

						// Select "Any Tag" if none of the added tags were selected.
						if (gridTags.SelectedRows.Count == 0)
							gridTags.Rows[0].Selected = true;
						break;

					case "status":
						// The stored enum name is parsed and turned back into the list index,
						// which mirrors the cast used when saving.
						lstBxStatus.SelectedIndex = (int)EnumUtils.ParseString<StatusFilter.StatusTypes>(filter.Value);
						break;

					case "users":
						// The action type is returned through userType, and the people come back
						// as stored strings.
						var users = ThreadFilterSelectionAdapter.GetUsersFromSetting(filter, out var userType);
						// Setting the index runs cmbxUserActionType_SelectedIndexChanged, which
						// rebuilds the people list and selects item 0. The selection must
						// therefore be cleared and restored after this line.
						cmbxUserActionType.SelectedIndex = (int)userType;

						lstBxPeople.ClearSelected();
						foreach (var user in users)
						{
							// This is the reverse of GetSelectedUsers: the stored values "Team",
							// "" and "reviewed" are mapped back to the list's display entries.
							// Change both methods together.
							if (user == "Team")
							{
								lstBxPeople.SelectedItems.Add(UserFilter.teamStr);
							}
							else if (user == "") // unassigned
							{
								lstBxPeople.SelectedItems.Add(UserFilter.unassignedStr);
							}
							else if (user == "reviewed")
							{
								lstBxPeople.SelectedItems.Add(CommentThread.ReviewedUser);
							}
							else
							{
								lstBxPeople.SelectedItems.Add(user);
							}
						}

						// A user type with no people selected is saved as no user filter at all.
						if (lstBxPeople.SelectedItems.Count == 0) // If we didn't have any people we are unfiltered.
							cmbxUserActionType.SelectedIndex = 0;

						break;

					case "date":
						// When no dates are returned, the date controls stay at their reset
						// values: not filtered, with today in both pickers.
						var dates = ThreadFilterSelectionAdapter.GetDatesFromSetting(filter);
						if (dates != null)
						{
							// This raises cmbxDateActionField_SelectedIndexChanged, which enables
							// both pickers when the index is above 0.
							cmbxDateActionField.SelectedIndex = (int)dates.DateType;
							// DateTime gives the stored clock time without its offset.
							dtpickStart.Value = dates.StartDate.DateTime;
							dtpickEnd.Value = dates.EndDate.DateTime;
						}

						break;
				}
			}

		}

		/// <summary>
		/// Changing the user type always rebuilds the people list, so any earlier people selection
		/// is lost.
		/// </summary>
		private void cmbxUserActionType_SelectedIndexChanged(object sender, EventArgs e)
		{
			// enable people list
			lstBxPeople.Enabled = cmbxUserActionType.SelectedIndex != 0;

			// update people list
			PopulateUserList();

			// For "Assigned To" this selects the Team entry. For other types it selects the first
			// sorted name, even when the list is disabled.
			lstBxPeople.SelectedIndex = 0;

			UpdateFilterMatchStatus(sender, e);
		}

		/// <summary>
		/// Both pickers follow the combo box, so they are disabled while it shows "Not Filtered".
		/// </summary>
		private void cmbxDateActionField_SelectedIndexChanged(object sender, EventArgs e)
		{
			// enable dates
			dtpickStart.Enabled = cmbxDateActionField.SelectedIndex > 0;
			dtpickEnd.Enabled = cmbxDateActionField.SelectedIndex > 0;

			// update matching
			UpdateFilterMatchStatus(sender, e);
		}

		/// <summary>
		/// Moving the end date here raises dtpickEnd_ValueChanged. That handler's check is false by
		/// then, so the two handlers do not loop.
		/// </summary>
		private void dtpickStart_ValueChanged(object sender, EventArgs e)
		{
			// Start after end
			if (dtpickStart.Value > dtpickEnd.Value)
				dtpickEnd.Value = dtpickStart.Value;

			// This runs after any push to the end picker, so the reported match status sees the
			// final range.
			UpdateFilterMatchStatus();
		}

		private void dtpickEnd_ValueChanged(object sender, EventArgs e)
		{
			// End before start
			if (dtpickEnd.Value < dtpickStart.Value)
				dtpickStart.Value = dtpickEnd.Value;

			UpdateFilterMatchStatus();
		}

		/// <summary>
		/// The event-handler signature lets the designer wire several control events to this single
		/// method.
		/// </summary>
		private void UpdateFilterMatchStatus(object sender, EventArgs e)
		{
			UpdateFilterMatchStatus();
		}

		/// <summary>
		/// Values are yielded lazily, one for each selected item in the list's selection order.
		/// Selecting the Team entry and a user name gives "Team" followed by that name.
		/// </summary>
		private IEnumerable<string> GetSelectedUsers()
		{
			foreach (string user in lstBxPeople.SelectedItems.Cast<string>())
			{
				if (user == UserFilter.teamStr)
				{
					yield return "Team";
				}
				else if (user == UserFilter.unassignedStr)
				{
					yield return "";
				}
				else if (user == CommentThread.ReviewedUser)
				{
					yield return "reviewed"; // To match user field for filter.
				}
				else
				{
					yield return user;
				}
			}
		}

		/// <summary>
		/// Names are collected from all projects and then listed below any fixed entries. Clearing
		/// the items first prevents duplicates between rebuilds.
		/// </summary>
		private void PopulateUserList()
		{
			lstBxPeople.Items.Clear();

			// The Team, unassigned and reviewed entries are listed only for "Assigned To", and
			// they stay above the sorted names.
			if (cmbxUserActionType.SelectedIndex == 1) // Assigned To
			{
				lstBxPeople.Items.Add(UserFilter.teamStr);
				lstBxPeople.Items.Add(UserFilter.unassignedStr);
				lstBxPeople.Items.Add(CommentThread.ReviewedUser);
			}

			var userList = new List<string>();
			foreach (var scrText in scrTexts)
			{
				// Projects without defined permissions add only the current user's name. Projects
				// with permissions add every permitted user. In both cases users who wrote
				// comments are added, and no name is listed twice.
				if (!scrText.Permissions.HasPermissionsDefined && !userList.Contains(scrText.User.Name))
				{
					userList.Add(scrText.User.Name);
				}
				else if (scrText.Permissions.HasPermissionsDefined)
				{
					userList.AddRange(scrText.Permissions.Users
						.Select(user => user.UserName)
						.Where(u => !userList.Contains(u)));
				}

				userList.AddRange(
					CommentManager.UsersWithComments(scrText).Where(u => !userList.Contains(u)));
			}

			// Contains checks exact case, so "Bob" and "bob" are both kept. The sort ignores case,
			// so "bob", "Alice" becomes "Alice", "bob".
			userList.Sort((u1, u2) => string.Compare(u1, u2, StringComparison.OrdinalIgnoreCase));

			foreach (var user in userList)
			{
				lstBxPeople.Items.Add(user);
			}
		}

		/// <summary>
		/// Cleans up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			// Only the components container is disposed here. The base class handles the rest.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The item order in the status, user-type and date combo lists must match their enums,
		/// because the code casts selected indices to those enums.
		/// </summary>
		private void InitializeComponent()
		{
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.txtBxTextFilter = new System.Windows.Forms.TextBox();
            this.grpBxDate = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.cmbxDateActionField = new System.Windows.Forms.ComboBox();
            this.dtpickStart = new System.Windows.Forms.DateTimePicker();
            this.dtpickEnd = new System.Windows.Forms.DateTimePicker();
            this.grpBxStatus = new System.Windows.Forms.GroupBox();
            this.lstBxStatus = new System.Windows.Forms.ListBox();
            this.grpBxTagged = new System.Windows.Forms.GroupBox();
            this.gridTags = new System.Windows.Forms.DataGridView();
            this.colTagIcon = new System.Windows.Forms.DataGridViewImageColumn();
            this.colTagName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.grpBxPeople = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.cmbxUserActionType = new System.Windows.Forms.ComboBox();
            this.lstBxPeople = new System.Windows.Forms.ListBox();
            this.theme = new Paratext.Base.Themes.ThemeExtender();
            this.pnlFilterSpec.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.grpBxDate.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            this.grpBxStatus.SuspendLayout();
            this.grpBxTagged.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridTags)).BeginInit();
            this.grpBxPeople.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.theme)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlFilterSpec
            // 
            this.pnlFilterSpec.Controls.Add(this.tableLayoutPanel2);
            this.pnlFilterSpec.Size = new System.Drawing.Size(532, 247);
            this.theme.SetThemeForeColor(this.pnlFilterSpec, "text_normal");
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 3;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
            this.tableLayoutPanel2.Controls.Add(this.txtBxTextFilter, 0, 2);
            this.tableLayoutPanel2.Controls.Add(this.grpBxDate, 0, 3);
            this.tableLayoutPanel2.Controls.Add(this.grpBxStatus, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.grpBxTagged, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.grpBxPeople, 2, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 5;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.Size = new System.Drawing.Size(532, 247);
            this.tableLayoutPanel2.TabIndex = 0;
            this.theme.SetThemeForeColor(this.tableLayoutPanel2, "text_normal");
            // 
            // txtBxTextFilter
            // 
            this.txtBxTextFilter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel2.SetColumnSpan(this.txtBxTextFilter, 3);
            this.txtBxTextFilter.Location = new System.Drawing.Point(3, 161);
            this.txtBxTextFilter.Name = "txtBxTextFilter";
            this.txtBxTextFilter.Size = new System.Drawing.Size(526, 20);
            this.txtBxTextFilter.TabIndex = 5;
            this.theme.SetThemeForeColor(this.txtBxTextFilter, "text_normal");
            this.txtBxTextFilter.TextChanged += new System.EventHandler(this.UpdateFilterMatchStatus);
            // 
            // grpBxDate
            // 
            this.grpBxDate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel2.SetColumnSpan(this.grpBxDate, 3);
            this.grpBxDate.Controls.Add(this.tableLayoutPanel4);
            this.grpBxDate.Location = new System.Drawing.Point(3, 187);
            this.grpBxDate.Name = "grpBxDate";
            this.grpBxDate.Size = new System.Drawing.Size(526, 53);
            this.grpBxDate.TabIndex = 0;
            this.grpBxDate.TabStop = false;
            this.grpBxDate.Text = "Date";
            this.theme.SetThemeForeColor(this.grpBxDate, "text_normal");
            // 
            // tableLayoutPanel4
            // 
            this.tableLayoutPanel4.ColumnCount = 4;
            this.tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.36364F));
            this.tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.36364F));
            this.tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.27273F));
            this.tableLayoutPanel4.Controls.Add(this.cmbxDateActionField, 0, 0);
            this.tableLayoutPanel4.Controls.Add(this.dtpickStart, 1, 0);
            this.tableLayoutPanel4.Controls.Add(this.dtpickEnd, 2, 0);
            this.tableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel4.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            this.tableLayoutPanel4.RowCount = 1;
            this.tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel4.Size = new System.Drawing.Size(520, 34);
            this.tableLayoutPanel4.TabIndex = 0;
            this.theme.SetThemeForeColor(this.tableLayoutPanel4, "text_normal");
            // 
            // cmbxDateActionField
            // 
            this.cmbxDateActionField.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbxDateActionField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxDateActionField.FormattingEnabled = true;
            this.cmbxDateActionField.Items.AddRange(new object[] {
            "Not Filtered",
            "Changed",
            "Created",
            "Resolved"});
            this.cmbxDateActionField.Location = new System.Drawing.Point(3, 6);
            this.cmbxDateActionField.Name = "cmbxDateActionField";
            this.cmbxDateActionField.Size = new System.Drawing.Size(139, 21);
            this.cmbxDateActionField.TabIndex = 0;
            this.theme.SetThemeForeColor(this.cmbxDateActionField, "text_normal");
            this.cmbxDateActionField.SelectedIndexChanged += new System.EventHandler(this.cmbxDateActionField_SelectedIndexChanged);
            // 
            // dtpickStart
            // 
            this.dtpickStart.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.dtpickStart.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpickStart.Location = new System.Drawing.Point(148, 7);
            this.dtpickStart.Name = "dtpickStart";
            this.dtpickStart.Size = new System.Drawing.Size(130, 20);
            this.dtpickStart.TabIndex = 1;
            this.dtpickStart.ValueChanged += new System.EventHandler(this.dtpickStart_ValueChanged);
            // 
            // dtpickEnd
            // 
            this.dtpickEnd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.dtpickEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpickEnd.Location = new System.Drawing.Point(284, 7);
            this.dtpickEnd.Name = "dtpickEnd";
            this.dtpickEnd.Size = new System.Drawing.Size(130, 20);
            this.dtpickEnd.TabIndex = 2;
            this.dtpickEnd.ValueChanged += new System.EventHandler(this.dtpickEnd_ValueChanged);
            // 
            // grpBxStatus
            // 
            this.grpBxStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpBxStatus.Controls.Add(this.lstBxStatus);
            this.grpBxStatus.Location = new System.Drawing.Point(3, 3);
            this.grpBxStatus.Name = "grpBxStatus";
            this.grpBxStatus.Size = new System.Drawing.Size(171, 152);
            this.grpBxStatus.TabIndex = 0;
            this.grpBxStatus.TabStop = false;
            this.grpBxStatus.Text = "Status";
            this.theme.SetThemeForeColor(this.grpBxStatus, "text_normal");
            // 
            // lstBxStatus
            // 
            this.lstBxStatus.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstBxStatus.FormattingEnabled = true;
            this.lstBxStatus.IntegralHeight = false;
            this.lstBxStatus.Items.AddRange(new object[] {
            "Any Status",
            "Unread",
            "Read",
            "Unresolved",
            "Resolved"});
            this.lstBxStatus.Location = new System.Drawing.Point(3, 16);
            this.lstBxStatus.Name = "lstBxStatus";
            this.lstBxStatus.Size = new System.Drawing.Size(165, 133);
            this.lstBxStatus.TabIndex = 0;
            this.lstBxStatus.SelectedIndexChanged += new System.EventHandler(this.UpdateFilterMatchStatus);
            // 
            // grpBxTagged
            // 
            this.grpBxTagged.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpBxTagged.Controls.Add(this.gridTags);
            this.grpBxTagged.Location = new System.Drawing.Point(180, 3);
            this.grpBxTagged.Name = "grpBxTagged";
            this.grpBxTagged.Size = new System.Drawing.Size(171, 152);
            this.grpBxTagged.TabIndex = 1;
            this.grpBxTagged.TabStop = false;
            this.grpBxTagged.Text = "Tags";
            this.theme.SetThemeForeColor(this.grpBxTagged, "text_normal");
            // 
            // gridTags
            // 
            this.gridTags.AllowUserToAddRows = false;
            this.gridTags.AllowUserToDeleteRows = false;
            this.gridTags.AllowUserToResizeColumns = false;
            this.gridTags.AllowUserToResizeRows = false;
            this.gridTags.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader;
            this.gridTags.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.gridTags.BackgroundColor = System.Drawing.SystemColors.Window;
            this.gridTags.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.gridTags.ColumnHeadersVisible = false;
            this.gridTags.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colTagIcon,
            this.colTagName});
            this.gridTags.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridTags.Location = new System.Drawing.Point(3, 16);
            this.gridTags.Name = "gridTags";
            this.gridTags.ReadOnly = true;
            this.gridTags.RowHeadersVisible = false;
            this.gridTags.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.gridTags.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.gridTags.ShowCellErrors = false;
            this.gridTags.ShowCellToolTips = false;
            this.gridTags.ShowEditingIcon = false;
            this.gridTags.ShowRowErrors = false;
            this.gridTags.Size = new System.Drawing.Size(165, 133);
            this.gridTags.TabIndex = 0;
            this.gridTags.SelectionChanged += new System.EventHandler(this.UpdateFilterMatchStatus);
            // 
            // colTagIcon
            // 
            this.colTagIcon.HeaderText = "";
            this.colTagIcon.Name = "colTagIcon";
            this.colTagIcon.ReadOnly = true;
            this.colTagIcon.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colTagIcon.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.colTagIcon.Width = 5;
            // 
            // colTagName
            // 
            this.colTagName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colTagName.HeaderText = "";
            this.colTagName.Name = "colTagName";
            this.colTagName.ReadOnly = true;
            // 
            // grpBxPeople
            // 
            this.grpBxPeople.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpBxPeople.Controls.Add(this.tableLayoutPanel3);
            this.grpBxPeople.Location = new System.Drawing.Point(357, 3);
            this.grpBxPeople.Name = "grpBxPeople";
            this.grpBxPeople.Size = new System.Drawing.Size(172, 152);
            this.grpBxPeople.TabIndex = 4;
            this.grpBxPeople.TabStop = false;
            this.grpBxPeople.Text = "People";
            this.theme.SetThemeForeColor(this.grpBxPeople, "text_normal");
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.ColumnCount = 1;
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.Controls.Add(this.cmbxUserActionType, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.lstBxPeople, 0, 1);
            this.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel3.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 2;
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.Size = new System.Drawing.Size(166, 133);
            this.tableLayoutPanel3.TabIndex = 0;
            this.theme.SetThemeForeColor(this.tableLayoutPanel3, "text_normal");
            // 
            // cmbxUserActionType
            // 
            this.cmbxUserActionType.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbxUserActionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxUserActionType.FormattingEnabled = true;
            this.cmbxUserActionType.Items.AddRange(new object[] {
            "Not Filtered",
            "Assigned To",
            "Any Action By",
            "Comments By",
            "Created By",
            "Resolved By"});
            this.cmbxUserActionType.Location = new System.Drawing.Point(3, 3);
            this.cmbxUserActionType.Name = "cmbxUserActionType";
            this.cmbxUserActionType.Size = new System.Drawing.Size(160, 21);
            this.cmbxUserActionType.TabIndex = 0;
            this.theme.SetThemeForeColor(this.cmbxUserActionType, "text_normal");
            this.cmbxUserActionType.SelectedIndexChanged += new System.EventHandler(this.cmbxUserActionType_SelectedIndexChanged);
            // 
            // lstBxPeople
            // 
            this.lstBxPeople.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lstBxPeople.FormattingEnabled = true;
            this.lstBxPeople.IntegralHeight = false;
            this.lstBxPeople.Location = new System.Drawing.Point(3, 30);
            this.lstBxPeople.Name = "lstBxPeople";
            this.lstBxPeople.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.lstBxPeople.Size = new System.Drawing.Size(160, 100);
            this.lstBxPeople.TabIndex = 1;
            this.lstBxPeople.SelectedValueChanged += new System.EventHandler(this.UpdateFilterMatchStatus);
            // 
            // ThreadDefineFilterForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(532, 333);
            this.Name = "ThreadDefineFilterForm";
            this.Text = "Notes Filter";
            this.pnlFilterSpec.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.grpBxDate.ResumeLayout(false);
            this.tableLayoutPanel4.ResumeLayout(false);
            this.grpBxStatus.ResumeLayout(false);
            this.grpBxTagged.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridTags)).EndInit();
            this.grpBxPeople.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.theme)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}

		private TableLayoutPanel tableLayoutPanel2;
		private ListBox lstBxStatus;
		private ListBox lstBxPeople;
		private TextBox txtBxTextFilter;
		private GroupBox grpBxDate;
		private ComboBox cmbxUserActionType;
		private GroupBox grpBxStatus;
		private GroupBox grpBxTagged;
		private GroupBox grpBxPeople;
		private TableLayoutPanel tableLayoutPanel3;
		private TableLayoutPanel tableLayoutPanel4;
		private DateTimePicker dtpickStart;
		private DateTimePicker dtpickEnd;
		private ComboBox cmbxDateActionField;
		/// <summary>
		/// Column 0 holds the tag icon and column 1 holds the tag name. Row indices match positions
		/// in addedTags.
		/// </summary>
		private DataGridView gridTags;
		private DataGridViewImageColumn colTagIcon;
		private DataGridViewTextBoxColumn colTagName;
        /// <summary>
        /// This gives the form's panels and inputs the theme's "text_normal" foreground color.
        /// </summary>
        private ThemeExtender theme;
    }
}
