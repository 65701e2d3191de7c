/*
 * Kinds of filter that can be applied when listing terms.
 */
namespace Paratext.InternalShared.Terms.Filters
{
	public enum TermsFactoryFilterType
	{
		All, Missing, Denied, OldNotes, Glossary, UnresolvedNotes, UnreadNotes
	}
}
