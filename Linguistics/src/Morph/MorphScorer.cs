/*
 * Judges junctures for morph alignment by match ratio against a baseline set by source frequency.
 */
using System;

namespace Linguistics.Morph
{
    internal sealed class MorphScorer : Scorer
    {
        public double Score(Juncture juncture)
        {
            throw new NotImplementedException();
        }

        public double Score(Item srcItem, Item trgtItem, int verseCount, int srcCount, int trgtCount, int matchCount)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Normalizes the match ratio. For example, 30 matches out of 50 target occurrences gives
        /// 0.6; a source in 100 of 1000 verses gives a baseline of 0.1; (0.6−0.1)/0.9 ≈ 0.56, which
        /// is above 0.2, so the juncture is viable.
        /// </summary>
        public bool IsViable(Juncture junc)
        {
            double rs = (double)junc.MatchCount / junc.TrgtCount;
            double b = (double)junc.SrcCount / junc.VerseCount;
            rs = (rs - b) / (1.0 - b);
            return rs > 0.2;
        }

        public bool IsViable(int srcCount, int trgtCount)
        {
            return trgtCount <= srcCount * 3;
        }
    }
}
