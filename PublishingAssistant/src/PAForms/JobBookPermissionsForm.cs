/*
 * Lets the user assign each selected book of the project to at most one editing user, then saves
 * the result into the job's permissions. Load builds one selector box per book, in book order, and
 * pre-checks the first user whose editable books hold that book. Shift-clicks fill a range of
 * books for one user. Save walks the boxes in that same order, adds each book to its checked user
 * and removes it from every other user, then calls MakeDocumentsReadOnly on the job.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.Utilities;
using Paratext.Data;
using SIL.Scripture;

namespace PublishingAssistant.PAForms
{
	public partial class JobBookPermissionsForm : Form
	{
		const int ROW_HEIGHT = 20;

		private readonly JobPermissions permissions;
		private readonly ScrText scrText;
		private readonly List<string> editingUsers;
		private readonly SharedJob job;
		/// <summary>
		/// Anchor of the previous shift-click; -1 means none yet, so the first shift-click only
		/// records itself.
		/// </summary>
		private int lastShiftClickUser = -1;
		private int lastShiftClickBook = -1;


		private readonly List<ScrTextSelectorBox> boxes = new List<ScrTextSelectorBox>();

		private JobBookPermissionsForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}

		public JobBookPermissionsForm(List<string> editingUsers, ScrText scrText, SharedJob job, JobPermissions permissions) : this()
		{
			Icon = ResourceUtilities.GetIconResource("PA7");

			this.permissions = permissions;
            this.scrText = scrText;
			this.editingUsers = editingUsers;
			this.job = job;
		}

		private void buttonOk_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(() =>
			{
				// Box i matches the i-th selected book number because Load adds the boxes in that
				// same book order.
				for (int i = 0; i < scrText.BooksPresentSet.Count; i++)
				{
					var checkbox = (ScrTextSelectorBox)uiCheckBoxesFlowLayoutPanel.Controls[i];
					for (int j = 0; j < editingUsers.Count; j++)
					{
						string user = editingUsers[j];
						if (checkbox.CheckedIndex == j)
							permissions.Permissions[user].EditableBooks.Add(scrText.BooksPresentSet.SelectedBookNumbers.Skip(i).First());
						else
							permissions.Permissions[user].EditableBooks.Remove(scrText.BooksPresentSet.SelectedBookNumbers.Skip(i).First());
					}

                }

				permissions.Save();
				job.MakeDocumentsReadOnly();
			});
		}

		private void JobBookPermissionsForm_Load(object sender, EventArgs e)
		{
			if (!DebugUtilities.CatchEventExceptions(() =>
			{
				PAGlobal.AppSettings.SetFormPosition(this, false);
				// Clearing drops the designer's template box, which only supplies Margin and
				// AutoSize for the boxes built below.
				uiCheckBoxesFlowLayoutPanel.Controls.Clear();
				double factor = this.DpiScalingFactor();
				int bookIndex = 0;
				foreach (string bookId in scrText.BooksPresentSet.SelectedBookIds)
				{
					int selectedUser = -1;
					for (int i = 0; i < editingUsers.Count; i++)
					{
						if (permissions.Permissions[editingUsers[i]].EditableBooks.IsSelected(bookId.BookIdToNumber()))
						{
							selectedUser = i;
							break;
						}
					}

					var box = new ScrTextSelectorBox(editingUsers.Count, bookId, bookIndex, selectedUser, factor, ShiftMouseClick)
						{ Margin = scrTextSelectorBoxOriginal.Margin, AutoSize = scrTextSelectorBoxOriginal.AutoSize };
					boxes.Add(box);
					uiCheckBoxesFlowLayoutPanel.Controls.Add(box);
					bookIndex++;
				}

				// The designer label serves as the first user's row, so at least one editing user
				// is required here.
				labelUser1.Text = editingUsers[0];

				// One header row for Book plus one row per user; e.g. a factor of 1.5 gives
				// 30-pixel rows, and 3 users give 4 rows and a 180-pixel-high box panel.
				tableLayoutPanelNames.RowCount = editingUsers.Count + 1;
				tableLayoutPanelNames.RowStyles.Clear();
				int rowHeight = (int)Math.Round(ROW_HEIGHT * factor);
				for (int i = 0; i < tableLayoutPanelNames.RowCount; i++)
				{
					tableLayoutPanelNames.RowStyles.Add(new RowStyle(SizeType.Absolute, rowHeight));
				}
                uiCheckBoxesFlowLayoutPanel.Size = new Size(uiCheckBoxesFlowLayoutPanel.Width, rowHeight * (editingUsers.Count + 3));

                foreach (string user in editingUsers.Skip(1))
				{
					var userLabel = new Label { Text = user, Margin = labelUser1.Margin, TextAlign = labelUser1.TextAlign,
						Anchor = labelUser1.Anchor, Name = "labelUser" + user, AutoSize = labelUser1.AutoSize };
					tableLayoutPanelNames.Controls.Add(userLabel);
				}

				PAGlobal.AppSettings.SetFormPosition(this, false);
				ResizeSelectorBoxes(this, factor);
			}))
			{
				Close();
			}
		}

		private void ShiftMouseClick(int editingUser, int selectedBookIndex)
		{
			// Example: shift-clicking user 1 on book 2 and then user 1 on book 5 sets boxes 2
			// through 5 to user 1; a different user only moves the anchor.
			if (editingUser >= 0 && editingUser == lastShiftClickUser) {
				for (int bookIndex = Math.Min(selectedBookIndex, lastShiftClickBook); bookIndex <= Math.Max(selectedBookIndex, lastShiftClickBook); bookIndex++)
				{
					boxes[bookIndex].CheckedIndex = editingUser;
				}
			}
			lastShiftClickUser = editingUser; lastShiftClickBook = selectedBookIndex;
		}

		private static void ResizeSelectorBoxes(Control control, double factor)
		{
			// Recursion stops at a selector box, which resizes its own content.
			if (control is ScrTextSelectorBox box)
			{
				box.DpiResize(factor);
			}
			else
			{
				foreach (Control c in control.Controls)
				{
					ResizeSelectorBoxes(c, factor);
				}
			}
		}
	}
}
