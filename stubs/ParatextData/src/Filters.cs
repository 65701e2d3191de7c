// Replacement of outside code: the filters of item lists (a compound filter of parts, and a filter of
// locations), written from the callers in this repo (002 TermFilterSelectionAdapter and its filters).
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using SIL.Scripture;

// The adapters of 002 override the members that are protected internal here, as protected internal.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ParatextInternalShared")]

namespace Paratext.Data.Filters
{
	/// <summary>One part of a compound filter (e.g. a text search); the parts are the callers' own classes.</summary>
	public abstract class FilterComponent<T>
	{
	}

	/// <summary>A filter made of parts that all must accept an item.</summary>
	public class CompoundFilter<T>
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
	public class LocationFilter<T>
	{
		public virtual string Description => "";

		public virtual bool AcceptReference(VerseRef verseRef) => true;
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
	}

	/// <summary>Keeps the saved filters of one kind.</summary>
	public class CustomFilterManager<T>
	{
	}

	/// <summary>The screen on which the user defines a filter.</summary>
	public interface IDefineFilterForm
	{
	}

	/// <summary>
	/// Joins a list of items to its filters: the current compound filter and location filter, and what the
	/// list's kind of items tells about them (their verses and project).
	/// </summary>
	public abstract class FilterSelectionAdapter<T>
	{
		/// <summary>The projects whose items are listed.</summary>
		public readonly List<ScrText> scrTexts;

		protected FilterSelectionAdapter(ScrText scrText) : this(new List<ScrText> { scrText })
		{
		}

		protected FilterSelectionAdapter(List<ScrText> scrTexts)
		{
			this.scrTexts = scrTexts;
		}

		public CompoundFilter<T> CompoundFilter { get; set; } = new CompoundFilter<T>(true);

		public LocationFilter<T> LocationFilter { get; set; } = new LocationFilter<T>();

		/// <summary>The filters in use before, latest on top (for going back), and those gone back from.</summary>
		public Stack<FilterSettings<T>> FilterBackStack { get; } = new Stack<FilterSettings<T>>();
		public Stack<FilterSettings<T>> FilterForwardStack { get; } = new Stack<FilterSettings<T>>();

		/// <summary>Makes the filter current; with addToHistory, the filters in use until now can be gone back to.</summary>
		public void SetCompoundFilter(CompoundFilter<T> filter, bool addToHistory)
		{
			if (addToHistory)
			{
				FilterBackStack.Push(new FilterSettings<T>(CompoundFilter, LocationFilter));
				FilterForwardStack.Clear();
			}
			CompoundFilter = filter;
		}

		/// <summary>Replaces the current filter's parts of kind F by the given part (a null part only removes them).</summary>
		public void UpdateFilter<F>(F component) where F : FilterComponent<T>
		{
			CompoundFilter = CompoundFilter.WithComponent(component);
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
