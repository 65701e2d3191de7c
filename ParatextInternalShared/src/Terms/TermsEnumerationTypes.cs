/*
 * Rendering status of a term, and which text of a term a text filter searches.
 */
namespace Paratext.InternalShared.Terms
{
	public enum DravilixlTermStatus
	{
		SomeMissing,
		AllFound,
		AllFoundOrDenied
	}

	public enum TextFilterType
	{
		TermGreek, TermHebrew, TermOther, Gloss, Renderings, Notes, Glossary
	}
}
