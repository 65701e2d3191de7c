/*
 * Connects the generic filter-selection machinery to a list of terms for one project. Every
 * compound filter it builds starts with a TermProjectBookFilter and may add one or more other
 * components. Saved custom filters are stored as FilterSetting name/value pairs under the key
 * constants, and ConvertToFilter and ConvertFromFilter map between those settings and filter
 * components in both directions. GetReloadState decides how much to reload after a write.
 * AcceptOccurrenceReference runs the active components in order and applies the location filter
 * last. Each active component is cast to DravilixlTermsFilter when iterated, so a component of any
 * other type throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Filters;
using Paratext.Data.Terms;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.InternalShared.Terms.Filters
{
	/// <summary>
	/// This class adapts the <see cref="CompoundFilter{T}"/> functionality in the Data assembly to the
	/// Dravilixl Terms and Renderings word list.
	/// </summary>
	public class TermFilterSelectionAdapter : FilterSelectionAdapter<Term>
	{
		/// <summary>
		/// These keys are the setting names written by ConvertFromFilter and read by
		/// ConvertToFilter; renaming one breaks filters that were already saved.
		/// </summary>
		public const string textFilterKey = "textFilter";
		public const string categoriesKey = "categories";
		public const string domainsKey = "domains";
		public const string hideUntranslatedKey = "hideUntranslated";
		public const string termsWithGlossaryEntriesKey = "termsWithGlossaryEntries";
		public const string termsWithNotesKey = "termsWithNotes";
		public const string missingRenderingsKey = "missingRenderings";
		public const string deniedRenderingsKey = "deniedRenderings";
		public const string guessedRenderingsKey = "guessedRenderings";
		public const string unresolvedDiscussionNotesKey = "unresolvedDiscussionNotes";
		public const string unreadDiscussionNotesKey = "unreadDiscussionNotes";

		private readonly string scrTextName;
		/// <summary>
		/// Factory for the filter-definition form; it may be null, in which case
		/// GetDefineFilterForm returns null.
		/// </summary>
		private readonly Func<LocationFilter<Term>, IEnumerable<CustomFilterManager<CustomCompoundFilter>>, CustomCompoundFilter, IDefineFilterForm> _createFilterForm;

		public TermFilterSelectionAdapter(ScrText scrText,
			Func<LocationFilter<Term>, IEnumerable<CustomFilterManager<CustomCompoundFilter>>, CustomCompoundFilter, IDefineFilterForm> createFilterForm)
			: base(scrText)
		{
			_createFilterForm = createFilterForm;
			scrTextName = scrText.Name;
			// Starts with the same filter as the All factory filter: only the project book
			// component and an empty description.
			SetCompoundFilter(new CompoundFilter<Term>(true, null, "", new TermProjectBookFilter()), false);
		}

		public TermFilterSelectionAdapter(ScrText scrText,
			Func<LocationFilter<Term>, IEnumerable<CustomFilterManager<CustomCompoundFilter>>, CustomCompoundFilter, IDefineFilterForm> createFilterForm,
			LocationFilter<Term> initialLocationFilter)
			: base(new List<ScrText> { scrText })
		{
			_createFilterForm = createFilterForm;
			scrTextName = scrText.Name;
			if (initialLocationFilter != null)
				LocationFilter = initialLocationFilter;
			SetCompoundFilter(new CompoundFilter<Term>(true, null, "", new TermProjectBookFilter()), false);
		}

		public string FilterText
		{
			get
			{
				FindTextFilter ft = CompoundFilter.GetFilterComponent<FindTextFilter>();
				// Returns "" when the current filter has no text component.
				return (ft == null) ? "" : ft.FilterText;
			}
		}

		public TextFilterType TextFilterType
		{
			get
			{
				FindTextFilter ft = CompoundFilter.GetFilterComponent<FindTextFilter>();
				// Defaults to Gloss when no text component exists.
				return (ft == null) ? TextFilterType.Gloss : ft.FilterTextType;
			}
		}

		public TermsFactoryFilterType FactoryFilterType
		{
			// Write-only property: replaces the whole compound filter with one of the built-in
			// factory filters.
			set { CompoundFilter = CreateCompoundFilter(value); }
		}

		/// <summary>
		/// True when a missing- or denied-renderings component is present, since those depend on
		/// rendering counts.
		/// </summary>
		public bool CurrentFilterDependsOnUpdatedCounts => CompoundFilter.GetFilterComponent<MissingRenderingsFilter>() != null ||
				CompoundFilter.GetFilterComponent<DeniedRenderingsFilter>() != null;

		public bool FilteringByMissingRenderings => CompoundFilter.GetFilterComponent<MissingRenderingsFilter>() != null;

		public bool FilteringByDeniedRenderings => CompoundFilter.GetFilterComponent<DeniedRenderingsFilter>() != null;

		/// <summary>
		/// Checks run in order, and an earlier match returns before later checks run. A glossary
		/// change clears caches but forces a full reload only for a Glossary text search; otherwise
		/// control falls through to the verse-range check.
		/// </summary>
		public ReloadState GetReloadState(TermRenderings renderings, WriteScope writeScope, out bool clearCaches)
		{
			clearCaches = false;
			// A change in the terms will trigger a full re-evaluation.
			if (renderings != null && writeScope.Overlaps(renderings.WriteScope))
			{
				clearCaches = true;
				return ReloadState.FullReload;
			}
			// A change in the glossary will trigger a full re-evaluation.
			var verseRef = new VerseRef(Canon.BookIdToNumber("GLO", true), 1, 1,
				scrTexts[0].Settings.Versification);
			if (writeScope.OverlapsVerseRange(scrTextName, verseRef, verseRef))
			{
				clearCaches = true;
				if (TextFilterType == TextFilterType.Glossary)
					return ReloadState.FullReload;
			}
			// Changes within a specific verse range can affect the cached counts, which depend on
			// the translations. Full reload if the translations are being used in the filter.
			var verseRangeFilter = LocationFilter as VerseRangeFilter<Term>;
			// A location filter that is not a VerseRangeFilter is treated as overlapping every
			// write, so caches are always cleared in that case.
			if (verseRangeFilter == null ||
				writeScope.OverlapsVerseRange(scrTextName,
					new VerseRef(verseRangeFilter.FirstReferenceBBBCCCVVV, scrTexts[0].Settings.Versification),
					new VerseRef(verseRangeFilter.LastReferenceBBBCCCVVV, scrTexts[0].Settings.Versification)))
			{
				clearCaches = true;
				// Full reload only when a TranslatedVersesFilter is present; otherwise cached data
				// is just invalidated.
				return (CompoundFilter.GetFilterComponent<TranslatedVersesFilter>() != null) ? ReloadState.FullReload : ReloadState.InvalidateOnly;
			}
			return ReloadState.None;
		}

		public void UpdateTextFilter(string searchText, TextFilterType searchType)
		{
			// Null or empty search text passes null to UpdateFilter instead of a FindTextFilter.
			UpdateFilter(string.IsNullOrEmpty(searchText) ? null : new FindTextFilter(searchText, searchType, scrTextName));
		}

		public void InitializeFilters(DravilixlTermTextProvider textProvider, IRenderingCountsProvider countProvider, DravilixlTerms BTlist)
		{
			// Passes the first project and the providers to each active component.
			foreach (DravilixlTermsFilter filter in CompoundFilter.ActiveFilters)
				filter.Initialize(scrTexts[0], textProvider, countProvider, BTlist);
		}

		/// <summary>
		/// We have decided that these filter properties will remain persistent during the session,
		/// so we set up this method for cache clearing.
		/// </summary>
		public void ClearCachedData()
		{
			foreach (DravilixlTermsFilter filter in CompoundFilter.ActiveFilters)
				filter.ClearCachedData();
		}

		public virtual OccurrenceAcceptanceState AcceptOccurrenceReference(VerseRef occurrenceRef)
		{
			// Check for individual constraints.
			foreach (DravilixlTermsFilter filter in CompoundFilter.ActiveFilters)
			{
				// The first component that does not accept decides the result, so the order of the
				// components determines which state is reported.
				OccurrenceAcceptanceState ocState = filter.AcceptOccurrenceReference(occurrenceRef);
				if (ocState != OccurrenceAcceptanceState.Accepted)
					return ocState;
			}
			// The location check runs only after every component has accepted.
			return LocationFilter.AcceptReference(occurrenceRef) ? OccurrenceAcceptanceState.Accepted : OccurrenceAcceptanceState.OutsideVerseRange;
		}

		/// <summary>
		/// This should only be called when we don't have an occurrenceRef in hand, but are concerned about
		/// whether other filter criteria will match. In other words it is equivalent to calling
		/// AcceptOccurrenceReference with an occurrence for which LocationFilter.AcceptReference returns true.
		/// </summary>
		public bool AcceptOccurrenceState(bool found, bool denied)
		{
			foreach (DravilixlTermsFilter filter in CompoundFilter.ActiveFilters)
			{
				// With no active components this returns true.
				if (!filter.AcceptOccurrenceState(found, denied))
					return false;
			}
			return true;
		}

		public void SetCategoryToProperNames()
		{
			UpdateFilter(new CategoryFilter(new [] { "PN" }));
		}

		public void SetCategoryToNonProperNames()
		{
			// Replaces the category component with a fixed list of seven codes that does not
			// include "PN".
			UpdateFilter(new CategoryFilter(new [] { "AT", "BE", "FA", "FL", "MI", "RE", "RI" }));
		}

		protected internal override string AllItemsDescription => Localizer.Str("All terms");

		protected override string CompoundFilterAdapterKey => "Terms";

		protected internal override string CompoundFiltersTooltip => "Current Dravilixl Terms Filter";

		protected override IEnumerable<VerseRef> GetRefForItem(Term item)
		{
			// Term references are moved into the project's versification so that the location
			// filter compares references in one scheme.
			return item.VerseRefs().Select(ChangeToProjectVersification);
		}

		protected override string GetScrTextNameForItem(Term item)
		{
			return scrTextName;
		}

		protected internal override CompoundFilter<Term> ConvertToFilter(CustomCompoundFilter filter)
		{
			// The book component is always added first and is never written out by
			// ConvertFromFilter.
			var filterParts = new List<FilterComponent<Term>> { new TermProjectBookFilter() };
			foreach (FilterSetting setting in filter.Settings)
			{
				switch (setting.Name)
				{
					case textFilterKey:
						// The value has the form text|type, as written by CreateTextSetting; an
						// empty text part drops the text component entirely.
						var parts = setting.Value.Split('|');
						if (string.IsNullOrEmpty(parts[0]))
							continue;
						filterParts.Add(new FindTextFilter(parts[0], EnumUtils.ParseString<TextFilterType>(parts[1]), scrTextName));
						break;
					case categoriesKey:
						// Comma-separated list, for example "PN,AT" gives two category codes.
						filterParts.Add(new CategoryFilter(setting.Value.Split(',')));
						break;
					case domainsKey:
						filterParts.Add(new SemanticDomainFilter(setting.Value.Split(',')));
						break;
					case hideUntranslatedKey:
						// The remaining keys are flags: their presence alone adds the component
						// and the value is ignored. Unknown keys are skipped.
						filterParts.Add(new TranslatedVersesFilter());
						break;
					case termsWithGlossaryEntriesKey:
						filterParts.Add(new GlossaryFilter());
						break;
					case termsWithNotesKey:
						filterParts.Add(new NotesFilter());
						break;
					case missingRenderingsKey:
						filterParts.Add(new MissingRenderingsFilter());
						break;
					case deniedRenderingsKey:
						filterParts.Add(new DeniedRenderingsFilter());
						break;
					case guessedRenderingsKey:
						filterParts.Add(new GuessedRenderingsFilter());
						break;
					case unresolvedDiscussionNotesKey:
						filterParts.Add(new UnresolvedDiscussionNotesFilter());
						break;
					case unreadDiscussionNotesKey:
						filterParts.Add(new UnreadDiscussionNotesFilter());
						break;
				}
			}

			return new CompoundFilter<Term>(false, null, filter.Description, filterParts);
		}

		protected internal override CustomCompoundFilter ConvertFromFilter(CompoundFilter<Term> filter)
		{
			// Writes one setting per component type found; flag components are saved with an empty
			// value.
			var customCompoundFilter = new CustomCompoundFilter { Description = filter.Description };
			var findTextFilter = filter.GetFilterComponent<FindTextFilter>();
			if (findTextFilter != null)
				customCompoundFilter.Settings.Add(CreateTextSetting(findTextFilter.FilterText, findTextFilter.FilterTextType));
			var categoryFilter = filter.GetFilterComponent<CategoryFilter>();
			if (categoryFilter != null)
				customCompoundFilter.Settings.Add(CreateCategorySetting(categoryFilter.Categories));
			var domainFilter = filter.GetFilterComponent<SemanticDomainFilter>();
			if (domainFilter != null)
				customCompoundFilter.Settings.Add(CreateDomainSetting(domainFilter.Domains));
			if (filter.GetFilterComponent<TranslatedVersesFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(hideUntranslatedKey, ""));
			if (filter.GetFilterComponent<GlossaryFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(termsWithGlossaryEntriesKey, ""));
			if (filter.GetFilterComponent<NotesFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(termsWithNotesKey, ""));
			if (filter.GetFilterComponent<MissingRenderingsFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(missingRenderingsKey, ""));
			if (filter.GetFilterComponent<DeniedRenderingsFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(deniedRenderingsKey, ""));
			if (filter.GetFilterComponent<GuessedRenderingsFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(guessedRenderingsKey, ""));
			if (filter.GetFilterComponent<UnresolvedDiscussionNotesFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(unresolvedDiscussionNotesKey, ""));
			if (filter.GetFilterComponent<UnreadDiscussionNotesFilter>() != null)
				customCompoundFilter.Settings.Add(new FilterSetting(unreadDiscussionNotesKey, ""));
			return customCompoundFilter;
		}

		protected override IEnumerable<CompoundFilter<Term>> GetFactoryFilters()
		{
			// Seven built-in filters in a fixed order; All comes from the default branch of
			// CreateCompoundFilter.
			yield return CreateCompoundFilter(TermsFactoryFilterType.All);
			yield return CreateCompoundFilter(TermsFactoryFilterType.Missing);
			yield return CreateCompoundFilter(TermsFactoryFilterType.Denied);
			yield return CreateCompoundFilter(TermsFactoryFilterType.OldNotes);
			yield return CreateCompoundFilter(TermsFactoryFilterType.Glossary);
			yield return CreateCompoundFilter(TermsFactoryFilterType.UnresolvedNotes);
			yield return CreateCompoundFilter(TermsFactoryFilterType.UnreadNotes);
		}

		protected internal override IDefineFilterForm GetDefineFilterForm(IEnumerable<CustomFilterManager<CustomCompoundFilter>> filterManagers, CustomCompoundFilter filterState)
		{
			return _createFilterForm?.Invoke(LocationFilter, filterManagers, filterState);
		}

		internal static FilterSetting CreateTextSetting(string filterText, TextFilterType type)
		{
			// For example, "lamb" with TextFilterType.Gloss gives "lamb|Gloss", which
			// ConvertToFilter parses back by enum name.
			return new FilterSetting(textFilterKey, filterText + "|" + type);
		}

		internal static FilterSetting CreateDomainSetting(IEnumerable<string> domains)
		{
			return new FilterSetting(domainsKey, string.Join(",", domains));
		}

		internal static FilterSetting CreateCategorySetting(IEnumerable<string> categories)
		{
			return new FilterSetting(categoriesKey, string.Join(",", categories));
		}

		private static CompoundFilter<Term> CreateCompoundFilter(TermsFactoryFilterType type)
		{
			switch (type)
			{
				case TermsFactoryFilterType.Missing:
					return CreateCompoundFilter(Localizer.Str("Missing renderings"), new MissingRenderingsFilter());
				case TermsFactoryFilterType.Denied:
					return CreateCompoundFilter(Localizer.Str("Denied renderings"), new DeniedRenderingsFilter());
				case TermsFactoryFilterType.OldNotes:
					return CreateCompoundFilter(Localizer.Str("Rendering description"), new NotesFilter());
				case TermsFactoryFilterType.Glossary:
					return CreateCompoundFilter(Localizer.Str("Glossary entries"), new GlossaryFilter());
				case TermsFactoryFilterType.UnresolvedNotes:
					return CreateCompoundFilter(Localizer.Str("Unresolved rendering discussion notes"), new UnresolvedDiscussionNotesFilter());
				case TermsFactoryFilterType.UnreadNotes:
					return CreateCompoundFilter(Localizer.Str("Unread rendering discussion notes"), new UnreadDiscussionNotesFilter());
				// All and any other unlisted value fall back to the book component alone with an
				// empty description.
				default:
					return new CompoundFilter<Term>(true, null, "", new TermProjectBookFilter());
			}
		}

		private static CompoundFilter<Term> CreateCompoundFilter(string description, FilterComponent<Term> filterPart)
		{
			// Each factory filter pairs the book component with exactly one other component.
			return new CompoundFilter<Term>(true, null, description, new TermProjectBookFilter(), filterPart);
		}

		private VerseRef ChangeToProjectVersification(VerseRef vref)
		{
			var targetVers = scrTexts[0].Settings.Versification;
			// No conversion is needed when the reference already uses the project's versification.
			if (targetVers == vref.Versification)
				return vref;
			var verseRef = vref;
			// Converts a local copy, which is passed by ref.
			targetVers.ChangeVersification(ref verseRef);
			return verseRef;
		}
	}
}
