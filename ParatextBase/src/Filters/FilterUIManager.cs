/*
 * Connects a FilterSelectionAdapter<T> to two toolbar dropdowns, one for compound filters and one
 * for location filters, and optionally to previous/next history buttons. The adapter builds the
 * menus by raising events. Section events (Clear, BeforeUnsaved, UnsavedSection, AfterUnsaved) lay
 * out the structure, and added events supply each filter, which becomes a menu item whose Tag
 * holds the filter. Clicking an item either selects its filter through the adapter or, when the
 * Tag is null, opens a dialog to define a new one. The current filters and the back/forward stacks
 * live only in the adapter. FilterChanged triggers a deferred refresh of the dropdown text, check
 * marks and button states.
 */
using NetLoc;
using PtxUtils.Progress;
using System;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data.Filters;

namespace Paratext.Base.Filters
{
	/// <summary>
	/// Dispose unhooks every handler this class attached to the adapter, buttons and compound
	/// dropdown, then disposes the tooltip and the adapter itself.
	/// </summary>
	public sealed class FilterUIManager<T>: IDisposable
	{
		/// <summary>
		/// Holds the current filters and the history stacks; the currentCompoundFilter and
		/// currentLocationFilter properties read and write straight through to it.
		/// </summary>
		readonly FilterSelectionAdapter<T> filterAdapter;

		readonly ToolStripDropDownButton cmbxCompoundFilter;
		readonly ToolStripDropDownButton cmbxLocationFilter;
		/// <summary>
		/// The button fields stay null when the three-argument constructor is used, so Dispose and
		/// UpdateButtonState test them before use.
		/// </summary>
		readonly ToolStripButton btnPrevFilter;
		readonly ToolStripButton btnNextFilter;
		readonly ToolTip filterToolTip;
		/// <summary>
		/// Only created when the adapter allows custom compound filters; otherwise it stays null,
		/// and UpdateDropdownCheckedItems receives null instead of it.
		/// </summary>
		readonly ToolStripMenuItem unsavedCompoundFiltersMenuItem;
		readonly ToolStripMenuItem unsavedLocationFiltersMenuItem;

		/// <summary>
		/// Kept in a field so Dispose can unregister the same instance.
		/// </summary>
		readonly LocUpdater locUpdater;

		/// <summary>
		/// Throws ArgumentNullException for any null argument before touching shared state, then
		/// creates the unsaved submenus, hooks events and localization, and ends by queuing the
		/// first refresh.
		/// </summary>
		public FilterUIManager(FilterSelectionAdapter<T> filterAdapter,
			ToolStripDropDownButton cmbxCompoundFilter, ToolStripDropDownButton cmbxLocationFilter)
		{
			if (filterAdapter is null)
			{
				throw new ArgumentNullException(nameof(filterAdapter));
			}
			if (cmbxCompoundFilter is null)
			{
				throw new ArgumentNullException(nameof(cmbxCompoundFilter));
			}
			if (cmbxLocationFilter is null)
			{
				throw new ArgumentNullException(nameof(cmbxLocationFilter));
			}

			this.filterAdapter = filterAdapter;
			this.cmbxCompoundFilter = cmbxCompoundFilter;
			this.cmbxLocationFilter = cmbxLocationFilter;

			unsavedLocationFiltersMenuItem = new ToolStripMenuItem();
			if (filterAdapter.AllowCustomCompoundFilters)
			{
				unsavedCompoundFiltersMenuItem = new ToolStripMenuItem();
			}
			// The lambda receives the manager as obj and sets the localized tooltip and
			// unsaved-filter labels; the compound label is guarded because that menu item exists
			// only when custom compound filters are allowed.
			Localizer.Default.RegisterAndUpdateLocUpdater(new ActionLocUpdater<FilterUIManager<T>>(this, (obj, loc) =>
			{
				obj.cmbxLocationFilter.ToolTipText =
					Localizer.Str("Verses filter");
				obj.unsavedLocationFiltersMenuItem.Text = Localizer.Str("Unsaved filter");
				if (obj.filterAdapter.AllowCustomCompoundFilters)
				{
					obj.unsavedCompoundFiltersMenuItem.Text = Localizer.Str("Unsaved filter");
				}
			}));

			this.cmbxCompoundFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmbxLocationFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;

			// The location list is rebuilt each time it opens, which also refreshes its check
			// marks (see CmbxLocationFilter_DropDownOpening).
			this.cmbxLocationFilter.DropDownOpening += CmbxLocationFilter_DropDownOpening;

			filterToolTip = new ToolTip();
			cmbxCompoundFilter.MouseEnter += CmbxFilterOnMouseEnter;
			cmbxCompoundFilter.MouseLeave += CmbxFilterOnMouseLeave;

			filterAdapter.FilterChanged += FilterAdapterOnFilterChanged;
			filterAdapter.AvaliableCompoundFiltersChanged += FilterAdapterOnAvaliableCompoundFiltersChanged;
			filterAdapter.LocationFilterAdded += FilterAdapterOnLocationFilterAdded;
			filterAdapter.LocationFilterCreateSection += FilterAdapterOnLocationFilterCreateSection;
			filterAdapter.CompoundFilterAdded += FilterAdapterOnCompoundFilterAdded;
			filterAdapter.CompoundFilterCreateSection += FilterAdapterOnCompoundFilterCreateSection;

			// On a language change, reloading the compound filters rebuilds the menu with
			// re-localized text, and the dropdown captions are then redrawn.
			locUpdater = new ActionLocUpdater<FilterUIManager<T>>(this, (obj, loc) =>
			{
				// Rebuild the compound filter list when language changes
				obj.filterAdapter.ReloadCompoundFilters();
				obj.UpdateFilterDropdownsText();
			});
			Localizer.Default.RegisterAndUpdateLocUpdater(locUpdater);

			// Queues a UI-thread refresh so the dropdowns show the adapter's current filters from
			// the start.
			FilterAdapterOnFilterChanged();

		}

		/// <summary>
		/// Runs the three-argument setup first, then validates and wires the history buttons;
		/// UpdateButtonState is called directly so the buttons start enabled or disabled to match
		/// the stacks.
		/// </summary>
		public FilterUIManager(FilterSelectionAdapter<T> filterAdapter,
			ToolStripDropDownButton cmbxCompoundFilter, ToolStripDropDownButton cmbxLocationFilter,
			ToolStripButton btnPrevFilter, ToolStripButton btnNextFilter) :
			this(filterAdapter, cmbxCompoundFilter, cmbxLocationFilter)
		{
			if (btnPrevFilter is null)
			{
				throw new ArgumentNullException(nameof(btnPrevFilter));
			}
			if (btnNextFilter is null)
			{
				throw new ArgumentNullException(nameof(btnNextFilter));
			}

			this.btnPrevFilter = btnPrevFilter;
			this.btnNextFilter = btnNextFilter;

			filterToolTip = new ToolTip();
			btnPrevFilter.Click += BtnPrevFilterOnClick;
			btnPrevFilter.MouseEnter += BtnPrevFilterOnMouseEnter;
			btnPrevFilter.MouseLeave += BtnPrevFilterOnMouseLeave;
			btnNextFilter.Click += BtnNextFilterOnClick;
			btnNextFilter.MouseEnter += BtnNextFilterOnMouseEnter;
			btnNextFilter.MouseLeave += BtnNextFilterOnMouseLeave;
			UpdateButtonState();
		}

		/// <summary>
		/// Event handlers are removed by method group, matching the subscriptions made in the
		/// constructors; the optional controls are null-checked because they may never have been
		/// assigned.
		/// </summary>
		public void Dispose()
		{
			if(btnPrevFilter != null)
			{
				btnPrevFilter.Click -= BtnPrevFilterOnClick;
				btnPrevFilter.MouseEnter -= BtnPrevFilterOnMouseEnter;
				btnPrevFilter.MouseLeave -= BtnPrevFilterOnMouseLeave;
			}

			if (btnNextFilter != null)
			{
				btnNextFilter.Click -= BtnNextFilterOnClick;
				btnNextFilter.MouseEnter -= BtnNextFilterOnMouseEnter;
				btnNextFilter.MouseLeave -= BtnNextFilterOnMouseLeave;
			}

			if(cmbxCompoundFilter != null)
			{
				cmbxCompoundFilter.MouseEnter -= CmbxFilterOnMouseEnter;
				cmbxCompoundFilter.MouseLeave -= CmbxFilterOnMouseLeave;
			}

			filterToolTip?.Dispose();

			filterAdapter.FilterChanged -= FilterAdapterOnFilterChanged;
			filterAdapter.AvaliableCompoundFiltersChanged -= FilterAdapterOnAvaliableCompoundFiltersChanged;
			filterAdapter.LocationFilterAdded -= FilterAdapterOnLocationFilterAdded;
			filterAdapter.LocationFilterCreateSection -= FilterAdapterOnLocationFilterCreateSection;
			filterAdapter.CompoundFilterAdded -= FilterAdapterOnCompoundFilterAdded;
			filterAdapter.CompoundFilterCreateSection -= FilterAdapterOnCompoundFilterCreateSection;

			filterAdapter?.Dispose();

			Localizer.Default.UnregisterLocUpdater(locUpdater);
		}

		/// <summary>
		/// The adapter raises the sections in order. Clear empties the dropdown. BeforeUnsaved adds
		/// a separator. UnsavedSection re-adds the submenu with its children cleared and enables it
		/// only when unsaved filters exist. AfterUnsaved adds a separator and a "New filter..."
		/// entry with a null Tag, which compoundFilterItem_Clicked treats as a request to define a
		/// filter.
		/// </summary>
		private void FilterAdapterOnCompoundFilterCreateSection(FilterSection section)
		{
			switch (section)
			{
				case FilterSection.Clear:
					cmbxCompoundFilter.DropDownItems.Clear();
					break;

				case FilterSection.BeforeUnsaved:
					cmbxCompoundFilter.DropDownItems.Add(new ToolStripSeparator());
					break;

				case FilterSection.UnsavedSection:
					cmbxCompoundFilter.DropDownItems.Add(unsavedCompoundFiltersMenuItem);
					unsavedCompoundFiltersMenuItem.DropDownItems.Clear();
					unsavedCompoundFiltersMenuItem.Enabled = filterAdapter.unsavedCompoundFilters.Count > 0;
					break;

				case FilterSection.AfterUnsaved:
					cmbxCompoundFilter.DropDownItems.Add(new ToolStripSeparator());
					FilterAdapterOnCompoundFilterAdded(Localizer.Str("New filter..."), null, false);
					break;
			}
		}

		/// <summary>
		/// A null description together with a null item yields a separator. Otherwise "&amp;" is
		/// doubled because a ToolStrip treats a single "&amp;" as a mnemonic marker, so "A &amp; B"
		/// would lose its ampersand. The item is checked when it equals the current compound
		/// filter, and unsaved filters go into the submenu.
		/// </summary>
		private void FilterAdapterOnCompoundFilterAdded(string description, CompoundFilter<T> item, bool isUnsaved)
		{
			if (description is null && item is null)
			{
				// There is no filter so add a separator instead
				cmbxCompoundFilter.DropDownItems.Add(new ToolStripSeparator());
			}
			else
			{
				var toolStripItem =
					new ToolStripMenuItem(description.Replace("&", "&&"), null,
						compoundFilterItem_Clicked);
				toolStripItem.Tag = item;
				toolStripItem.Image = item?.Icon;
				toolStripItem.Checked = item is not null &&
					item.Equals(filterAdapter.CurrentCompoundFilter);
				if (isUnsaved)
				{
					unsavedCompoundFiltersMenuItem.DropDownItems.Add(toolStripItem);
				}
				else
				{
					cmbxCompoundFilter.DropDownItems.Add(toolStripItem);
				}
			}
		}

		/// <summary>
		/// Runs later on the UI thread through ProgressUtils, rebuilding the compound list and then
		/// restoring its check marks.
		/// </summary>
		private void FilterAdapterOnAvaliableCompoundFiltersChanged()
		{
			ProgressUtils.InvokeLaterOnUIThread(() =>
			{
				filterAdapter.ReloadCompoundFilters();
				UpdateDropdownCheckedItems();
			});
		}

		/// <summary>
		/// A null Tag marks the "New filter..." entry; any other Tag is the CompoundFilter&lt;T&gt;
		/// to select.
		/// </summary>
		void compoundFilterItem_Clicked(object sender, EventArgs e)
		{
			var filterItem = (ToolStripMenuItem)sender;
			if (filterItem.Tag is null)
			{
				CreateCustomCompoundFilter();
			}
			else
			{
				var clickedFilter = (CompoundFilter<T>)filterItem.Tag;
				filterAdapter.SetCompoundFilter(clickedFilter, true);
			}
		}

 
		private void CmbxLocationFilter_DropDownOpening(object sender, EventArgs e)
		{
			// This reloads everything each time the user clicks on the dropdown.
			// We don't need to do this for compund filters because they get reloaded when ever
			// the project folder changes, which is the only time when they can go out of date.
			filterAdapter.ReloadLocationFilters();
		}

		/// <summary>
		/// Mirrors the compound section handler but ends with a "Choose..." entry. It also clears
		/// the unsaved submenu's check, which FilterAdapterOnLocationFilterAdded sets again if an
		/// unsaved item matches the current filter.
		/// </summary>
		private void FilterAdapterOnLocationFilterCreateSection(FilterSection section)
		{
			switch (section)
			{
				case FilterSection.Clear:
					cmbxLocationFilter.DropDownItems.Clear();
					break;

				case FilterSection.BeforeUnsaved:
					cmbxLocationFilter.DropDownItems.Add(new ToolStripSeparator());
					break;

				case FilterSection.UnsavedSection:
					cmbxLocationFilter.DropDownItems.Add(unsavedLocationFiltersMenuItem);
					unsavedLocationFiltersMenuItem.DropDownItems.Clear();
					unsavedLocationFiltersMenuItem.Enabled = filterAdapter.unsavedLocationFilters.Count > 0;
					// reset the current state of the unsaved items, since we are about to recreate them all.
					unsavedLocationFiltersMenuItem.Checked = false;
					break;

				case FilterSection.AfterUnsaved:
					cmbxLocationFilter.DropDownItems.Add(new ToolStripSeparator());
					FilterAdapterOnLocationFilterAdded(Localizer.Str("Choose..."), null, false);
					break;
			}
		}

		/// <summary>
		/// Unlike the compound version, a null description produces a text-less menu item rather
		/// than a separator. An unsaved item that is checked also checks its parent submenu, so the
		/// user can see the current filter sits inside it.
		/// </summary>
		private void FilterAdapterOnLocationFilterAdded(string description, LocationFilter<T> item,
			bool isUnsaved)
		{
			var toolStripItem = new ToolStripMenuItem(description?.Replace("&", "&&"),
				null, locationFilterItem_Clicked);
			toolStripItem.Tag = item;
			toolStripItem.Checked = item is not null && item.Equals(currentLocationFilter);

			if (isUnsaved)
			{
				unsavedLocationFiltersMenuItem.DropDownItems.Add(toolStripItem);
				if (toolStripItem.Checked)
				{
					unsavedLocationFiltersMenuItem.Checked = true;
				}
			}
			else
			{
				cmbxLocationFilter.DropDownItems.Add(toolStripItem);
			}
		}

		/// <summary>
		/// A null Tag marks the "Choose..." entry and opens the location dialog.
		/// </summary>
		void locationFilterItem_Clicked(object sender, EventArgs e)
		{
			var filterItem = (ToolStripMenuItem)sender;
			if (filterItem.Tag is null) // create a new filter
			{
				CreateCustomLocationFilter();
			}
			else
			{
				var clickedFilter = (LocationFilter<T>)filterItem.Tag;
				filterAdapter.SetLocationFilter(clickedFilter);
			}
		}

		/// <summary>
		/// The location dropdown is not re-checked here; its check marks are set when its items are
		/// rebuilt on opening.
		/// </summary>
		private void FilterAdapterOnFilterChanged()
		{
			ProgressUtils.InvokeLaterOnUIThread(() =>
			{
				UpdateButtonState();
				UpdateFilterDropdownsText();
				UpdateDropdownCheckedItems();
			});
		}

		private void BtnNextFilterOnMouseLeave(object sender, EventArgs eventArgs)
		{
			filterToolTip.Hide(btnNextFilter.Owner);
		}

		/// <summary>
		/// Previews the top of the forward stack without popping it. With an empty stack,
		/// ShowFilterTooltip shows the adapter's all-items description, placed at the button's
		/// bottom-left in its owner strip.
		/// </summary>
		private void BtnNextFilterOnMouseEnter(object sender, EventArgs eventArgs)
		{
			ShowFilterTooltip(filterAdapter.FilterForwardStack.Count > 0 ? filterAdapter.FilterForwardStack.Peek() : null, Localizer.Str("Next Filter Settings"), btnNextFilter.Owner,
				btnNextFilter.Bounds.Left, btnNextFilter.Bounds.Bottom);
		}

		/// <summary>
		/// Pushes the current pair onto the back stack, pops the forward stack and applies that
		/// pair. With an empty forward stack, the compound filter becomes a new empty
		/// CompoundFilter and the location filter is left as it is. A popped entry with a null
		/// location also keeps the current location: for an entry (X, null), the result is compound
		/// X with the old location.
		/// </summary>
		private void BtnNextFilterOnClick(object sender, EventArgs eventArgs)
		{
			filterToolTip.Hide(btnNextFilter.Owner);

			var compoundFilter = new CompoundFilter<T>(true, description: "");
			LocationFilter<T> locationFilter = null;
			if (filterAdapter.FilterForwardStack.Count > 0)
			{
				filterAdapter.FilterBackStack.Push(new FilterSettings<T>(currentCompoundFilter, currentLocationFilter));
				var next = filterAdapter.FilterForwardStack.Pop();
				compoundFilter = next.CompoundFilter;
				locationFilter = next.LocationFilter;
			}

			currentCompoundFilter = compoundFilter;
			if (locationFilter is not null)
			{
				currentLocationFilter = locationFilter;
			}
			// Re-evaluates the location filter against the adapter's current verse before the
			// change is announced.
			currentLocationFilter?.Update(filterAdapter.CurrentVerseRef, false);

			filterAdapter.OnFilterChanged();
		}

		private void BtnPrevFilterOnMouseLeave(object sender, EventArgs eventArgs)
		{
			filterToolTip.Hide(btnPrevFilter.Owner);
		}

		private void BtnPrevFilterOnMouseEnter(object sender, EventArgs eventArgs)
		{
			ShowFilterTooltip(filterAdapter.FilterBackStack.Count > 0 ? filterAdapter.FilterBackStack.Peek() : null, Localizer.Str("Previous Filter Settings"),
				btnPrevFilter.Owner, btnPrevFilter.Bounds.Left, btnPrevFilter.Bounds.Bottom);
		}

		/// <summary>
		/// Mirror of BtnNextFilterOnClick across the two stacks, except the location filter is
		/// always overwritten. For an entry (X, null), the result is compound X with no location
		/// filter; with an empty back stack, both filters are reset.
		/// </summary>
		private void BtnPrevFilterOnClick(object sender, EventArgs eventArgs)
		{
			filterToolTip.Hide(btnPrevFilter.Owner);

			var compoundFilter = new CompoundFilter<T>(true, description: "");
			LocationFilter<T> locationFilter = null;
			if (filterAdapter.FilterBackStack.Count > 0)
			{
				filterAdapter.FilterForwardStack.Push(new FilterSettings<T>(currentCompoundFilter, currentLocationFilter));
				var next = filterAdapter.FilterBackStack.Pop();
				compoundFilter = next.CompoundFilter;
				locationFilter = next.LocationFilter;
			}

			currentCompoundFilter = compoundFilter;
			currentLocationFilter = locationFilter;
			currentLocationFilter?.Update(filterAdapter.CurrentVerseRef, false);

			filterAdapter.OnFilterChanged();
		}


		/// <summary>
		/// Describes the current compound and location pair under the adapter's
		/// CompoundFiltersTooltip title.
		/// </summary>
		private void CmbxFilterOnMouseEnter(object sender, EventArgs eventArgs)
		{
			ShowFilterTooltip(new FilterSettings<T>(currentCompoundFilter, currentLocationFilter), filterAdapter.CompoundFiltersTooltip,
				cmbxCompoundFilter.Owner, cmbxCompoundFilter.Bounds.Left, cmbxCompoundFilter.Bounds.Bottom);
		}

		private void CmbxFilterOnMouseLeave(object sender, EventArgs eventArgs)
		{
			filterToolTip.Hide(cmbxCompoundFilter.Owner);
		}

		/// <summary>
		/// Null settings means "no filter" and shows AllItemsDescription. Otherwise the description
		/// is built from the settings' compound and location filters with the first argument true,
		/// while UpdateFilterDropdownsText passes false.
		/// </summary>
		private void ShowFilterTooltip(FilterSettings<T> settings, string toolTipHeader,
			IWin32Window owner, int x, int y)
		{
			filterToolTip.ToolTipTitle = toolTipHeader;
			filterToolTip.Show(settings == null ? filterAdapter.AllItemsDescription : filterAdapter.GetFilterDescription(true, settings.CompoundFilter, settings.LocationFilter),
				owner, x, y);
		}

		/// <summary>
		/// Updates the text in the DropDown boxes.
		/// </summary>
		private void UpdateFilterDropdownsText()
		{
			// With no location filter, the location caption is empty; both captions double "&" for
			// the same mnemonic reason as the menu items.
			cmbxCompoundFilter.Text = filterAdapter.GetFilterDescription(false, currentCompoundFilter).Replace("&", "&&");
			cmbxLocationFilter.Text = currentLocationFilter?.Description.Replace("&", "&&") ?? "";
		}

		/// <summary>
		/// Only the compound dropdown is re-checked here; the unsaved submenu is passed only when
		/// custom compound filters are allowed, because the field is null otherwise.
		/// </summary>
		private void UpdateDropdownCheckedItems()
		{
			UpdateDropdownCheckedItems(cmbxCompoundFilter, currentCompoundFilter,
				filterAdapter.AllowCustomCompoundFilters ? unsavedCompoundFiltersMenuItem : null);
		}

		/// <summary>
		/// Returns early without changing any marks when there is no current filter. Each top-level
		/// menu item is checked only if its Tag equals the current filter; separators are skipped
		/// by OfType. In the unsaved submenu, the parent is first unchecked and then checked again
		/// if any child matches.
		/// </summary>
		static void UpdateDropdownCheckedItems(ToolStripDropDownItem dropDown,
			IFilter<T> currentFilter, ToolStripMenuItem unsavedFilterMenuItem)
		{
			if (currentFilter is null)
			{
				return;
			}
			foreach (var menuItem in dropDown.DropDownItems.OfType<ToolStripMenuItem>())
			{
				menuItem.Checked = currentFilter.Equals(menuItem.Tag);
			}

			if (unsavedFilterMenuItem is null)
			{
				return;
			}
			unsavedFilterMenuItem.Checked = false;
			foreach (var menuItem in unsavedFilterMenuItem.DropDownItems.OfType<ToolStripMenuItem>())
			{
				if (!currentFilter.Equals(menuItem.Tag))
				{
					menuItem.Checked = false;
					continue;
				}

				menuItem.Checked = true;
				unsavedFilterMenuItem.Checked = true;
			}
		}

		/// <summary>
		/// Returns without showing anything when the adapter has no current verse. The dialog uses
		/// the first project and the first location filter manager, and is seeded with the current
		/// filter's state. It receives the current verse only when verse-range filters are allowed,
		/// and a default VerseRef otherwise.
		/// </summary>
		private void CreateCustomLocationFilter()
		{
			var currentReference = filterAdapter.CurrentVerseRef;
			if (currentReference.IsDefault)
			{
				return;
			}

			var projectSet = filterAdapter.scrTexts[0];
			var filterManager = filterAdapter.locationFilterManagers[0];
			using var locationFilterForm = new LocationFilterForm(projectSet, filterManager,
				filterAdapter.AllowVerseRangeFilters ? filterAdapter.CurrentVerseRef : default(SIL.Scripture.VerseRef),
				currentLocationFilter?.FilterState, filterAdapter.AllowPriorityFilters, filterAdapter.AvailableBooks)
			{
				HelpText = filterAdapter.HelpText,
			};

			if (locationFilterForm.ShowDialog() != DialogResult.OK)
			{
				return;
			}

			// An unsaved result gets a blank description and is added to the unsaved list once,
			// since Contains prevents duplicates; the chosen filter is then converted and selected
			// whether or not it was saved.
			var customLocationFilter = locationFilterForm.SelectedFilter;
			if (locationFilterForm.CurrentFilterSaved == false)
			{
				// Since the filter is not saved, make sure the description is empty so that the
				// UI doesn't try displaying it.
				customLocationFilter.Description = "";
				// Also add it to the unsaved filters, so we can display it in the dropdown.
				if (!filterAdapter.unsavedLocationFilters.Contains(customLocationFilter))
				{
					filterAdapter.unsavedLocationFilters.Add(customLocationFilter);
				}
			}
			filterAdapter.SetLocationFilter(filterAdapter.ConvertToLocationFilter(customLocationFilter));
		}

		/// <summary>
		/// Edits a copy of the current compound filter. The copy's description comes from
		/// CustomDescription, or is blank when that is null or empty. A factory filter keeps its
		/// factory flag but always gets a blank description.
		/// </summary>
		private void CreateCustomCompoundFilter()
		{
			var filterCopy = filterAdapter.ConvertFromFilter(currentCompoundFilter);
			if (string.IsNullOrEmpty(currentCompoundFilter.CustomDescription))
			{
				filterCopy.Description = ""; // Can't us EmptyFilter, since that is a separate singleton.
			}
			else
			{
				filterCopy.Description = currentCompoundFilter.CustomDescription;
			}

			if (currentCompoundFilter.IsFactoryFilter)
			{
				filterCopy.IsFactoryFilter = true;
				filterCopy.Description = "";
			}

			using (var defineFilterForm = filterAdapter.GetDefineFilterForm(
				filterAdapter.compoundFilterManagers, filterCopy))
			{
				// The list is reloaded on both OK and cancel. On OK the reload happens before
				// selection, so the rebuilt menu already contains a newly added unsaved filter
				// when it is selected and checked.
				if (defineFilterForm.ShowDialog() == DialogResultAdapter.OK)
				{
					var customFilter = defineFilterForm.SelectedFilter;
					if (!defineFilterForm.CurrentFilterSaved)
					{
						// Since the filter is not saved, make sure the description is empty so that the
						// UI doesn't try displaying it.
						customFilter.Description = "";
						// Also add it to the unsaved filters, so we can display it in the dropdown.
						if (!filterAdapter.unsavedCompoundFilters.Contains(customFilter))
						{
							filterAdapter.unsavedCompoundFilters.Add(customFilter);
						}
					}
					filterAdapter.ReloadCompoundFilters();
					filterAdapter.SetCompoundFilter(filterAdapter.ConvertToFilter(customFilter), true);
				}
				else
				{
					filterAdapter.ReloadCompoundFilters();
				}
			}
		}

		/// <summary>
		/// Both buttons are assigned together in the five-argument constructor, so checking one is
		/// enough; each is enabled only while its stack is non-empty.
		/// </summary>
		private void UpdateButtonState()
		{
			if (btnPrevFilter is not null)
			{
				btnPrevFilter.Enabled = filterAdapter.FilterBackStack.Count > 0;
				btnNextFilter.Enabled = filterAdapter.FilterForwardStack.Count > 0;
			}
		}

		/// <summary>
		/// No local copy is kept, so a change made to the adapter's current filter elsewhere is
		/// seen here at once.
		/// </summary>
		private CompoundFilter<T> currentCompoundFilter
		{
			get => filterAdapter.CurrentCompoundFilter;
			set => filterAdapter.CurrentCompoundFilter = value;
		}

		private LocationFilter<T> currentLocationFilter
		{
			get => filterAdapter.CurrentLocationFilter;
			set => filterAdapter.CurrentLocationFilter = value;
		}
	}
}
