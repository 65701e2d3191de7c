/*
 * Infers morph groups, each a root with its inflection sets and surface forms, by combining an
 * inflection parser with alignments between semantic entries and words. Analyse first builds
 * gloss-backed groups. It drops inflections and roots seen in too few words, prunes a
 * root–inflection graph, then runs five passes that align semantic entries to words, group the
 * parses by root and elect groups by surface-form votes, narrowing the inflections after each
 * pass. It then widens those groups with inflections found through verse co-occurrence, and
 * finally hypothesizes groups from unplaced words using the surviving inflections. Each step sets
 * LimitRoots and LimitInfls on the shared parser before the next step parses, so the order of the
 * steps matters.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;

namespace Linguistics.Morph
{
    /// <summary>
    /// Analyse changes the limits of the parser passed in and does not restore them, so the parser
    /// stays narrowed afterwards.
    /// </summary>
    public class MorphAnalyser
    {
        private readonly InflSystem inflSystem;
        private readonly Catalog wordCat;
        private readonly Catalog semanticCat;
        private readonly CatalogSet semanticCatSet;
        private readonly CatalogSet wordCatSet;
        /// <summary>
        /// Searches from semantic items to words, using MorphScorer. Used by GlossSemantic and by
        /// the second search in HypothesizeInflections.
        /// </summary>
        private readonly JunctureFinder juncFinder;

        public MorphAnalyser(InflSystem inflSystem, Catalog wordCat, Catalog semanticCat)
        {
            this.inflSystem = inflSystem;
            this.wordCat = wordCat;
            this.semanticCat = semanticCat;
            // Each catalog is wrapped alone in a set over its own corpus, the form JunctureFinder
            // takes for its source and target sides.
            wordCatSet = new CatalogSet(wordCat.Corpus);
            wordCatSet.AddCatalog(wordCat);
            semanticCatSet = new CatalogSet(semanticCat.Corpus);
            semanticCatSet.AddCatalog(semanticCat);
            juncFinder = new JunctureFinder(semanticCatSet, wordCatSet, new MorphScorer());
        }


        /// <summary>
        /// The result lists the gloss groups, widened in place with hypothesized inflections,
        /// followed by groups hypothesized from words not yet placed. usedSurfs grows between steps
        /// so that later steps skip forms already claimed.
        /// </summary>
        public List<MorphGroup> Analyse()
        {
            Dictionary<Infl, int> highValueInflFreqMap;
            List<MorphGroup> glossMorphGroups = FindGlossMorphGroups(out highValueInflFreqMap);

            // Forms already in a gloss group are excluded from the inflection hypothesis that
            // follows.
            var usedSurfs = new HashSet<string>();
            foreach (var mg in glossMorphGroups)
                foreach (var mgi in mg.MorphGroupInfls)
                    foreach (var surfForm in mgi.SurfForms)
                        usedSurfs.Add(surfForm);

            // This is the same list, not a copy. HypothesizeInflections adds inflection sets to
            // these groups in place, and the hypothesized groups are appended to this list at the
            // end.
            List<MorphGroup> inflMorphGroups = glossMorphGroups;
            HypothesizeInflections(inflMorphGroups, usedSurfs);

            // Collected again after widening, so forms added by the hypothesis are not reused when
            // building new groups.
            foreach (var mg in inflMorphGroups)
                foreach (var mgi in mg.MorphGroupInfls)
                    foreach (var surfForm in mgi.SurfForms)
                        usedSurfs.Add(surfForm);

            // Uses the inflection frequencies from the final gloss pass, so new groups may only
            // use inflections that survived every pass.
            List<MorphGroup> hypothesizedMorphGroups = HypothesizeMorphGroups(highValueInflFreqMap, usedSurfs);
            HypothesizeInflections(hypothesizedMorphGroups, usedSurfs);


            inflMorphGroups.AddRange(hypothesizedMorphGroups);
            return inflMorphGroups;
        }

        /// <summary>
        /// Returns the elected groups of the final pass and, through the out parameter, the
        /// inflection frequencies from the last pruned graph. Those frequencies score the votes and
        /// also limit the hypothesis of new groups.
        /// </summary>
        private List<MorphGroup> FindGlossMorphGroups(out Dictionary<Infl, int> highValueInflFreqMap)
        {
            // Inflections are limited before roots are counted, so FindViableRoots parses under
            // the inflection limit just set.
            List<Infl> viableInfls = FindViableInfls();
            inflSystem.LimitInfls(viableInfls);

            List<Root> viableRoots = FindViableRoots();
            inflSystem.LimitRoots(viableRoots);

            // Each parse links its root to every inflection in its set. Repeated parses of the
            // same pair go through AddEdge again.
            var rootInflGraph = new Graph(wordCat.Entries.Count);
            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, wordCat.Entries.Count, Localizer.Str("Morphology: Re-parsing all words")))
            {
                for (int i = 0; i < wordCat.Entries.Count; i++)
                {
                    progressSession.Value = i;
                    var entry = wordCat.Entries[i];
                    var wordItem = (WordItem)entry.Item;
                    List<ParsedWord> parsedWords = inflSystem.ParseWord(wordItem.Str);
                    foreach (var parsedWord in parsedWords)
                        foreach (var infl in parsedWord.InflSet.Infls)
                            rootInflGraph.AddEdge(parsedWord.Root, infl);
                }
            }

            // After pruning, only the roots and inflections that still meet their connectivity
            // minimums remain alive.
            RemoveLowConnecting(rootInflGraph);

            // Both limits are narrowed to what survived the graph pruning before any gloss pass
            // parses.
            Dictionary<Infl, int> inflFreqMap = CreateInflFreqMap(rootInflGraph);
            HashSet<Root> rootSet = CreateRootSet(rootInflGraph);
            inflSystem.LimitRoots(rootSet);
            inflSystem.LimitInfls(inflFreqMap.Keys);

            // Starts from the pruned word graph. Each pass replaces it with frequencies taken from
            // the groups it just elected.
            Dictionary<Infl, int> highFreqInflFreqMap = inflFreqMap;
            List<MorphGroup> morphGroups;
            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, 5))
            {
                // Passes 1 to 4 use strict thresholds: semantic entries must occur at least 40
                // times, and a group must reach a match ratio of 0.2. After each pass the
                // inflections are cut to those still well connected among the elected groups.
                for (int i = 1; i <= 4; i++)
                {
                    progressSession.Text = string.Format(Localizer.Str("Morphology: Pass {0}/5"), i);

                    morphGroups = GenerateMorphGroups(40, 0.2, highFreqInflFreqMap);

                    rootInflGraph = CreateRootInflGraphFromMorphGroups(morphGroups);
                    RemoveLowConnecting(rootInflGraph);

                    highFreqInflFreqMap = CreateInflFreqMap(rootInflGraph);
                    inflSystem.LimitInfls(highFreqInflFreqMap.Keys);
                    progressSession.Text = "";
                    progressSession.Incr(1);
                }
                progressSession.Text = Localizer.Str("Morphology: Pass 5/5");
                // The final pass loosens the thresholds to 10 occurrences and a 0.1 ratio, and
                // does not prune afterwards. Its groups are the result.
                morphGroups = GenerateMorphGroups(10, 0.1, highFreqInflFreqMap);
            }
            highValueInflFreqMap = highFreqInflFreqMap;

            return morphGroups;
        }

        /// <summary>
        /// Counts, for each inflection, how many distinct catalog words have at least one parse
        /// containing it. An inflection is kept when that count reaches MinInflConnectivity.
        /// </summary>
        private List<Infl> FindViableInfls()
        {
            var inflWordCounts = new Dictionary<Infl, ItemCount>();
            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, wordCat.Entries.Count, Localizer.Str("Morphology: Finding viable inflections")))
            {
                for (int i = 0; i < wordCat.Entries.Count; i++)
                {
                    progressSession.Value = i;
                    var entry = wordCat.Entries[i];
                    var wordItem = (WordItem)entry.Item;
                    List<ParsedWord> parsedWords = inflSystem.ParseWord(wordItem.Str);
                    foreach (var parsedWord in parsedWords)
                    {
                        foreach (var infl in parsedWord.InflSet.Infls)
                        {
                            ItemCount itemCount;
                            if (!inflWordCounts.TryGetValue(infl, out itemCount))
                                inflWordCounts[infl] = itemCount = new ItemCount();
                            // Word indices only increase, so comparing with the last counted index
                            // counts each word once. For example, if word 3 has two parses that
                            // both contain an inflection, the first parse raises the count to 1
                            // and sets LastWordId to 3, and the second fails the test 3 > 3.
                            if (i > itemCount.LastWordId)
                            {
                                itemCount.WordCount++;
                                itemCount.LastWordId = i;
                            }
                        }
                    }
                }
            }

            var viableInfls = new List<Infl>();
            foreach (var inflWordCount in inflWordCounts)
            {
                if (inflWordCount.Value.WordCount >= inflSystem.MinInflConnectivity)
                    viableInfls.Add(inflWordCount.Key);
            }
            return viableInfls;
        }

        /// <summary>
        /// Uses the same distinct-word counting as FindViableInfls, keyed by each parse's root and
        /// checked against MinRootConnectivity.
        /// </summary>
        private List<Root> FindViableRoots()
        {
            var rootWordCounts = new Dictionary<Root, ItemCount>();
            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, wordCat.Entries.Count, Localizer.Str("Morphology: Finding viable roots")))
            {
                for (int i = 0; i < wordCat.Entries.Count; i++)
                {
                    progressSession.Value = i;
                    var entry = wordCat.Entries[i];
                    var wordItem = (WordItem)entry.Item;
                    List<ParsedWord> parsedWords = inflSystem.ParseWord(wordItem.Str);
                    foreach (var parsedWord in parsedWords)
                    {
                        ItemCount itemCount;
                        if (!rootWordCounts.TryGetValue(parsedWord.Root, out itemCount))
                            rootWordCounts[parsedWord.Root] = itemCount = new ItemCount();
                        if (i > itemCount.LastWordId)
                        {
                            itemCount.WordCount++;
                            itemCount.LastWordId = i;
                        }
                    }
                }
            }

            var viableRoots = new List<Root>();
            foreach (var rootWordCount in rootWordCounts)
            {
                if (rootWordCount.Value.WordCount >= inflSystem.MinRootConnectivity)
                    viableRoots.Add(rootWordCount.Key);
            }
            return viableRoots;
        }

        /// <summary>
        /// Tries one semantic entry at a time. Groups are elected among that entry's candidates,
        /// and the survivors from all entries are elected again against each other.
        /// </summary>
        private List<MorphGroup> GenerateMorphGroups(int minSemanticFreq, double minRInv, Dictionary<Infl, int> inflFreqMap)
        {
            var morphGroups = new List<MorphGroup>();
            int verseCount = semanticCat.Corpus.Verses.Count;
            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, semanticCat.Entries.Count))
            {
                for (int i = 0; i < semanticCat.Entries.Count; i++)
                {
                    progressSession.Value = i;

                    Entry entry = semanticCat.Entries[i];
                    // Very common semantic entries are skipped. Integer division applies: with
                    // 1000 verses, an entry occurring more than 100 times is ignored, and with
                    // fewer than 10 verses the limit is 0.
                    if (entry.Count > verseCount / 10)
                        continue;

                    if (entry.Count < minSemanticFreq)
                        continue;

                    // The entry's aligned words are parsed and grouped by root. Only groups with
                    // enough matches and more than one inflection set continue.
                    List<ParsedWord> parsedWords = GlossSemantic(entry.Item);
                    List<MorphGroup> hyperMorphGroups = CreateMorphGroups(parsedWords, minRInv);

                    morphGroups.AddRange(ElectMorphGroups(hyperMorphGroups, inflFreqMap));
                }
            }
            return ElectMorphGroups(morphGroups, inflFreqMap);
        }

        /// <summary>
        /// Maps each live inflection node to its live edge count. Dead nodes and root nodes are
        /// left out.
        /// </summary>
        private static Dictionary<Infl, int> CreateInflFreqMap(Graph rootInflGraph)
        {
            var inflEdgeCounts = new Dictionary<Infl, int>();
            for (int i = 0; i < rootInflGraph.NodeCount; i++)
            {
                Graph.Node node = rootInflGraph[i];
                if (!node.Alive)
                    continue;
                var inflNode = node.Item as Infl;
                if (inflNode == null)
                    continue;
                inflEdgeCounts[inflNode] = node.LiveEdgeCount;
            }
            return inflEdgeCounts;
        }

        /// <summary>
        /// Collects the roots still alive after pruning, for use as the parser's root limit.
        /// </summary>
        private static HashSet<Root> CreateRootSet(Graph rootInflGraph)
        {
            var rootSet = new HashSet<Root>();
            for (int i = 0; i < rootInflGraph.NodeCount; i++)
            {
                Graph.Node node = rootInflGraph[i];
                if (!node.Alive)
                    continue;
                var rootNode = node.Item as Root;
                if (rootNode == null)
                    continue;
                rootSet.Add(rootNode);
            }
            return rootSet;
        }

        /// <summary>
        /// Rebuilds the root–inflection graph from elected groups, linking each group's root to
        /// every inflection in each of its sets.
        /// </summary>
        private static Graph CreateRootInflGraphFromMorphGroups(List<MorphGroup> morphGroups)
        {
            var rootInflGraph = new Graph(morphGroups.Count);
            foreach (var morphGroup in morphGroups)
                foreach (var morphGroupInfl in morphGroup.MorphGroupInfls)
                    foreach (var infl in morphGroupInfl.InflSet.Infls)
                        rootInflGraph.AddEdge(morphGroup.Root, infl);
            return rootInflGraph;
        }

        /// <summary>
        /// Repeats full passes until one pass kills nothing, so each node is judged on the counts
        /// left after earlier kills. Roots and inflections are checked against their own minimums.
        /// Items of other types are never killed.
        /// </summary>
        private void RemoveLowConnecting(Graph graph)
        {
            bool converged;
            do
            {
                converged = true;
                for (int i = 0; i < graph.NodeCount; i++)
                {
                    Graph.Node node = graph[i];
                    if (!node.Alive)
                        continue;
                    object item = node.Item;
                    if ((item is Root && node.LiveEdgeCount < inflSystem.MinRootConnectivity)
                        || (item is Infl && node.LiveEdgeCount < inflSystem.MinInflConnectivity))
                    {
                        node.Kill();
                        converged = false;
                    }
                }
            } while (!converged);
        }

        /// <summary>
        /// Aligns one semantic item to words and parses every aligned word. Each parse is tagged
        /// with the gloss and count statistics of its juncture. A null or empty juncture list gives
        /// an empty result.
        /// </summary>
        private List<ParsedWord> GlossSemantic(Item item)
        {
            List<Juncture> junctures = juncFinder.FindJunctures(item);
            if (junctures == null || junctures.Count == 0)
                return new List<ParsedWord>();

            var glossWords = new List<ParsedWord>();
            foreach (var juncture in junctures)
            {
                string trgtStr = ((WordItem)juncture.TrgtItem).Str;

                List<ParsedWord> parsedWords = inflSystem.ParseWord(trgtStr);
                foreach (var parsedWord in parsedWords)
                {
                    // Every alternative parse of the same word gets the same juncture counts.
                    parsedWord.GlossItem = juncture.SrcItem;
                    parsedWord.MatchCount = juncture.MatchCount;
                    parsedWord.SrcCount = juncture.SrcCount;
                }
                glossWords.AddRange(parsedWords);
            }

            return glossWords;
        }

        /// <summary>
        /// Groups parses by root, one inflection set per parse with that word as its surface form.
        /// A group is kept only when SumMatchCount divided by SrcCount reaches minRInv and it has
        /// at least two distinct inflection sets.
        /// </summary>
        private List<MorphGroup> CreateMorphGroups(List<ParsedWord> parsedWords, double minRInv)
        {
            var map = new Dictionary<Root, MorphGroup>(parsedWords.Count);
            foreach (ParsedWord parsedWord in parsedWords)
            {
                MorphGroup morphGroup;
                if (!map.TryGetValue(parsedWord.Root, out morphGroup))
                {
                    morphGroup = new MorphGroup();
                    morphGroup.Root = parsedWord.Root;
                    // The gloss item and source count come from the first parse seen for this
                    // root.
                    morphGroup.GlossItem = parsedWord.GlossItem;
                    morphGroup.SrcCount = parsedWord.SrcCount;
                    map.Add(parsedWord.Root, morphGroup);
                }

                var morphGroupInfl = new MorphGroupInfl();
                morphGroupInfl.InflSet = parsedWord.InflSet;
                morphGroupInfl.SurfForms = new[] { parsedWord.Word };
                morphGroupInfl.MatchCount = parsedWord.MatchCount;
                // Adding a second parse with the same inflection set merges its word into the
                // existing entry and still adds its match count to SumMatchCount.
                morphGroup.AddMorphGroupInfl(morphGroupInfl);
            }

            var hyperMorphGroups = new List<MorphGroup>();
            foreach (MorphGroup morphGroup in map.Values)
            {
                // For example, a SumMatchCount of 6 with a SrcCount of 20 gives 0.3, which passes
                // the 0.2 threshold of the early passes.
                double rInv = (double)morphGroup.SumMatchCount / morphGroup.SrcCount;
                if (rInv < minRInv)
                    continue;
                if (morphGroup.MorphGroupInfls.Length <= 1)
                    continue;
                hyperMorphGroups.Add(morphGroup);
            }

            return hyperMorphGroups;
        }

        /// <summary>
        /// Each surface form votes for one group, and groups are kept when they win enough of their
        /// own forms. A group's size counts its scored inflection sets: 100 for a set with
        /// MatchCount above 1, otherwise 1. Its rarity is the mean of 1/frequency over the
        /// inflections of the scored sets.
        /// </summary>
        private static List<MorphGroup> ElectMorphGroups(List<MorphGroup> morphGroups, Dictionary<Infl, int> inflFreqMap)
        {
            var bestMap = new Dictionary<string, BestMorphGroupVote>();
            for (int i = 0; i < morphGroups.Count; i++)
            {
                MorphGroup morphGroup = morphGroups[i];
                int matchCount = 0;
                double rarity = 0;
                int inflCount = 0;
                foreach (var mgi in morphGroup.MorphGroupInfls)
                {
                    // A set is left unscored when any of its inflections is missing from the
                    // frequency map. A set left unscored adds nothing to size or rarity, but its
                    // forms still vote below.
                    bool allConnected = mgi.InflSet.Infls.Any(infl => !inflFreqMap.ContainsKey(infl));
                    if (allConnected)
                        continue;
                    if (mgi.MatchCount > 1)
                        matchCount += 100;
                    else
                        matchCount++;

                    foreach (var infl in mgi.InflSet.Infls)
                    {
                        int freq = inflFreqMap[infl];
                        rarity += 1.0 / freq;
                        inflCount++;
                    }
                }

                // A group with no scored set takes no part in the voting.
                if (matchCount == 0)
                    continue;

                rarity /= inflCount;

                foreach (var mgi in morphGroup.MorphGroupInfls)
                {
                    foreach (var surfForm in mgi.SurfForms)
                    {
                        BestMorphGroupVote best;
                        if (bestMap.TryGetValue(surfForm, out best))
                        {
                            // A challenger below 90% of the current best's size never takes the
                            // form. For example, against a best size of 100, a challenger of 89
                            // loses.
                            if (matchCount < best.Size * 0.9)
                                continue;

                            // rules tie between 90% size of best and 110% size of best
                            if (matchCount <= best.Size * 1.111 && rarity > best.Rarity)
                                continue;
                        }

                        // A challenger with size from 90 up to 111.1 replaces the best only if its
                        // rarity is no higher. Above 111.1 it replaces the best regardless of
                        // rarity. Equal size and rarity lets the later group win.
                        best = new BestMorphGroupVote(i, matchCount, rarity);
                        bestMap[surfForm] = best;
                    }
                }
            }

            // Each surface form gives exactly one vote, to its final winner.
            var votes = new int[morphGroups.Count];
            foreach (BestMorphGroupVote best in bestMap.Values)
                votes[best.GroupId]++;

            var consensus = new List<MorphGroup>();
            for (int i = 0; i < morphGroups.Count; i++)
            {
                MorphGroup morphGroup = morphGroups[i];

                // A group needs at least two votes and at least half of its inflection set count,
                // using integer division. For example, with 5 sets the group needs 2 votes, and
                // with 7 sets it needs 3.
                if (votes[i] < 2)
                    continue;

                if (votes[i] < morphGroup.MorphGroupInfls.Length / 2)
                    continue;

                consensus.Add(morphGroup);
            }

            return consensus;
        }

        /// <summary>
        /// Widens each group in place. The first search runs from word to semantic over the verses
        /// holding any of the group's forms, and the three best semantic targets are taken. The
        /// second search runs from semantic to word over those targets' verses. Each new target
        /// word not in usedSurfs is then parsed under the group's root alone, and every parse is
        /// added as an inflection set.
        /// </summary>
        private void HypothesizeInflections(List<MorphGroup> glossMorphGroups, HashSet<string> usedSurfs)
        {
            var scorer = new BetaInvScorer();
            var morphJuncFinder = new JunctureFinder(wordCatSet, semanticCatSet, scorer);

            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, glossMorphGroups.Count, Localizer.Str("Morphology: Hypothesizing Inflections")))
            {
                foreach (MorphGroup morphGroup in glossMorphGroups)
                {
                    progressSession.Incr(1);
                    var roots = new List<Root>(1);
                    roots.Add(morphGroup.Root);
                    // The parser is limited to this group's root, and null is passed as the
                    // inflection limit, before the new words are parsed.
                    inflSystem.LimitRoots(roots);
                    inflSystem.LimitInfls(null);
                    // Starts empty and unions in the verse ids of every surface form, giving the
                    // verses where the group occurs.
                    int[] verseSeqIds = new int[0];
                    foreach (var mgi in morphGroup.MorphGroupInfls)
                    {
                        foreach (var surfForm in mgi.SurfForms)
                        {
                            verseSeqIds = ReverseCatalog.Union(verseSeqIds, wordCat.Reverse.LookupItemVerseSeqIds(new WordItem(surfForm)));
                        }
                    }

                    List<Juncture> junctures = morphJuncFinder.FindJunctures(wordCat, null, verseSeqIds);
                    if (junctures == null || junctures.Count == 0)
                        continue;

                    var scoredJunctures = new List<ScoredJuncture>(junctures.Count);
                    foreach (Juncture juncture in junctures)
                        scoredJunctures.Add(new ScoredJuncture(juncture, scorer.Score(juncture)));

                    // The order comes from ScoredJunctureScoreComparer, and the loop below takes
                    // at most its first three entries.
                    scoredJunctures.Sort(new ScoredJunctureScoreComparer());

                    verseSeqIds = new int[0];
                    for (int i = 0; i < 3 && i < scoredJunctures.Count; i++)
                    {
                        var semanticItem = scoredJunctures[i].Juncture.TrgtItem;
                        verseSeqIds = ReverseCatalog.Union(verseSeqIds, semanticCat.Reverse.LookupItemVerseSeqIds(semanticItem));
                    }
                    junctures = juncFinder.FindJunctures(semanticCat, null, verseSeqIds);
                    if (junctures == null || junctures.Count == 0)
                        continue;
                    foreach (var juncture in junctures)
                    {
                        string surfForm = ((WordItem)juncture.TrgtItem).Str;
                        // usedSurfs is only read here. Forms added to one group in this call can
                        // still be added to a later group.
                        if (usedSurfs.Contains(surfForm))
                            continue;

                        List<ParsedWord> parsedWords = inflSystem.ParseWord(surfForm);
                        foreach (var parsedWord in parsedWords)
                        {
                            var mgi = new MorphGroupInfl();
                            mgi.InflSet = parsedWord.InflSet;
                            mgi.SurfForms = new[] { parsedWord.Word };
                            mgi.MatchCount = parsedWord.MatchCount;
                            morphGroup.AddMorphGroupInfl(mgi);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Parses every word that is not too frequent and not already used, under the high-value
        /// inflections and no root limit. The parses are bucketed by root, and each root with at
        /// least two parses becomes a candidate. Its parses are merged by inflection set, with
        /// duplicate forms ignored. The candidates are then elected.
        /// </summary>
        private List<MorphGroup> HypothesizeMorphGroups(Dictionary<Infl, int> highValueInflFreqMap, HashSet<string> usedSurfs)
        {
            inflSystem.LimitRoots(null);
            inflSystem.LimitInfls(highValueInflFreqMap.Keys);

            var morhpGroupWordMap = new Dictionary<Root, List<ParsedWord>>();
            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, wordCat.Entries.Count, Localizer.Str("Parsing Words")))
            {
                for (int i = 0; i < wordCat.Entries.Count; i++)
                {
                    progressSession.Value = i;
                    var wordItem = (WordItem)wordCat.Entries[i].Item;
                    // Skips frequent words. With 2000 verses, a word whose entry count is above
                    // 100 is ignored.
                    if (wordCat.Entries[i].Count > wordCat.Corpus.Verses.Count / 20)
                        continue;
                    if (usedSurfs.Contains(wordItem.Str))
                        continue;
                    List<ParsedWord> parsedWords = inflSystem.ParseWord(wordItem.Str);
                    foreach (var parsedWord in parsedWords)
                    {
                        List<ParsedWord> morphGroup;
                        if (!morhpGroupWordMap.TryGetValue(parsedWord.Root, out morphGroup))
                            morhpGroupWordMap[parsedWord.Root] = morphGroup = new List<ParsedWord>();
                        morphGroup.Add(parsedWord);
                    }
                }
            }

            var nonGlossList = new List<List<ParsedWord>>(morhpGroupWordMap.Values);

            var morphGroups = new List<MorphGroup>();
            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, nonGlossList.Count, Localizer.Str("Morphology: Hypothesizing Groups")))
            {
                for (int i = 0; i < nonGlossList.Count; i++)
                {
                    progressSession.Incr(1);
                    List<ParsedWord> parsedWords = nonGlossList[i];
                    if (parsedWords.Count < 2)
                        continue;

                    var morphGroup = new MorphGroup();
                    morphGroup.Root = parsedWords[0].Root;
                    foreach (var parsedWord in parsedWords)
                    {
                        // Looks up by InflSet equality, so parses sharing a set collect their
                        // words into one entry. These inflection sets carry no MatchCount, so in
                        // the election each scored set counts 1.
                        MorphGroupInfl mgi = morphGroup[parsedWord.InflSet];
                        if (mgi != null)
                        {
                            mgi.AddSurfaceForm(parsedWord.Word);
                        }
                        else
                        {
                            mgi = new MorphGroupInfl();
                            mgi.InflSet = parsedWord.InflSet;
                            mgi.SurfForms = new[] { parsedWord.Word };
                            morphGroup.AddMorphGroupInfl(mgi);
                        }
                    }
                    morphGroups.Add(morphGroup);
                    // Releases the bucket once it has been turned into a group.
                    nonGlossList[i] = null;
                }
            }

            morphGroups = ElectMorphGroups(morphGroups, highValueInflFreqMap);

            return morphGroups;
        }

        /// <summary>
        /// The current winner for one surface form: the index of the group, its size, and its
        /// rarity from the scoring pass.
        /// </summary>
        private sealed class BestMorphGroupVote
        {
            public readonly int GroupId;
            public readonly int Size;
            public readonly double Rarity;

            public BestMorphGroupVote(int groupId, int size, double rarity)
            {
                GroupId = groupId;
                Size = size;
                Rarity = rarity;
            }
        }
    }
}
