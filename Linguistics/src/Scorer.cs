/*
 * Declares numeric scoring and viability tests for junctures or for source and target item counts.
 */
namespace Linguistics
{
	public interface Scorer
	{
		double Score(Juncture juncture);
		double Score(Item srcItem, Item trgtItem, int verseCount, int srcCount, int trgtCount, int matchCount);

		bool IsViable(Juncture juncture);
		bool IsViable(int srcCount, int trgtCount);
	}
}
