/*
 * Wraps another Scorer and evaluates each juncture with source and target swapped, so an existing
 * scorer can judge alignments in the opposite direction.
 */
namespace Linguistics
{
	public class ReverseScorer : Scorer
	{
		private readonly Scorer scorer;

		public ReverseScorer(Scorer scorer)
		{
			this.scorer = scorer;
		}

		#region Scorer Members
		public double Score(Juncture juncture)
		{
			return scorer.Score(ReverseJuncture(juncture));
		}

		public double Score(Item srcItem, Item trgtItem, int verseCount, int srcCount, int trgtCount, int matchCount)
		{
			// Only the items and their counts swap; verse and match counts pass through unchanged.
			return scorer.Score(trgtItem, srcItem, verseCount, trgtCount, srcCount, matchCount);
		}

		public bool IsViable(Juncture juncture)
		{
			return scorer.IsViable(ReverseJuncture(juncture));
		}

		public bool IsViable(int srcCount, int trgtCount)
		{
			return scorer.IsViable(trgtCount, srcCount);
		}
		#endregion

		private static Juncture ReverseJuncture(Juncture junc)
		{
			// The catalogs, items and counts are all swapped.
			return new Juncture(junc.TrgtCatalog, junc.SrcCatalog, junc.TrgtItem, junc.SrcItem, junc.VerseCount,
				junc.TrgtCount, junc.SrcCount, junc.MatchCount);
		}
	}
}
