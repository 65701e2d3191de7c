using System;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Filters;
using SIL.Scripture;

namespace Paratext.Base.Filters
{
	/// <summary>
	/// Lets the user define a filter of the verses from one reference to another, and save it
	/// under a name among the project's filters.
	/// </summary>
	public class LocationFilterForm : Form
	{
		private readonly CustomFilterManager<CustomLocationFilter> filterManager;
		private readonly BookSet availableBooks;
		private readonly TextBox firstRef = new TextBox { Width = 140 };
		private readonly TextBox lastRef = new TextBox { Width = 140 };
		private readonly TextBox filterName = new TextBox { Width = 240 };
		private readonly CheckBox saveFilter = new CheckBox { AutoSize = true };
		private readonly Label helpLabel = new Label { AutoSize = true, MaximumSize = new Size(400, 0), Dock = DockStyle.Bottom };
		private readonly Label errorLabel = new Label { AutoSize = true, ForeColor = Color.Firebrick };

		/// <param name="scrText">the project the filter is for</param>
		/// <param name="filterManager">keeps the saved filters; a saved filter is added to it</param>
		/// <param name="currentReference">proposed as the first and last verse; default for none</param>
		/// <param name="currentFilter">the filter in use, whose verses are proposed when it has any</param>
		/// <param name="allowPriorityFilters">whether priorities may be chosen (this form offers verses only)</param>
		/// <param name="availableBooks">the books the references may name</param>
		public LocationFilterForm(ScrText scrText, CustomFilterManager<CustomLocationFilter> filterManager,
			VerseRef currentReference, CustomLocationFilter currentFilter, bool allowPriorityFilters, BookSet availableBooks)
		{
			this.filterManager = filterManager;
			this.availableBooks = availableBooks;
			Text = Localizer.Str("Verse Filter");
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;

			if (currentFilter != null && currentFilter.FirstReferenceBBBCCCVVV != 0)
			{
				firstRef.Text = new VerseRef(currentFilter.FirstReferenceBBBCCCVVV).ToString();
				lastRef.Text = new VerseRef(currentFilter.LastReferenceBBBCCCVVV).ToString();
			}
			else if (!currentReference.IsDefault)
				firstRef.Text = lastRef.Text = currentReference.ToString();
			saveFilter.Text = Localizer.Str("Save the filter as");

			var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Dock = DockStyle.Fill, Padding = new Padding(6) };
			table.Controls.Add(new Label { Text = Localizer.Str("From"), AutoSize = true, Anchor = AnchorStyles.Left });
			table.Controls.Add(firstRef);
			table.Controls.Add(new Label { Text = Localizer.Str("To"), AutoSize = true, Anchor = AnchorStyles.Left });
			table.Controls.Add(lastRef);
			table.Controls.Add(saveFilter);
			table.Controls.Add(filterName);
			table.Controls.Add(errorLabel);
			table.SetColumnSpan(errorLabel, 2);

			var ok = new Button { Text = Localizer.Str("OK") };
			var cancel = new Button { Text = Localizer.Str("Cancel"), DialogResult = DialogResult.Cancel };
			ok.Click += (s, e) => Accept();
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			buttons.Controls.AddRange(new Control[] { cancel, ok });
			Controls.Add(table);
			Controls.Add(helpLabel);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		public string HelpText
		{
			get => helpLabel.Text;
			set => helpLabel.Text = value;
		}

		/// <summary>The filter the user defined (after OK).</summary>
		public CustomLocationFilter SelectedFilter { get; private set; }

		/// <summary>Whether the user saved the filter among the project's filters.</summary>
		public bool CurrentFilterSaved { get; private set; }

		private void Accept()
		{
			VerseRef first, last;
			try
			{
				first = new VerseRef(firstRef.Text.Trim());
				last = new VerseRef(lastRef.Text.Trim());
			}
			catch (ArgumentException e)
			{
				errorLabel.Text = e.Message;
				return;
			}
			if (availableBooks != null && (!availableBooks.IsSelected(first.BookNum) || !availableBooks.IsSelected(last.BookNum)))
			{
				errorLabel.Text = Localizer.Str("The project does not have that book.");
				return;
			}
			if (last.BBBCCCVVV < first.BBBCCCVVV)
			{
				var earlier = last;
				last = first;
				first = earlier;
			}
			CurrentFilterSaved = saveFilter.Checked && filterName.Text.Trim() != "";
			SelectedFilter = new CustomLocationFilter
			{
				Description = CurrentFilterSaved ? filterName.Text.Trim() : first + "-" + last,
				FirstReferenceBBBCCCVVV = first.BBBCCCVVV,
				LastReferenceBBBCCCVVV = last.BBBCCCVVV,
			};
			if (CurrentFilterSaved)
				filterManager.Filters.Add(SelectedFilter);
			DialogResult = DialogResult.OK;
		}
	}
}
