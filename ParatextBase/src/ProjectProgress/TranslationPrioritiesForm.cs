/*
 * Edits a project's translation priorities in a list, with a name box and Add and Remove buttons.
 * Add and Remove change the loaded priorities object and then refill the list from it. Only OK
 * calls Save.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.ProjectProgress;

namespace Paratext.Base.ProjectProgress
{
	/// <summary>
	/// Lets the user define the translation priorities of a project: add new ones and remove
	/// existing ones. OK saves the changes.
	/// </summary>
	public class TranslationPrioritiesForm : Form
	{
		private readonly TranslationPriorities priorities;
		private readonly ListBox priorityList = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };
		private readonly TextBox newName = new TextBox { Width = 200 };

		public TranslationPrioritiesForm(ScrText scrText)
		{
			priorities = TranslationPriorities.Get(scrText);
			Text = Localizer.Str("Translation Priorities");
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			ClientSize = new Size(380, 300);

			var add = new Button { Text = Localizer.Str("Add"), AutoSize = true };
			var remove = new Button { Text = Localizer.Str("Remove"), AutoSize = true };
			add.Click += (s, e) =>
			{
				// Names that are empty or only whitespace are ignored; other names are trimmed
				// before they are added.
				if (newName.Text.Trim() == "")
					return;
				priorities.Add(newName.Text.Trim());
				newName.Text = "";
				FillList();
			};
			remove.Click += (s, e) =>
			{
				// Nothing happens when no priority is selected in the list.
				if (priorityList.SelectedItem is TranslationPriority priority)
				{
					priorities.Remove(priority.Id);
					FillList();
				}
			};
			var edit = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
			edit.Controls.AddRange(new Control[] { newName, add, remove });

			var ok = new Button { Text = Localizer.Str("OK"), DialogResult = DialogResult.OK };
			var cancel = new Button { Text = Localizer.Str("Cancel"), DialogResult = DialogResult.Cancel };
			ok.Click += (s, e) => priorities.Save();
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			buttons.Controls.AddRange(new Control[] { cancel, ok });

			// The list is added first so that it is docked last, filling the space left between
			// the edit row at the top and the buttons at the bottom.
			Controls.Add(priorityList);
			Controls.Add(edit);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
			priorityList.DisplayMember = nameof(TranslationPriority.Name);
			FillList();
		}

		private void FillList()
		{
			priorityList.Items.Clear();
			// The list is rebuilt completely from DefinedPriorities after every change, so it
			// always matches the priorities object.
			priorityList.Items.AddRange(priorities.DefinedPriorities.Cast<object>().ToArray());
		}
	}
}
