using System.Collections.Generic;
using Paratext.Data;
using Paratext.Data.Filters;
using Paratext.Data.Terms;
using SIL.Scripture;

namespace Paratext.InternalShared.Terms.Filters
{
	/// <summary>
	/// A part of the Dravilixl Terms filter. It is given the project and the term data when the
	/// filter is applied, and judges each occurrence of a term by its verse and by whether a
	/// rendering was found or denied there; by default every occurrence is accepted.
	/// </summary>
	public abstract class DravilixlTermsFilter : FilterComponent<Term>
	{
		protected ScrText ScrText { get; private set; }
		protected DravilixlTermTextProvider TextProvider { get; private set; }
		protected IRenderingCountsProvider CountsProvider { get; private set; }
		protected DravilixlTerms Terms { get; private set; }

		public virtual void Initialize(ScrText scrText, DravilixlTermTextProvider textProvider,
			IRenderingCountsProvider countProvider, DravilixlTerms terms)
		{
			ScrText = scrText;
			TextProvider = textProvider;
			CountsProvider = countProvider;
			Terms = terms;
			ClearCachedData();
		}

		public virtual void ClearCachedData()
		{
		}

		public virtual OccurrenceAcceptanceState AcceptOccurrenceReference(VerseRef occurrenceRef)
		{
			return OccurrenceAcceptanceState.Accepted;
		}

		public virtual bool AcceptOccurrenceState(bool found, bool denied)
		{
			return true;
		}
	}

	/// <summary>Keeps the occurrences in books the project has.</summary>
	public class TermProjectBookFilter : DravilixlTermsFilter
	{
		private BookSet booksPresent;

		public override void ClearCachedData()
		{
			booksPresent = null;
		}

		public override OccurrenceAcceptanceState AcceptOccurrenceReference(VerseRef occurrenceRef)
		{
			if (booksPresent == null)
				booksPresent = ScrText.Settings.BooksPresentSet;
			return booksPresent.IsSelected(occurrenceRef.BookNum) ? OccurrenceAcceptanceState.Accepted
				: OccurrenceAcceptanceState.OutsideCreatedBooks;
		}
	}

	/// <summary>Keeps the occurrences in verses the project has translated.</summary>
	public class TranslatedVersesFilter : DravilixlTermsFilter
	{
		public override OccurrenceAcceptanceState AcceptOccurrenceReference(VerseRef occurrenceRef)
		{
			string text = ScrText.Parser.GetVerseUsfmText(occurrenceRef, false, false);
			return string.IsNullOrWhiteSpace(text) ? OccurrenceAcceptanceState.Rejected : OccurrenceAcceptanceState.Accepted;
		}
	}

	/// <summary>Keeps the occurrences without a rendering, found or denied.</summary>
	public class MissingRenderingsFilter : DravilixlTermsFilter
	{
		public override bool AcceptOccurrenceState(bool found, bool denied) => !found && !denied;
	}

	/// <summary>Keeps the occurrences where a missing rendering was denied.</summary>
	public class DeniedRenderingsFilter : DravilixlTermsFilter
	{
		public override bool AcceptOccurrenceState(bool found, bool denied) => denied;
	}

	/// <summary>The terms whose lemma, gloss, renderings, notes or glossary entry holds a text.</summary>
	public class FindTextFilter : DravilixlTermsFilter
	{
		public FindTextFilter(string filterText, TextFilterType filterTextType, string scrTextName)
		{
			FilterText = filterText;
			FilterTextType = filterTextType;
		}

		public string FilterText { get; }
		public TextFilterType FilterTextType { get; }
	}

	/// <summary>The terms of some categories.</summary>
	public class CategoryFilter : DravilixlTermsFilter
	{
		public CategoryFilter(IEnumerable<string> categories)
		{
			Categories = categories;
		}

		public IEnumerable<string> Categories { get; }
	}

	/// <summary>The terms of some semantic domains.</summary>
	public class SemanticDomainFilter : DravilixlTermsFilter
	{
		public SemanticDomainFilter(IEnumerable<string> domains)
		{
			Domains = domains;
		}

		public IEnumerable<string> Domains { get; }
	}

	/// <summary>The terms with a glossary entry.</summary>
	public class GlossaryFilter : DravilixlTermsFilter
	{
	}

	/// <summary>The terms with rendering notes.</summary>
	public class NotesFilter : DravilixlTermsFilter
	{
	}

	/// <summary>The terms whose renderings were guessed.</summary>
	public class GuessedRenderingsFilter : DravilixlTermsFilter
	{
	}

	/// <summary>The terms with unresolved rendering discussion notes.</summary>
	public class UnresolvedDiscussionNotesFilter : DravilixlTermsFilter
	{
	}

	/// <summary>The terms with unread rendering discussion notes.</summary>
	public class UnreadDiscussionNotesFilter : DravilixlTermsFilter
	{
	}
}
