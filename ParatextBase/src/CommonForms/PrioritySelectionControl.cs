using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data;
using Paratext.Data.ProjectProgress;

namespace Paratext.Base.CommonForms
{
	/// <summary>
	/// Lists the translation priorities defined for a project, so the user can pick some of them.
	/// </summary>
	public class PrioritySelectionControl : UserControl
	{
		private readonly CheckedListBox priorityList = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true, IntegralHeight = false };

		/// <summary>
		/// Raised whenever the selected priorities change.
		/// </summary>
		public event EventHandler PrioritiesChanged;

		public PrioritySelectionControl()
		{
			priorityList.ItemCheck += (s, e) =>
			{
				if (IsHandleCreated)
					BeginInvoke((Action)(() => PrioritiesChanged?.Invoke(this, EventArgs.Empty)));
			};
			Controls.Add(priorityList);
		}

		/// <summary>
		/// Lists the priorities of the project, keeping the current selection where it still
		/// exists.
		/// </summary>
		public void SetUp(ScrText scrText)
		{
			var selected = new HashSet<string>(SelectedPriorityIds);
			priorityList.Items.Clear();
			foreach (var priority in TranslationPriorities.Get(scrText).DefinedPriorities)
				priorityList.Items.Add(new PriorityItem(priority), selected.Contains(priority.Id));
			PrioritiesChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>
		/// The ids of the checked priorities.
		/// </summary>
		public IEnumerable<string> SelectedPriorityIds
		{
			get => priorityList.CheckedItems.Cast<PriorityItem>().Select(p => p.Priority.Id).ToList();
			set
			{
				var ids = new HashSet<string>(value);
				for (int i = 0; i < priorityList.Items.Count; i++)
					priorityList.SetItemChecked(i, ids.Contains(((PriorityItem)priorityList.Items[i]).Priority.Id));
			}
		}

		private class PriorityItem
		{
			public PriorityItem(TranslationPriority priority)
			{
				Priority = priority;
			}

			public TranslationPriority Priority { get; }

			public override string ToString() => Priority.Name;
		}
	}
}
