/*
 * Rendering counts per term, the reasons an occurrence can be accepted or left out, and reload
 * levels.
 */
using Paratext.Data.Terms;
using Paratext.InternalShared.Terms;

namespace Paratext.InternalShared.Terms.Filters
{
	public interface IRenderingCountsProvider
	{
		RenderingCounts GetCountsFor(Term term);
	}

	public enum OccurrenceAcceptanceState
	{
		Accepted,
		Rejected,
		OutsideVerseRange,
		OutsideCreatedBooks
	}

	public enum ReloadState
	{
		None,
		FullReload,
		InvalidateOnly
	}
}
