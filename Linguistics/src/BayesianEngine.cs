/*
 * Scores candidate junctures for one source item in two passes. Every juncture is first prescored
 * with the shared scorer and sorted best-first. Then, for up to the five best, other items that
 * co-occur in the verses shared by the pair are found on the source side and on the target side.
 * The verses of up to three of those items are removed, and the pair is scored again on the
 * reduced verse lists. Junctures that are not rescored keep their prescore, divided by 1000.
 * Overlaps stops an item from being excluded when it is the same as, or shares parts with, the
 * item being scored.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Linguistics.Morph;

namespace Linguistics
{
    #region BayesianEngine class

    /// <summary>	Rescores junctures after excluding verses explained by other items. </summary>
    public sealed class BayesianEngine
    {
		#region Member data

        /// <summary>
        /// The source set supplies the catalog of the source item and the catalogs searched for
        /// source-side exclusions; the target set is searched for target-side exclusions.
        /// </summary>
        private readonly CatalogSet srcCatalogSet, trgtCatalogSet;
        /// <summary>
        /// Used with its default settings, both for prescoring and for the final rescore of each
        /// juncture.
        /// </summary>
        private readonly BetaInvScorer scorer;
        private readonly Dictionary<Item, ScoredJuncture> sjuncCache;

		#endregion

        #region Construction

		/// <summary>	Constructor. </summary>
		/// <param name="srcCatalogSet">	Set of source catalogs. </param>
		/// <param name="trgtCatalogSet">	Set of target catalogs. </param>
        public BayesianEngine(CatalogSet srcCatalogSet, CatalogSet trgtCatalogSet)
        {
            this.srcCatalogSet = srcCatalogSet;
            this.trgtCatalogSet = trgtCatalogSet;
            scorer = new BetaInvScorer();
            sjuncCache = new Dictionary<Item, ScoredJuncture>();
        }

		#endregion
		#region Bayesian prescore methods

		/// <summary>	Score bayes. </summary>
		/// <param name="srcItem">		Source item. </param>
		/// <param name="junctures">	The junctures. </param>
		/// <param name="debug">		true to debug. </param>
		/// <returns>	A List&lt;ScoredJuncture&gt; </returns>
        public List<ScoredJuncture> ScoreBayes(Item srcItem, List<Juncture> junctures, bool debug = false)
        {
            List<BayesJunc> bayesJuncs = new List<BayesJunc>(junctures.Count);
            foreach (Juncture junc in junctures)
                bayesJuncs.Add(new BayesJunc(junc, scorer.Score(junc)));
            // Sorting best-first makes the five-juncture limit in ScoreFullBayesian apply to the
            // highest prescores, and it also fixes the order of the returned list.
            bayesJuncs.Sort(new BayesJuncPrescoreComparer());
            // Updates the BayesJunc objects in place by setting Score and Scored; nothing is
            // returned.
            ScoreFullBayesian(srcItem, bayesJuncs, debug);
            List<ScoredJuncture> sjuncs = new List<ScoredJuncture>(bayesJuncs.Count);
            foreach (BayesJunc bayesJunc in bayesJuncs)
            {
                if (bayesJunc.Scored)
                    sjuncs.Add(new ScoredJuncture(bayesJunc.Juncture, bayesJunc.Score));
                else
                {
                    // A juncture that was not rescored is shrunk by three orders of magnitude, so
                    // a prescore of 0.6 becomes 0.0006.
                    double score = bayesJunc.Prescore / 1000.0;
                    sjuncs.Add(new ScoredJuncture(bayesJunc.Juncture, score));
                }
            }
            return sjuncs;
        }

		/// <summary>	Score full bayesian. </summary>
		/// <param name="srcItem">		Source item. </param>
		/// <param name="bayesJuncs">	The bayes juncs. </param>
		/// <param name="debug">		true to debug. </param>
        private void ScoreFullBayesian(Item srcItem, List<BayesJunc> bayesJuncs, bool debug)
        {
            // The source set must hold a catalog for the runtime type of srcItem, because the
            // Reverse call below dereferences the result.
            Catalog srcCatalog = srcCatalogSet[srcItem.GetType()];

            // A gamma of 10 makes the target factor beta^(1/10): beta 0.5 gives about 0.933,
            // against about 0.794 with the default gamma of 3. Exclusion scores therefore depend
            // mostly on alpha.
            BetaInvScorer exclScorer = new BetaInvScorer();
            exclScorer.Gamma = 10.0;
            // Each finder pairs the catalogs of one side with the catalogs of that same side, so
            // it finds items that co-occur with items of that language.
            JunctureFinder srcExclusionFinder =
                new JunctureFinder(srcCatalogSet, srcCatalogSet, exclScorer);
            JunctureFinder trgtExclusionFinder =
                new JunctureFinder(trgtCatalogSet, trgtCatalogSet, exclScorer);
            // Only the first five positions of the sorted list are examined, and entries already
            // marked Scored are skipped.
            for (int i = 0; i < bayesJuncs.Count && i < 5; i++) 
            {
                BayesJunc bayesJunc = bayesJuncs[i];
                if (bayesJunc.Scored)
                    continue;
                // This is looked up again on every pass, because the exclusion loop below replaces
                // it with reduced lists.
                int[] srcVerseSeqIds = srcCatalog.Reverse.LookupItemVerseSeqIds(srcItem);
                int[] trgtVerseSeqIds = bayesJunc.Juncture.TrgtCatalog.Reverse.LookupItemVerseSeqIds(bayesJunc.Juncture.TrgtItem);
                // The search for exclusions is confined to the verses in which both the source
                // item and the target item occur.
                int[] baseVerseSeqIds = ReverseCatalog.Intersection(srcVerseSeqIds, trgtVerseSeqIds);
                List<Exclusion> exclusions = new List<Exclusion>();
                List<Juncture> srcExclJuncs = srcExclusionFinder.
                    FindJunctures(null, null, baseVerseSeqIds);
                foreach (Juncture srcExclJunc in srcExclJuncs)
                {
                    // Each exclusion records the verses of the item found by the juncture, that
                    // item's catalog, its score and the side it was found on.
                    exclusions.Add(new Exclusion(
                        srcExclJunc.TrgtCatalog.Reverse.LookupItemVerseSeqIds(srcExclJunc.TrgtItem),
                        srcExclJunc.TrgtCatalog, srcExclJunc.TrgtItem,
                        exclScorer.Score(srcExclJunc), true));
                }
                List<Juncture> trgtExclJuncs = trgtExclusionFinder.
                    FindJunctures(null, null, baseVerseSeqIds);
                foreach (Juncture trgtExclJunc in trgtExclJuncs)
                {
                    exclusions.Add(new Exclusion(
                        trgtExclJunc.TrgtCatalog.Reverse.LookupItemVerseSeqIds(trgtExclJunc.TrgtItem),
                        trgtExclJunc.TrgtCatalog, trgtExclJunc.TrgtItem,
                        exclScorer.Score(trgtExclJunc), false));
                }
                // Exclusion.CompareTo orders by descending score, so the strongest co-occurring
                // items are tried first.
                exclusions.Sort();
                int[] cumExclVerseSeqIds = new int[0];
                int exclCount = 0;
                bool anyExcl = false;
                foreach (Exclusion excl in exclusions)
                {
                    // An exclusion whose item is the same as, or part of, the item being scored on
                    // its side is skipped. Removing its verses would strip that item's own
                    // occurrences.
                    if (excl.IsSrcItem)
                    {
                        if (Overlaps(excl.Catalog, srcCatalog, excl.Item, srcItem))
                            continue;
                    }
                    else
                    {
                        if (Overlaps(excl.Catalog, bayesJunc.Juncture.TrgtCatalog, excl.Item, bayesJunc.Juncture.TrgtItem))
                            continue;
                    }
                    // This is set as soon as a non-overlapping exclusion is reached, even if it is
                    // then rolled back.
                    anyExcl = true;
                    // The previous lists are kept so that an exclusion that removes too much can
                    // be undone.
                    int[] prevSrcVerseSeqIds = srcVerseSeqIds,
                        prevTrgtVerseSeqIds = trgtVerseSeqIds;
                    srcVerseSeqIds = ReverseCatalog.Difference(srcVerseSeqIds, excl.VerseSeqIds);
                    trgtVerseSeqIds = ReverseCatalog.Difference(trgtVerseSeqIds, excl.VerseSeqIds);
                    // At least 4 source verses must remain. With 5 source verses, an exclusion
                    // covering 2 of them would leave 3, so it is undone and the loop stops.
                    if (srcVerseSeqIds.Length < 4)
                    {
                        srcVerseSeqIds = prevSrcVerseSeqIds;
                        trgtVerseSeqIds = prevTrgtVerseSeqIds;
                        break;
                    }
                    else if (srcVerseSeqIds.Length < bayesJunc.Juncture.SrcCount / 4 && exclCount > 0)
                    {
                        srcVerseSeqIds = prevSrcVerseSeqIds;
                        trgtVerseSeqIds = prevTrgtVerseSeqIds;
                        break;
                    }
                    // The union collects every excluded verse once, and its length is later taken
                    // off the verse total.
                    cumExclVerseSeqIds = ReverseCatalog.Union(cumExclVerseSeqIds, excl.VerseSeqIds);
                    if (debug)
                        Console.WriteLine("   x,{0},{1}", excl.Item, excl.Score);
                    // At most three exclusions are applied to each juncture.
                    if (++exclCount >= 3)
                        break;
                }
                // The first non-overlapping exclusion was rolled back, so the juncture stays
                // unscored and falls back to its scaled prescore. If there were no exclusions at
                // all, the pair is instead rescored on its unchanged lists.
                if (exclCount == 0 && anyExcl)
                {
                    if (debug)
                        Console.WriteLine("{0},{1},-,{2},{3},{4},{5}", srcItem,
                            bayesJunc.Juncture.TrgtItem, srcVerseSeqIds.Length,
                            trgtVerseSeqIds.Length, bayesJunc.Juncture.MatchCount, 
                            bayesJunc.Prescore);
                    continue;
                }
                // The shared verses of the reduced lists replace the juncture's MatchCount.
                int matchAdj = ReverseCatalog.CountIntersections(srcVerseSeqIds, trgtVerseSeqIds);
                // The verse total is reduced by the excluded verses. For example, a VerseCount of
                // 1000 with 120 excluded verses gives v = 880.
                double score = scorer.Score(srcItem, bayesJunc.Juncture.TrgtItem,
                    bayesJunc.Juncture.VerseCount - cumExclVerseSeqIds.Length,
                    srcVerseSeqIds.Length,
                    trgtVerseSeqIds.Length,
                    matchAdj);
                if (debug)
                    Console.WriteLine("{0},{1},{2},{3},{4},{5},{6}", srcItem,
                        bayesJunc.Juncture.TrgtItem,
                        bayesJunc.Juncture.VerseCount - cumExclVerseSeqIds.Length,
                        srcVerseSeqIds.Length,
                        trgtVerseSeqIds.Length,
                        matchAdj, score);
                // Marking the juncture as Scored makes ScoreBayes use this score instead of the
                // prescore.
                bayesJunc.Score = score;
                bayesJunc.Scored = true;
            }
        }

        // examines the connections of the items in the two juncture
        // if they connect too strongly to other items, there's no
        //	reason to believe this juncture has any statistical
        //	significance, so we discard it
        private static bool Overlaps(Catalog catA, Catalog catB, Item ia, Item ib)
        {
            // Two words overlap only when they are equal.
            bool aIsWord = (ia is WordItem), bIsWord = (ib is WordItem);
            bool retVal;
            if (aIsWord && bIsWord)
                retVal = ia.Equals(ib);
            else
            {
                // Two phrases overlap when they share any component item.
                PhraseItem pa = ia as PhraseItem, pb = ib as PhraseItem;
                if (pa != null && pb != null)
                {
                    for (int i = 0; i < pa.Items.Length; i++)
                    {
                        if (Array.IndexOf(pb.Items, pa.Items[i]) != -1)
                            return true;
                    }
                    retVal = false;
                }
                else if (aIsWord && pb != null)
                    retVal = Array.IndexOf(pb.Items, ia) != -1;
                else if (bIsWord && pa != null)
                    retVal = Array.IndexOf(pa.Items, ib) != -1;
                else
                {
                    // From here on, neither item is a phrase containing, or equal to, a word on
                    // the other side, so each item is resolved to its entry in its own catalog.
                    Entry ea = catA[ia], eb = catB[ib];
                    // When catA is built from catB and ib is a word, ia overlaps if ib's entry is
                    // among the origin entries of ia.
                    if (catA.Origin == catB && bIsWord)
                    {
                        List<Entry> eas = catA.Reverse.LookupItemOriginEntries(ea);
                        retVal = (eas.Contains(eb));
                    }
                    else if (catB.Origin == catA && aIsWord)
                    {
                        List<Entry> ebs = catB.Reverse.LookupItemOriginEntries(eb);
                        retVal = (ebs.Contains(ea));
                    }
                    else if (pa != null && catB.Origin != null && catB.Origin.ItemType == typeof(WordItem))
                    {
                        List<Entry> ebs = catB.Reverse.LookupItemOriginEntries(eb);
                        for (int i = 0; i < ebs.Count; i++)
                        {
                            if (Array.IndexOf(pa.Items, ebs[i].Item) != -1)
                                return true;
                        }
                        retVal = false;
                    }
                    else if (pb != null && catA.Origin != null && catA.Origin.ItemType == typeof(WordItem))
                    {
                        List<Entry> eas = catA.Reverse.LookupItemOriginEntries(ea);
                        for (int i = 0; i < eas.Count; i++)
                        {
                            if (Array.IndexOf<Item>(pb.Items, eas[i].Item) != -1)
                                return true;
                        }
                        retVal = false;
                    }
                    else if (catA.Origin != null && catA.Origin == catB.Origin && catA.Origin.ItemType == typeof(WordItem))
                    {
                        List<Entry> eas = catA.Reverse.LookupItemOriginEntries(ea);
                        List<Entry> ebs = catB.Reverse.LookupItemOriginEntries(eb);
                        for (int i = 0; i < eas.Count; i++)
                        {
                            if (ebs.Contains(eas[i])) return true;
                        }
                        retVal = false;
                    }
                    else
                    {
                        // only check the verses in which they occur together,
                        //	since it is unlikely that we'd miss any connections
                        //	by not checking those verses
                        int[] seqIds = ReverseCatalog.Intersection(catA.Reverse.LookupItemVerseSeqIds(ia),
                            catB.Reverse.LookupItemVerseSeqIds(ib));
                        // Within each shared verse, only the instances of the two entries are
                        // compared. Instance.Overlaps treats spans as half-open, so 3–7 and 6–9
                        // overlap, but 3–6 and 6–9 do not.
                        foreach (int seqId in seqIds)
                        {
                            List<Instance> aInsts = catA.GetVerseInstances(seqId);
                            aInsts = aInsts.FindAll(inst => inst.Entry == ea);
                            List<Instance> bInsts = catB.GetVerseInstances(seqId);
                            bInsts = bInsts.FindAll(inst => inst.Entry == eb);
                            foreach (Instance instA in aInsts)
                            {
                                if (bInsts.Exists(instB => Instance.Overlaps(instA, instB)))
                                    return true;
                            }
                        }
                        retVal = false;
                    }
                }
            }
            return retVal;
        }

		#endregion
		#region Internal class BayesJunc

		/// <summary>	Bayes junc. </summary>
		private sealed class BayesJunc
        {
            /// <summary>
            /// Prescore comes from the default scorer. Score is meaningful only once Scored has
            /// been set to true.
            /// </summary>
            public readonly Juncture Juncture;
            public readonly double Prescore;
            public bool Scored;
            public double Score;

			#region Construction

			/// <summary>	Constructor. </summary>
			/// <param name="junc">		The juncture. </param>
			/// <param name="prescore">	The prescore. </param>
            public BayesJunc(Juncture junc, double prescore)
            {
                Juncture = junc;
                Prescore = prescore;
                Scored = false;
            }

			#endregion
		}

		#endregion
		#region Internal class BayesJuncPrescoreComparer

		/// <summary>	Bayes junc prescore comparer. </summary>
		private class BayesJuncPrescoreComparer : IComparer<BayesJunc>
        {
            public int Compare(BayesJunc x, BayesJunc y)
            {
                // The arguments are swapped to sort in descending order, so a prescore of 0.9
                // sorts before 0.4.
                return y.Prescore.CompareTo(x.Prescore);
            }
        }

		#endregion
		#region Internal class Exclusion

		/// <summary>	Exclusion. </summary>
		private sealed class Exclusion : IComparable
        {
            /// <summary>
            /// These are the verses of the excluding item, which are subtracted from both verse
            /// lists of the juncture.
            /// </summary>
            public readonly int[] VerseSeqIds;
            public readonly Catalog Catalog;
            public readonly Item Item;
            public readonly double Score;
            /// <summary>
            /// When true, the exclusion was found among source catalogs and is checked for overlap
            /// against the source item; otherwise it is checked against the target item.
            /// </summary>
            public readonly bool IsSrcItem;

			#region Construction

			/// <summary>	Constructor. </summary>
			/// <param name="verseSeqIds">	Identifier for the verse sequence. </param>
			/// <param name="catalog">		The catalog. </param>
			/// <param name="item">			The item. </param>
			/// <param name="score">		The score. </param>
			/// <param name="isSrcItem">	true if this object is source item. </param>
            public Exclusion(int[] verseSeqIds, Catalog catalog, Item item, double score, bool isSrcItem)
            {
                VerseSeqIds = verseSeqIds;
                Catalog = catalog;
                Item = item;
                Score = score;
                IsSrcItem = isSrcItem;
            }

			#endregion

			/// <summary>	Compares by descending score. </summary>
			/// <param name="obj">	An object to compare with this instance. </param>
			/// <returns>
			/// 	A value that indicates the relative order of the objects being compared.
			/// </returns>
            public int CompareTo(object obj)
            {
                Exclusion other = (Exclusion)obj;
                // Comparing other to this reverses the natural order, giving descending scores
                // when List.Sort is called.
                return other.Score.CompareTo(Score);
            }
        }

		#endregion
    }

	#endregion
}
