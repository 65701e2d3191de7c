// Replacement of outside code: the filters of item lists (a compound filter of parts, and a filter of
// locations), written from the callers in this repo (002 TermFilterSelectionAdapter and its filters).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using SIL.Scripture;

// The adapters of 002 override the members that are protected internal here, as protected internal.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ParatextInternalShared")]
// and 005's filter screens call them.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ParatextBase")]

namespace Paratext.Data.Filters
{
	/// <summary>Where the entries of a filter list are being built: cleared, the separators around the unsaved filters, their menu.</summary>
	public enum FilterSection
	{
		Clear,
		BeforeUnsaved,
		UnsavedSection,
		AfterUnsaved,
	}

	/// <summary>A filter of items of type T (a compound or a location filter).</summary>
	public interface IFilter<T>
	{
	}

	/// <summary>One part of a compound filter (e.g. a text search); the parts are the callers' own classes.</summary>
	public abstract class FilterComponent<T>
	{
	}

	/// <summary>A filter made of parts that all must accept an item.</summary>
	public class CompoundFilter<T> : IFilter<T>
	{
		private readonly List<FilterComponent<T>> components;

		/// <param name="isFactoryFilter">one of the filters the list comes with (not defined by the user)</param>
		/// <param name="icon">the image shown beside the filter's name</param>
		/// <param name="description">the filter's name ("" for an unnamed filter)</param>
		public CompoundFilter(bool isFactoryFilter, Image icon = null, string description = "", params FilterComponent<T>[] components)
			: this(isFactoryFilter, icon, description, components.ToList())
		{
		}

		public CompoundFilter(bool isFactoryFilter, Image icon, string description, List<FilterComponent<T>> components)
		{
			IsFactoryFilter = isFactoryFilter;
			Icon = icon;
			CustomDescription = description ?? "";
			this.components = components.Where(c => c != null).ToList();
		}

		public bool IsFactoryFilter { get; }
		public Image Icon { get; }
		/// <summary>The name given to the filter ("" when it has none).</summary>
		public string CustomDescription { get; }
		public string Description => CustomDescription;

		/// <summary>The parts of the filter, in order.</summary>
		public IEnumerable<FilterComponent<T>> ActiveFilters => components;

		/// <summary>The first part of the given kind, or null.</summary>
		public F GetFilterComponent<F>() where F : FilterComponent<T> => components.OfType<F>().FirstOrDefault();

		/// <summary>The same filter with the parts of kind F replaced by the given part (only removed when it is null).</summary>
		internal CompoundFilter<T> WithComponent<F>(F component) where F : FilterComponent<T>
		{
			var parts = components.Where(c => !(c is F)).ToList();
			if (component != null)
				parts.Add(component);
			return new CompoundFilter<T>(false, null, "", parts);
		}

		public override string ToString() => Description;
	}

	/// <summary>A filter of the verses an item is at: this one accepts every verse.</summary>
	public class LocationFilter<T> : IFilter<T>
	{
		public virtual string Description => "All verses";

		public virtual bool AcceptReference(VerseRef verseRef) => true;

		/// <summary>The filter as it is saved.</summary>
		public virtual CustomLocationFilter FilterState => new CustomLocationFilter { Description = Description };

		/// <summary>Anchors a filter of verses near the current one there (the verses of this one stay the same).</summary>
		public virtual void Update(VerseRef currentVerse, bool force)
		{
		}
	}

	/// <summary>Accepts the verses from the first to the last reference (given as BBBCCCVVV numbers).</summary>
	public class VerseRangeFilter<T> : LocationFilter<T>
	{
		public VerseRangeFilter(int firstReferenceBBBCCCVVV, int lastReferenceBBBCCCVVV)
		{
			FirstReferenceBBBCCCVVV = firstReferenceBBBCCCVVV;
			LastReferenceBBBCCCVVV = lastReferenceBBBCCCVVV;
		}

		public int FirstReferenceBBBCCCVVV { get; }
		public int LastReferenceBBBCCCVVV { get; }

		public override string Description => new VerseRef(FirstReferenceBBBCCCVVV) + "-" + new VerseRef(LastReferenceBBBCCCVVV);

		public override bool AcceptReference(VerseRef verseRef) =>
			verseRef.BBBCCCVVV >= FirstReferenceBBBCCCVVV && verseRef.BBBCCCVVV <= LastReferenceBBBCCCVVV;

		public override CustomLocationFilter FilterState => new CustomLocationFilter
			{ Description = Description, FirstReferenceBBBCCCVVV = FirstReferenceBBBCCCVVV, LastReferenceBBBCCCVVV = LastReferenceBBBCCCVVV };
	}

	/// <summary>The compound and location filters in use at one time.</summary>
	public class FilterSettings<T>
	{
		public FilterSettings(CompoundFilter<T> compoundFilter, LocationFilter<T> locationFilter)
		{
			CompoundFilter = compoundFilter;
			LocationFilter = locationFilter;
		}

		public CompoundFilter<T> CompoundFilter { get; }
		public LocationFilter<T> LocationFilter { get; }
	}

	/// <summary>A setting of a saved filter (e.g. the text searched for).</summary>
	public class FilterSetting
	{
		public FilterSetting(string name, string value)
		{
			Name = name;
			Value = value;
		}

		public string Name { get; }
		public string Value { get; }
	}

	/// <summary>A compound filter as it is saved: its name and settings.</summary>
	public class CustomCompoundFilter
	{
		public string Description { get; set; } = "";
		public List<FilterSetting> Settings { get; } = new List<FilterSetting>();
		/// <summary>Made from one of the filters the list comes with.</summary>
		public bool IsFactoryFilter { get; set; }
	}

	/// <summary>A location filter as it is saved: its name and verses (BBBCCCVVV numbers; 0 and 0 for all verses).</summary>
	public class CustomLocationFilter
	{
		public string Description { get; set; } = "";
		public int FirstReferenceBBBCCCVVV { get; set; }
		public int LastReferenceBBBCCCVVV { get; set; }
	}

	/// <summary>Keeps the saved filters of one kind.</summary>
	public class CustomFilterManager<T>
	{
		public List<T> Filters { get; } = new List<T>();
	}

	/// <summary>What the user did with a dialog, for code that shows dialogs through an interface.</summary>
	public enum DialogResultAdapter
	{
		None,
		OK,
		Cancel,
	}

	/// <summary>The screen on which the user defines a filter.</summary>
	public interface IDefineFilterForm : IDisposable
	{
		DialogResultAdapter ShowDialog();
		CustomCompoundFilter SelectedFilter { get; }
		/// <summary>Whether the user saved the filter (else it is an unsaved one).</summary>
		bool CurrentFilterSaved { get; }
	}

	/// <summary>
	/// Joins a list of items to its filters: the current compound filter and location filter, the filters the
	/// user may choose from (the factory ones, the saved and the unsaved ones), the history of filters used, and
	/// what the list's kind of items tells about them (their verses and project). The lists of filters are
	/// given to the screen through the events raised by ReloadCompoundFilters and ReloadLocationFilters.
	/// </summary>
	public abstract class FilterSelectionAdapter<T> : IDisposable
	{
		/// <summary>The projects whose items are listed.</summary>
		public readonly List<ScrText> scrTexts;
		public readonly List<CustomCompoundFilter> unsavedCompoundFilters = new List<CustomCompoundFilter>();
		public readonly List<CustomLocationFilter> unsavedLocationFilters = new List<CustomLocationFilter>();
		public readonly List<CustomFilterManager<CustomCompoundFilter>> compoundFilterManagers =
			new List<CustomFilterManager<CustomCompoundFilter>> { new CustomFilterManager<CustomCompoundFilter>() };
		public readonly List<CustomFilterManager<CustomLocationFilter>> locationFilterManagers =
			new List<CustomFilterManager<CustomLocationFilter>> { new CustomFilterManager<CustomLocationFilter>() };

		protected FilterSelectionAdapter(ScrText scrText) : this(new List<ScrText> { scrText })
		{
		}

		protected FilterSelectionAdapter(List<ScrText> scrTexts)
		{
			this.scrTexts = scrTexts;
		}

		public event Action FilterChanged;
		public event Action AvaliableCompoundFiltersChanged;
		public event Action<FilterSection> CompoundFilterCreateSection;
		public event Action<FilterSection> LocationFilterCreateSection;
		/// <summary>A filter for the list: its description, the filter (null: a separator), whether it is unsaved.</summary>
		public event Action<string, CompoundFilter<T>, bool> CompoundFilterAdded;
		public event Action<string, LocationFilter<T>, bool> LocationFilterAdded;

		public CompoundFilter<T> CompoundFilter { get; set; } = new CompoundFilter<T>(true);

		public LocationFilter<T> LocationFilter { get; set; } = new LocationFilter<T>();

		public CompoundFilter<T> CurrentCompoundFilter
		{
			get => CompoundFilter;
			set => CompoundFilter = value;
		}

		public LocationFilter<T> CurrentLocationFilter
		{
			get => LocationFilter;
			set => LocationFilter = value;
		}

		public bool AllowCustomCompoundFilters { get; set; } = true;
		public bool AllowVerseRangeFilters { get; set; } = true;
		public bool AllowPriorityFilters { get; set; }
		public string HelpText { get; set; } = "";

		/// <summary>The verse the list is at (location filters near it are anchored there).</summary>
		public VerseRef CurrentVerseRef { get; set; }

		/// <summary>The books of the first project.</summary>
		public BookSet AvailableBooks => scrTexts[0].Settings.BooksPresentSet;

		/// <summary>The filters in use before, latest on top (for going back), and those gone back from.</summary>
		public Stack<FilterSettings<T>> FilterBackStack { get; } = new Stack<FilterSettings<T>>();
		public Stack<FilterSettings<T>> FilterForwardStack { get; } = new Stack<FilterSettings<T>>();

		public void OnFilterChanged() => FilterChanged?.Invoke();

		/// <summary>Tells the screen that the filters to choose from changed (e.g. saved ones were added).</summary>
		protected void OnAvailableCompoundFiltersChanged() => AvaliableCompoundFiltersChanged?.Invoke();

		/// <summary>Makes the filter current; with addToHistory, the filters in use until now can be gone back to.</summary>
		public void SetCompoundFilter(CompoundFilter<T> filter, bool addToHistory)
		{
			if (addToHistory)
				PushHistory();
			CompoundFilter = filter;
			OnFilterChanged();
		}

		/// <summary>Makes the location filter current (anchored at the current verse); the filters in use until now can be gone back to.</summary>
		public void SetLocationFilter(LocationFilter<T> filter)
		{
			PushHistory();
			LocationFilter = filter;
			LocationFilter.Update(CurrentVerseRef, false);
			OnFilterChanged();
		}

		private void PushHistory()
		{
			FilterBackStack.Push(new FilterSettings<T>(CompoundFilter, LocationFilter));
			FilterForwardStack.Clear();
		}

		/// <summary>Replaces the current filter's parts of kind F by the given part (a null part only removes them).</summary>
		public void UpdateFilter<F>(F component) where F : FilterComponent<T>
		{
			CompoundFilter = CompoundFilter.WithComponent(component);
			OnFilterChanged();
		}

		/// <summary>
		/// Lists the compound filters to choose from: the factory filters, then (after a separator) the saved ones,
		/// then the unsaved ones in their own section.
		/// </summary>
		public void ReloadCompoundFilters()
		{
			CompoundFilterCreateSection?.Invoke(FilterSection.Clear);
			foreach (var filter in GetFactoryFilters())
				CompoundFilterAdded?.Invoke(GetFilterDescription(false, filter), filter, false);
			var saved = compoundFilterManagers.SelectMany(m => m.Filters).ToList();
			if (saved.Count > 0)
				CompoundFilterAdded?.Invoke(null, null, false);
			foreach (var filter in saved)
				CompoundFilterAdded?.Invoke(filter.Description, ConvertToFilter(filter), false);
			if (!AllowCustomCompoundFilters)
				return;
			CompoundFilterCreateSection?.Invoke(FilterSection.BeforeUnsaved);
			CompoundFilterCreateSection?.Invoke(FilterSection.UnsavedSection);
			foreach (var filter in unsavedCompoundFilters)
				CompoundFilterAdded?.Invoke(GetFilterDescription(false, ConvertToFilter(filter)), ConvertToFilter(filter), true);
			CompoundFilterCreateSection?.Invoke(FilterSection.AfterUnsaved);
		}

		/// <summary>Lists the location filters to choose from: all verses, the saved ones, then the unsaved ones.</summary>
		public void ReloadLocationFilters()
		{
			LocationFilterCreateSection?.Invoke(FilterSection.Clear);
			var all = new LocationFilter<T>();
			LocationFilterAdded?.Invoke(all.Description, all, false);
			foreach (var filter in locationFilterManagers.SelectMany(m => m.Filters))
				LocationFilterAdded?.Invoke(filter.Description, ConvertToLocationFilter(filter), false);
			LocationFilterCreateSection?.Invoke(FilterSection.BeforeUnsaved);
			LocationFilterCreateSection?.Invoke(FilterSection.UnsavedSection);
			foreach (var filter in unsavedLocationFilters)
			{
				var locationFilter = ConvertToLocationFilter(filter);
				LocationFilterAdded?.Invoke(locationFilter.Description, locationFilter, true);
			}
			LocationFilterCreateSection?.Invoke(FilterSection.AfterUnsaved);
		}

		/// <summary>
		/// The description of filters: the compound filter's name (the description of all items when it has none),
		/// followed by the location filter's when one is given.
		/// </summary>
		public string GetFilterDescription(bool includeLocation, CompoundFilter<T> compoundFilter, LocationFilter<T> locationFilter = null)
		{
			string description = string.IsNullOrEmpty(compoundFilter?.Description) ? AllItemsDescription : compoundFilter.Description;
			if (includeLocation && !string.IsNullOrEmpty(locationFilter?.Description))
				description += ", " + locationFilter.Description;
			return description;
		}

		/// <summary>The location filter a saved one stands for: its verse range, or all verses.</summary>
		public LocationFilter<T> ConvertToLocationFilter(CustomLocationFilter filter) =>
			filter == null || filter.FirstReferenceBBBCCCVVV == 0 && filter.LastReferenceBBBCCCVVV == 0
				? new LocationFilter<T>()
				: new VerseRangeFilter<T>(filter.FirstReferenceBBBCCCVVV, filter.LastReferenceBBBCCCVVV);

		/// <summary>Lets go of the screen's handlers.</summary>
		public virtual void Dispose()
		{
			FilterChanged = null;
			AvaliableCompoundFiltersChanged = null;
			CompoundFilterCreateSection = null;
			LocationFilterCreateSection = null;
			CompoundFilterAdded = null;
			LocationFilterAdded = null;
		}

		protected internal abstract string AllItemsDescription { get; }
		protected internal abstract string CompoundFiltersTooltip { get; }
		protected abstract string CompoundFilterAdapterKey { get; }
		protected abstract IEnumerable<VerseRef> GetRefForItem(T item);
		protected abstract string GetScrTextNameForItem(T item);
		protected internal abstract CompoundFilter<T> ConvertToFilter(CustomCompoundFilter filter);
		protected internal abstract CustomCompoundFilter ConvertFromFilter(CompoundFilter<T> filter);
		protected abstract IEnumerable<CompoundFilter<T>> GetFactoryFilters();
		protected internal abstract IDefineFilterForm GetDefineFilterForm(IEnumerable<CustomFilterManager<CustomCompoundFilter>> filterManagers,
			CustomCompoundFilter filterState);
	}
}
