using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Filters;

namespace Paratext.Base.Filters
{
	/// <summary>
	/// Where a user defines a filter of a list: a subclass puts the filter's parts in <see cref="pnlFilterSpec"/>;
	/// the form keeps the saved filters (the first manager's list) and gives the filter defined.
	/// </summary>
	public class DefineFilterForm : ParatextForm, IDefineFilterForm
	{
		protected Panel pnlFilterSpec;
		private readonly ListBox lstSavedFilters = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };
		private readonly TextBox txtName = new TextBox { Dock = DockStyle.Top };
		private readonly Label lblMatch = new Label { Dock = DockStyle.Bottom, AutoSize = true };
		private readonly List<CustomCompoundFilter> savedFilters;
		private bool updating;

		/// <summary>For the forms designer.</summary>
		protected DefineFilterForm() : this(new List<ScrText>(), null, null)
		{
		}

		public DefineFilterForm(List<ScrText> scrTexts, IEnumerable<CustomFilterManager<CustomCompoundFilter>> filterManagers, CustomCompoundFilter filterState)
		{
			ScrTexts = scrTexts;
			savedFilters = filterManagers?.FirstOrDefault()?.Filters ?? new List<CustomCompoundFilter>();
			InitialFilter = filterState;
			Text = Localizer.Str("Define Filter");
			ClientSize = new Size(760, 320);
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;

			pnlFilterSpec = new Panel { Dock = DockStyle.Fill };
			var saveButton = new Button { Text = Localizer.Str("Save"), Dock = DockStyle.Bottom };
			var deleteButton = new Button { Text = Localizer.Str("Delete"), Dock = DockStyle.Bottom };
			var left = new Panel { Dock = DockStyle.Left, Width = 200 };
			left.Controls.Add(lstSavedFilters);
			left.Controls.Add(txtName);
			left.Controls.Add(new Label { Text = Localizer.Str("Filter name:"), Dock = DockStyle.Top, AutoSize = true });
			left.Controls.Add(deleteButton);
			left.Controls.Add(saveButton);
			Controls.Add(pnlFilterSpec);
			Controls.Add(left);
			Controls.Add(lblMatch);
			AddOkCancelButtons();

			lstSavedFilters.Items.AddRange(savedFilters.Select(f => (object)f.Description).ToArray());
			lstSavedFilters.SelectedIndexChanged += (s, e) =>
			{
				if (lstSavedFilters.SelectedIndex < 0 || updating)
					return;
				var filter = savedFilters[lstSavedFilters.SelectedIndex];
				txtName.Text = filter.Description;
				UpdateForSelectedItem(filter);
			};
			saveButton.Click += (s, e) => SaveFilter();
			deleteButton.Click += (s, e) => DeleteFilter();
			Shown += (s, e) =>
			{
				txtName.Text = InitialFilter?.Description ?? "";
				if (InitialFilter != null)
					UpdateForSelectedItem(InitialFilter);
				UpdateFilterMatchStatus();
			};
		}

		protected List<ScrText> ScrTexts { get; }

		/// <summary>The filter the form starts with.</summary>
		protected CustomCompoundFilter InitialFilter { get; }

		/// <summary>The filter as the parts of the form define it (without its name).</summary>
		protected virtual CustomCompoundFilter CurrentFilterInternal => new CustomCompoundFilter();

		/// <summary>Puts the parts of the form back to "everything".</summary>
		protected virtual void ResetFilter()
		{
		}

		/// <summary>Gives the filter defined to the list's adapter (to count what it accepts).</summary>
		protected virtual void UpdateAdapter()
		{
		}

		/// <summary>Shows the filter in the parts of the form.</summary>
		protected virtual void UpdateForSelectedItem(CustomCompoundFilter item)
		{
		}

		/// <summary>Call when a part of the filter changed: the adapter gets the new filter.</summary>
		protected void UpdateFilterMatchStatus()
		{
			UpdateAdapter();
			lblMatch.Text = CurrentFilterInternal.Settings.Count == 0 ? Localizer.Str("Everything is shown.") : "";
		}

		public CustomCompoundFilter SelectedFilter
		{
			get
			{
				var filter = CurrentFilterInternal;
				filter.Description = txtName.Text.Trim();
				return filter;
			}
		}

		public bool CurrentFilterSaved { get; private set; }

		DialogResultAdapter IDefineFilterForm.ShowDialog()
		{
			var result = ShowDialog();
			return result == DialogResult.OK ? DialogResultAdapter.OK : result == DialogResult.Cancel ? DialogResultAdapter.Cancel : DialogResultAdapter.None;
		}

		private void SaveFilter()
		{
			string name = txtName.Text.Trim();
			if (name.Length == 0)
			{
				PtxUtils.Alert.Show(this, Localizer.Str("Give the filter a name to save it."), Text, PtxUtils.AlertButtons.OK, PtxUtils.AlertLevel.Info);
				return;
			}
			var filter = SelectedFilter;
			int index = savedFilters.FindIndex(f => f.Description == name);
			updating = true;
			if (index >= 0)
				savedFilters[index] = filter;
			else
			{
				savedFilters.Add(filter);
				lstSavedFilters.Items.Add(name);
				index = savedFilters.Count - 1;
			}
			lstSavedFilters.SelectedIndex = index;
			updating = false;
			CurrentFilterSaved = true;
		}

		private void DeleteFilter()
		{
			int index = lstSavedFilters.SelectedIndex;
			if (index < 0)
				return;
			savedFilters.RemoveAt(index);
			lstSavedFilters.Items.RemoveAt(index);
			txtName.Text = "";
			ResetFilter();
			CurrentFilterSaved = false;
		}
	}
}
