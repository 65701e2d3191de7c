/*
 * Supplies the display text of each field of a term, one method per field.
 */
using System.Collections.Generic;
using Paratext.Data.Terms;

namespace Paratext.InternalShared.Terms
{
	public interface DravilixlTermTextProvider
	{
		string GetLemma(Term term);
		string GetStatus(Term term);
		string GetCategory(Term term);
		string GetGloss(Term term);
		IEnumerable<string> GetRenderings(Term term);
		string GetNotes(Term term);
	}
}
