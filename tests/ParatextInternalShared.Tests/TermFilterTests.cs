/*
 * Tests the filter selection adapter of the terms view: that a filter saved to its custom form
 * restores the same parts, how an occurrence is accepted or rejected by book, filters and verse
 * range, and which reload a write to the project calls for. Adapter exposes the protected
 * conversions to and from the saved form. TST holds Ruth with verses "one", "two" and an empty
 * third, so the translated-verses filter has an untranslated verse to reject.
 */
using System.Linq;
using Linguistics.Tests;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.Filters;
using Paratext.Data.Terms;
using Paratext.InternalShared.Terms;
using Paratext.InternalShared.Terms.Filters;
using SIL.Scripture;

namespace ParatextInternalShared.Tests
{
	[TestFixture]
	public class TermFilterTests
	{
		private TestProjects projects;
		private ScrText scrText;

		[SetUp]
		public void SetUp()
		{
			projects = new TestProjects();
			scrText = projects.Add("TST", "en", "", TestProjects.Book("RUT", "one", "two", ""));
		}

		[TearDown]
		public void TearDown() => projects.Dispose();

		/// <summary>Opens the adapter's saving and restoring of filters to the test.</summary>
		private sealed class Adapter : TermFilterSelectionAdapter
		{
			public Adapter(ScrText scrText) : base(scrText, null)
			{
			}

			/// <summary>
			/// Save reads the current compound filter into its saved form; Restore builds a
			/// compound filter from a saved form and sets it.
			/// </summary>
			public CustomCompoundFilter Save() => ConvertFromFilter(CompoundFilter);
			public void Restore(CustomCompoundFilter saved) => CompoundFilter = ConvertToFilter(saved);
		}

		private VerseRef Ref(string text) => new VerseRef(text, scrText.Settings.Versification);

		[Test]
		public void SavedFilter_RestoresTheSameParts()
		{
			var adapter = new Adapter(scrText);
			adapter.UpdateTextFilter("love", TextFilterType.Renderings);
			adapter.SetCategoryToProperNames();
			adapter.UpdateFilter(new DeniedRenderingsFilter());

			CustomCompoundFilter saved = adapter.Save();
			// Setting the factory type to All clears the filter text, so the checks after Restore
			// show that the text came back from the saved form.
			adapter.FactoryFilterType = TermsFactoryFilterType.All;
			Assert.That(adapter.FilterText, Is.EqualTo(""));
			adapter.Restore(saved);

			// The saved settings list each part in the order added, as name and value. The text
			// filter has its type after a bar, categories hold PN from the proper-names choice,
			// and denied renderings have an empty value.
			Assert.That(saved.Settings.Select(s => s.Name + "=" + s.Value),
				Is.EqualTo(new[] { "textFilter=love|Renderings", "categories=PN", "deniedRenderings=" }));
			Assert.That(adapter.FilterText, Is.EqualTo("love"));
			Assert.That(adapter.TextFilterType, Is.EqualTo(TextFilterType.Renderings));
			Assert.That(adapter.CompoundFilter.GetFilterComponent<CategoryFilter>().Categories, Is.EqualTo(new[] { "PN" }));
			Assert.That(adapter.FilteringByDeniedRenderings, Is.True);
			Assert.That(adapter.CompoundFilter.ActiveFilters.First(), Is.InstanceOf<TermProjectBookFilter>(), "terms stay limited to the project's books");
		}

		[Test]
		public void AcceptOccurrence_ChecksBooksFilterPartsAndTheVerseRange()
		{
			var adapter = new Adapter(scrText) { FactoryFilterType = TermsFactoryFilterType.Missing };
			adapter.UpdateFilter(new TranslatedVersesFilter());
			// The range is given as BBBCCCVVV numbers and covers Ruth 1:1 to 1:2.
			adapter.LocationFilter = new VerseRangeFilter<Term>(Ref("RUT 1:1").BBBCCCVVV, Ref("RUT 1:2").BBBCCCVVV);
			// Sets up the filters with an empty terms list before any occurrence is checked.
			adapter.InitializeFilters(null, null, new DravilixlTerms(new Term[0]));

			Assert.That(adapter.AcceptOccurrenceReference(Ref("RUT 1:2")), Is.EqualTo(OccurrenceAcceptanceState.Accepted));
			// MAT is not among the project's books.
			Assert.That(adapter.AcceptOccurrenceReference(Ref("MAT 1:1")), Is.EqualTo(OccurrenceAcceptanceState.OutsideCreatedBooks));
			Assert.That(adapter.AcceptOccurrenceReference(Ref("RUT 1:3")), Is.EqualTo(OccurrenceAcceptanceState.Rejected), "an untranslated verse");
			Assert.That(adapter.AcceptOccurrenceReference(Ref("RUT 2:1")), Is.EqualTo(OccurrenceAcceptanceState.Rejected));
			// With only the book filter left and the filters set up again, the same RUT 2:1 is
			// reported as OutsideVerseRange instead of Rejected.
			adapter.CompoundFilter = new CompoundFilter<Term>(true, null, "", new TermProjectBookFilter());
			adapter.InitializeFilters(null, null, null);
			Assert.That(adapter.AcceptOccurrenceReference(Ref("RUT 2:1")), Is.EqualTo(OccurrenceAcceptanceState.OutsideVerseRange));

			adapter.FactoryFilterType = TermsFactoryFilterType.Missing;
			// For Missing, an occurrence that was not found is accepted and one that was found is
			// not.
			Assert.That(adapter.AcceptOccurrenceState(found: false, denied: false), Is.True);
			Assert.That(adapter.AcceptOccurrenceState(found: true, denied: false), Is.False);
			adapter.FactoryFilterType = TermsFactoryFilterType.Denied;
			// For Denied, a denied occurrence is accepted and one neither found nor denied is not.
			Assert.That(adapter.AcceptOccurrenceState(found: false, denied: true), Is.True);
			Assert.That(adapter.AcceptOccurrenceState(found: false, denied: false), Is.False);
		}

		[Test]
		public void GetReloadState_FromTheWidestChangeDown()
		{
			var adapter = new Adapter(scrText);
			adapter.LocationFilter = new VerseRangeFilter<Term>(Ref("RUT 1:1").BBBCCCVVV, Ref("RUT 1:2").BBBCCCVVV);
			TermRenderings renderings = TermRenderings.Get(scrText);

			// A write to the whole project's files, with the renderings given, calls for a full
			// reload that also clears.
			Assert.That(adapter.GetReloadState(renderings, WriteScope.ProjectFiles(scrText), out bool clear), Is.EqualTo(ReloadState.FullReload));
			Assert.That(clear, Is.True);
			// A text change to MAT, a book outside the verse range, needs nothing.
			Assert.That(adapter.GetReloadState(null, WriteScope.ProjectText(scrText, Canon.BookIdToNumber("MAT")), out clear), Is.EqualTo(ReloadState.None));
			Assert.That(clear, Is.False);
			// A change to Ruth chapter 1, inside the range, only invalidates.
			Assert.That(adapter.GetReloadState(null, WriteScope.ProjectText(scrText, Canon.BookIdToNumber("RUT"), 1), out clear), Is.EqualTo(ReloadState.InvalidateOnly));
			adapter.UpdateFilter(new TranslatedVersesFilter());
			// Once the translated-verses filter is active, the same chapter change calls for a
			// full reload.
			Assert.That(adapter.GetReloadState(null, WriteScope.ProjectText(scrText, Canon.BookIdToNumber("RUT"), 1), out clear), Is.EqualTo(ReloadState.FullReload));
		}
	}
}
