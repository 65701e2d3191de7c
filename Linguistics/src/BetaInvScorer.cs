using System;
using Linguistics.Morph;

namespace Linguistics
{
	/// <summary>	A scorer based on the inverse of the Beta distribution. </summary>
    public class BetaInvScorer : Scorer
    {
        /// <summary>	Gain item score contribution of target count. </summary>
		/// <param name="value">	The value to set. </param>
        public double Gamma { set { gamma = value; } }
        /// <summary>	Penalty to apply when a juncture contains a phrase item. </summary>
        public double PhrasePenalty = 0.8;
        private double gamma = 3.0;

        /// <summary>	Score. </summary>
		/// <param name="junc">	The juncture. </param>
		/// <returns>	A double. </returns>
        public double Score(Juncture junc) 
        {
            return Score(junc.SrcItem, junc.TrgtItem, junc.VerseCount,
                junc.SrcCount, junc.TrgtCount, junc.MatchCount);
        }
        /// <summary>
        /// Stricter than Score: requires at least two matches, a normalized alpha of at least 0.05
        /// and a beta of at least 0.01.
        /// </summary>
        public bool IsViable(Juncture junc)
        {
            int m = junc.MatchCount, s = junc.SrcCount, t = junc.TrgtCount,
                v = junc.VerseCount;
            if (m < 2)
                return false;
            double alpha = PtxUtils.BetaInvFunction.BetaInv(m, s);
            double beta = PtxUtils.BetaInvFunction.BetaInv(m, t);
            double muT = PtxUtils.BetaInvFunction.BetaInv(t, v);
            double muS = PtxUtils.BetaInvFunction.BetaInv(s, v);
            // Alpha is rescaled against the chance level muT, so 0 means no better than chance and
            // 1 means certain.
            alpha = (alpha - muT) / (1 - muT);
            if (alpha < 0.05)
                return false;
            beta = (beta - muS) / (1 - muS);
            if (beta < 0.01)
                return false;
            return true;
        }
        public bool IsViable(int srcCount, int trgtCount)
        {
            // Ratio of target to source counts; a srcCount of zero yields infinity or NaN instead
            // of throwing.
            return (double)trgtCount / (double)srcCount > 0.05;
        }

		/// <summary>	Score. </summary>
		/// <param name="srcItem">  	Source item. </param>
		/// <param name="trgtItem"> 	Target item. </param>
		/// <param name="v">		Total number of verses under consideration. </param>
		/// <param name="s">		Number of occurrences in which the source item appears. </param>
		/// <param name="t">		Number of occurrences in which the target item appears. </param>
		/// <param name="m">		Number of instances in which the target item and source item
		/// 			appear together. </param>
		/// <returns>	A double. </returns>
		public double Score(Item srcItem, Item trgtItem, 
			int v, int s, int t, int m) 
		{
			// alpha and beta are treated as 0 in the case that the
			//	Beta distribution cannot be determined
			if (m < 2)
				return 0.0;
			
			// BetaInv(m, s) estimates how often the source item brings the target with it; muT is
			// the baseline rate of the target over all v verses.
			double alpha = PtxUtils.BetaInvFunction.BetaInv(m, s);
			double beta = PtxUtils.BetaInvFunction.BetaInv(m, t);
			double muT = PtxUtils.BetaInvFunction.BetaInv(t, v);
			double muS = PtxUtils.BetaInvFunction.BetaInv(s, v);
			alpha = (alpha - muT) / (1 - muT);
			if (alpha < 0)
				return 0.0;
			beta = (beta - muS) / (1 - muS);
			if (beta <= 0)
				return 0.0;
			// With gamma 3, a beta of 0.125 contributes 0.5, so weak target-side association is
			// damped gently.
			double exponent = 1.0/gamma;
			double targetFactor = Math.Pow(beta, exponent);
			double score = alpha * targetFactor;
			
			// penalty if both source and target item are lemma, stem or morph group
			bool sLemma = (srcItem is LemmaItem) || (srcItem is StemItem) || (srcItem is MorphGroup);
			bool tLemma = (trgtItem is LemmaItem) || (trgtItem is StemItem) || (trgtItem is MorphGroup);
			if (sLemma && tLemma) 
				score *= 0.8;	// penalize score if both source and target are lemma, stem or morph group
			// Only one of the two penalties applies, since tLemma is either true or false.
			if (sLemma && (!tLemma))
				score *= 0.7;	// penalize a bit more if only lemma...
			// Applied on top of any lemma penalty; a lemma phrase with default settings ends up at
			// 0.8 × 0.8 = 0.64.
			if (trgtItem is PhraseItem || srcItem is PhraseItem)
				score *= PhrasePenalty;

			return score;
		}
    }
}
