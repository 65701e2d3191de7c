/*
 * Shows a checked list of projects and keeps the chosen ones in a set apart from the list, so a
 * choice survives when the filter box narrows the list and the list is refilled. The ItemCheck
 * handler keeps that set current, keeps a required project checked and, when only one choice is
 * allowed, unchecks the others. Selections returns the chosen projects in the order they were
 * offered.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;

namespace Paratext.Base.CommonForms
{
	/// <summary>Lets the user choose some of the projects offered.</summary>
	public class ScrTextListSelectionForm : ParatextForm
	{
		private readonly CheckedListBox list = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
		private readonly List<ScrText> scrTexts;
		private readonly HashSet<ScrText> chosen = new HashSet<ScrText>();
		private readonly TextBox filter = new TextBox { Dock = DockStyle.Top, Visible = false };

		/// <param name="requiredSelection">A project that stays chosen (null for none).</param>
		/// <param name="singleSelection">Whether only one project may be chosen.</param>
		public ScrTextListSelectionForm(string title, IEnumerable<ScrText> scrTexts, List<ScrText> defaultSelection = null,
			ScrText requiredSelection = null, bool singleSelection = false)
		{
			this.scrTexts = scrTexts.ToList();
			AllowMultipleSelections = !singleSelection;
			// ItemCheck fires before the check state changes, so setting e.NewValue to Checked
			// stops the required project from being unchecked.
			list.ItemCheck += (s, e) =>
			{
				var scrText = (ScrText)list.Items[e.Index];
				if (e.NewValue == CheckState.Unchecked && scrText == requiredSelection)
					e.NewValue = CheckState.Checked;
				if (e.NewValue == CheckState.Checked)
				{
					if (!AllowMultipleSelections)
					{
						// Clearing the set also drops chosen projects that the filter hides. Each
						// SetItemChecked call re-enters this handler, which removes that project
						// from the set.
						chosen.Clear();
						foreach (int i in list.CheckedIndices.Cast<int>().Where(i => i != e.Index).ToList())
							list.SetItemChecked(i, false);
					}
					chosen.Add(scrText);
				}
				else
					chosen.Remove(scrText);
			};
			filter.TextChanged += (s, e) => FillList();
			// The required project is added to a copy of the default selection, so the caller's
			// list is left unchanged.
			if (requiredSelection != null && defaultSelection?.Contains(requiredSelection) != true)
				defaultSelection = new List<ScrText>(defaultSelection ?? new List<ScrText>()) { requiredSelection };
			Text = string.IsNullOrEmpty(title) ? Localizer.Str("Select Projects") : title;
			ClientSize = new Size(320, 360);
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			if (defaultSelection != null)
				chosen.UnionWith(defaultSelection);
			FillList();
			Controls.Add(list);
			Controls.Add(filter);
			AddOkCancelButtons();
		}

		/// <summary>The projects checked.</summary>
		public List<ScrText> Selections => scrTexts.Where(chosen.Contains).ToList();

		/// <summary>Whether several projects may be chosen.</summary>
		public bool AllowMultipleSelections { get; set; }

		/// <summary>Whether a box above the list narrows it to the projects whose names contain its text.</summary>
		public bool DisplayProjectFilters
		{
			get => filter.Visible;
			set => filter.Visible = value;
		}

		private void FillList()
		{
			// An empty filter matches every name, and case is ignored.
			var shown = scrTexts.Where(t => t.Name.IndexOf(filter.Text, System.StringComparison.OrdinalIgnoreCase) >= 0).ToList();
			// Chosen projects stay in the set while the filter hides them, and are checked again
			// when they reappear.
			var wasChosen = new HashSet<ScrText>(chosen);
			list.Items.Clear();
			foreach (var scrText in shown)
				list.Items.Add(scrText, wasChosen.Contains(scrText));
			chosen.UnionWith(wasChosen);
		}
	}

	/// <summary>Lets the user choose projects (one, unless several are allowed).</summary>
	public class SelectScrTextsForm : ScrTextListSelectionForm
	{
		/// <summary>
		/// The options are set only after the base constructor has filled the list.
		/// </summary>
		public SelectScrTextsForm(string title, IEnumerable<ScrText> scrTexts, List<ScrText> defaultSelection,
			bool allowMultipleSelections, bool displayProjectFilters) : base(title, scrTexts, defaultSelection)
		{
			AllowMultipleSelections = allowMultipleSelections;
			DisplayProjectFilters = displayProjectFilters;
		}
	}
}
