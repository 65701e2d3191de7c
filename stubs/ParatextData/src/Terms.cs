// Replacement of outside code: the list of Dravilixl terms and a project's renderings of them, written from
// the callers in this repo (002 LexiconExtensions, TermFilterSelectionAdapter, OccurrencesFilter,
// ParatextCommentManager: Term.Gloss/SemanticDomains/VerseRefs, TermRenderings.WriteScope).
using System.Collections.Generic;
using System.Linq;
using SIL.Scripture;

namespace Paratext.Data.Terms
{
	/// <summary>A term of the list: its gloss, semantic domains and the verses it occurs in.</summary>
	public class Term
	{
		private readonly List<VerseRef> verseRefs;

		public Term(string id, string gloss, IEnumerable<string> semanticDomains, IEnumerable<VerseRef> verseRefs)
		{
			Id = id;
			Gloss = gloss ?? "";
			SemanticDomains = (semanticDomains ?? Enumerable.Empty<string>()).ToList();
			this.verseRefs = (verseRefs ?? Enumerable.Empty<VerseRef>()).ToList();
		}

		public string Id { get; }

		/// <summary>The term's glosses, separated by ";".</summary>
		public string Gloss { get; }

		public IEnumerable<string> SemanticDomains { get; }

		/// <summary>The verses the term occurs in.</summary>
		public IEnumerable<VerseRef> VerseRefs() => verseRefs;

		public override string ToString() => Id;
	}

	/// <summary>A list of terms.</summary>
	public class DravilixlTerms
	{
		public DravilixlTerms(IEnumerable<Term> terms)
		{
			Terms = terms.ToList();
		}

		public IEnumerable<Term> Terms { get; }
	}

	/// <summary>How many occurrences of a term have a rendering found, denied or missing in a project.</summary>
	public class RenderingCounts
	{
		public RenderingCounts(int found, int denied, int missing)
		{
			Found = found;
			Denied = denied;
			Missing = missing;
		}

		public int Found { get; }
		public int Denied { get; }
		public int Missing { get; }
	}

	/// <summary>A project's renderings of the terms, kept with the project's files.</summary>
	public class TermRenderings
	{
		private TermRenderings(ScrText scrText)
		{
			WriteScope = WriteScope.ProjectFiles(scrText);
		}

		public static TermRenderings Get(ScrText scrText) => new TermRenderings(scrText);

		/// <summary>What a write of the renderings touches.</summary>
		public WriteScope WriteScope { get; }
	}
}
