/*
 * Guesses whether a word list is mainly prefixing, suffixing, both, or neither. It uses an
 * expectation-maximization style loop over every way of cutting each word into a stem of at least
 * three characters and an affix of at most six. IterateN seeds random split scores, then Iterate
 * repeatedly normalizes them per word, totals them per stem and per affix, and re-scores each
 * split from those totals. The fields ws, pc, frag1 and frag2 are shared state that each IterateN
 * call replaces, so GetFinalSplits must follow the IterateN run that used the same splitter.
 * Analyse splits in the stronger direction first and then splits the resulting stems the other
 * way.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;

namespace Linguistics
{
	public class EMMorphAnalyzer
	{
		/// <summary>
		/// Shortest stem a split may leave; words shorter than this get no candidate splits at all
		/// and so count as unsplit.
		/// </summary>
		private const int minStemLen = 3;
		/// <summary>
		/// Longest affix a split may cut off; for a 12-character word only cuts leaving a stem of 6
		/// or more are tried.
		/// </summary>
		private const int maxInflLen = 6;

		/// <summary>
		/// The fixed seed makes the starting scores, and so every result, repeat from run to run.
		/// </summary>
		private readonly Random rand = new Random(0);
		private readonly List<string> words;
		/// <summary>
		/// Stem and affix fragments keyed by their text, rebuilt in every iteration from splits
		/// scoring at least 0.01.
		/// </summary>
		private Dictionary<string, Frag> frag1;
		private Dictionary<string, Frag> frag2;
		private string[] ws;
		/// <summary>
		/// pc[i][j] is the current score of the j-th split the active splitter returns for ws[i];
		/// the alignment holds because the splitters return the same splits in the same order on
		/// each call.
		/// </summary>
		private double[][] pc;
		/// <summary>
		/// Unsplit and total word counts from the latest normalization pass, which IterateN turns
		/// into a rate.
		/// </summary>
		private int nosplit;
		private int processedWords;
		private double suffixRate;
		private double prefixRate;

		public EMMorphAnalyzer(IEnumerable<string> words)
		{
			this.words = new List<string>(words);
		}

		public MorphTypes GuessMorphType()
		{
			List<Analysis> analyses = Analyse();
			if (analyses.Count == 0)
				return MorphTypes.None;

			// Dividing the analysis count by the number of distinct stem+suffix strings measures
			// how many analyses differ only in their prefix: 10 analyses with 6 distinct strings
			// give 10/6 - 1 ≈ 0.67. prefixRatio does the same for prefix+stem, so a high
			// suffixRatio points to prefixing and is mapped that way below.
			double suffixRatio = (double) analyses.Count /
				analyses.Select(a => a.Stem + a.Suffix).Distinct().Count() - 1;
			double prefixRatio = (double) analyses.Count /
				analyses.Select(a => a.Prefix + a.Stem).Distinct().Count() - 1;

			if (suffixRatio > 0.4 && prefixRatio > 0.4)
			{
				return MorphTypes.Affix;
			}
			if (suffixRatio > 0.4)
			{
				return MorphTypes.Prefix;
			}
			if (prefixRatio > 0.4)
			{
				return MorphTypes.Suffix;
			}
			return MorphTypes.None;
		}

		private List<Analysis> Analyse()
		{
			using (IProgressSession session = Progress.Mgr.StartTask(0, 3, Localizer.Str("Pre-analysing morphology")))
			{
				// Each IterateN must be followed by GetFinalSplits with the same splitter before
				// the next IterateN, since the next run overwrites ws and pc.
				prefixRate = IterateN(10, words, PrefixSplit);
				List<Split> prefSplits = GetFinalSplits(PrefixSplit);
				session.Incr();
				suffixRate = IterateN(10, words, SuffixSplit);
				List<Split> suffSplits = GetFinalSplits(SuffixSplit);
				session.Incr();

				// If under 40% of words keep split mass in both directions, every word is returned
				// whole with no affixes.
				if (suffixRate < 0.4 && prefixRate < 0.4)
					return words.Select(w => new Analysis { Stem = w }).ToList();
				// Equal rates go to the prefix-first branch.
				if (suffixRate > prefixRate)
				{
					// Stems are made distinct so ToDictionary gets one key per stem, and every
					// suffix split's stem is among the keys.
					var stems = suffSplits.Select(s => s.Stem).Distinct().ToList();
					prefixRate = IterateN(10, stems, PrefixSplit);
					prefSplits = GetFinalSplits(PrefixSplit);
					Dictionary<string, Split> prefSplitDict = prefSplits.ToDictionary(s => s.Item);
					// Each suffix split is joined with the prefix split of its stem; a stem that
					// stayed unsplit yields a null Prefix.
					return suffSplits.Select(ss => new Analysis { Suffix = ss.Infl, Prefix = prefSplitDict[ss.Stem].Infl, Stem = prefSplitDict[ss.Stem].Stem }).ToList();
				}
				else
				{
					var stems = prefSplits.Select(s => s.Stem).Distinct().ToList();
					suffixRate = IterateN(10, stems, SuffixSplit);
					suffSplits = GetFinalSplits(SuffixSplit);
					Dictionary<string, Split> suffSplitDict = suffSplits.ToDictionary(s => s.Item);
					return prefSplits.Select(ss => new Analysis { Prefix = ss.Infl, Suffix = suffSplitDict[ss.Stem].Infl, Stem = suffSplitDict[ss.Stem].Stem }).ToList();
				}
			}
		}

		/// <summary>
		/// Picks each word's highest-scoring split, keeping the first on ties, and accepts it only
		/// if that raw score from the last re-estimation exceeds 0.3. Otherwise, or when there are
		/// no candidate splits, the word stands as its own stem with a null affix.
		/// </summary>
		private List<Split> GetFinalSplits(Func<string, List<Split>> splitter)
		{
			List<Split> finalSplits = new List<Split>();
			for (int i = 0; i < ws.Length; i++)
			{
				var splits = splitter(ws[i]);
				// only take splits with high probabilities
				double maxProb = 0;
				int maxSplit = -1;
				for (int j = 0; j < splits.Count; j++)
				{
					if (pc[i][j] > maxProb || maxSplit == -1)
					{
						maxProb = pc[i][j];
						maxSplit = j;
					}
				}

				Split finalSplit;
				if (maxSplit != -1 && maxProb > 0.3)
					finalSplit = splits[maxSplit];
				else
					finalSplit = new Split { Item = ws[i], Stem = ws[i], Infl = null };
				finalSplits.Add(finalSplit);
			}
			return finalSplits;
		}

		/// <summary>
		/// Cuts s at each position from minStemLen to its end, skipping cuts that leave more than
		/// maxInflLen characters: "walking" gives wal|king, walk|ing, walki|ng, walkin|g and
		/// walking with an empty affix.
		/// </summary>
		private List<Split> SuffixSplit(string s)
		{
			var splits = new List<Split>(s.Length);
			for (int i = minStemLen; i <= s.Length; i++)
			{
				if (s.Length - i > maxInflLen)
					continue;

				string stem = i == s.Length ? s : s.Substring(0, i);
				string infl = i == s.Length ? "" : s.Substring(i);
				splits.Add(new Split
				{
					Item = s,
					Stem = stem,
					Infl = infl
				});
			}
			return splits;
		}

		/// <summary>
		/// Mirror of SuffixSplit: the stem is the end of the word and the affix its beginning, with
		/// lengths and cuts taken on the UnicodeString form of s.
		/// </summary>
		private List<Split> PrefixSplit(string s)
		{
			var splits = new List<Split>(s.Length);
			var us = UnicodeString.Create(s);
			for (int i = minStemLen; i <= us.Length; i++)
			{
				if (us.Length - i > maxInflLen)
					continue;

				string stem = (string) (i == us.Length ? us : us.Substring(us.Length - i));
				string infl = i == us.Length ? "" : (string) us.Substring(0, us.Length - i);
				splits.Add(new Split
				{
					Item = s,
					Stem = stem,
					Infl = infl
				});
			}
			return splits;
		}

		private void InitIterations(List<string> items)
		{
			ws = items.ToArray();
			// Rows stay null so the first Iterate seeds them.
			pc = new double[items.Count][];
			frag1 = new Dictionary<string, Frag>();
			frag2 = new Dictionary<string, Frag>();
		}

		/// <summary>
		/// Returns the share of items that still had split mass above 0.01 in the last round's
		/// normalization, which sees scores from the round before; 80 of 100 words gives 0.8.
		/// </summary>
		private double IterateN(int n, List<string> items, Func<string, List<Split>> splitter)
		{
			InitIterations(items);

			for (int i = 0; i < n; i++)
				Iterate(splitter);

			return ((double) processedWords - nosplit) / processedWords;
		}

		private void Iterate(Func<string, List<Split>> splitter)
		{
			nosplit = 0;
			processedWords = 0;
			for (int i = 0; i < ws.Length; i++)
			{
				var splits = splitter(ws[i]);
				if (pc[i] == null)
				{
					pc[i] = new double[splits.Count];
					for (int j = 0; j < splits.Count; j++)
					{
						// Starting scores fall in [0.2, 0.8), so no split begins at zero.
						pc[i][j] = rand.NextDouble() * 0.6 + 0.2;
					}
				}

				double sumprob = 0;
				for (int j = 0; j < pc[i].Length; j++)
				{
					sumprob += pc[i][j];
				}
				// Rows that re-estimation zeroed out (sum at most 0.01) are left as they are and
				// count as unsplit.
				if (sumprob > 0.01)
				{
					for (int j = 0; j < pc[i].Length; j++)
						pc[i][j] /= sumprob;
				}
				else
				{
					nosplit++;
				}
				processedWords++;
			}

			frag1.Clear();
			frag2.Clear();
			for (int i = 0; i < ws.Length; i++)
			{
				var splits = splitter(ws[i]);
				for (int j = 0; j < splits.Count; j++)
				{
					Split split = splits[j];
					// Splits below 0.01 add nothing, so a stem or affix found only in such splits
					// is missing from the tables and its splits score 0 below.
					if (pc[i][j] < 0.01)
						continue;

					Frag frag;
					if (!frag1.TryGetValue(split.Stem, out frag))
					{
						frag = new Frag(split.Stem);
						frag1[split.Stem] = frag;
					}

					Frag frag2;
					if (!this.frag2.TryGetValue(split.Infl, out frag2))
					{
						frag2 = new Frag(split.Infl);
						this.frag2[split.Infl] = frag2;
					}

					frag.N++;
					frag.X += pc[i][j];

					frag2.N++;
					frag2.X += pc[i][j];
				}
			}

			for (int i = 0; i < ws.Length; i++)
			{
				var splits = splitter(ws[i]);
				for (int j = 0; j < splits.Count; j++)
				{
					Split split = splits[j];
					frag1.TryGetValue(split.Stem, out var f1);
					frag2.TryGetValue(split.Infl, out var f2);
					double prob = 1;
					if (f1 != null && f2 != null)
					{
						// A stem seen in 4 splits with mass 2.0 gives 2/5 = 0.4; an affix seen 50
						// times with mass 20 gives 20/51 ≈ 0.39. The product ≈ 0.157 survives
						// because 4 ≥ 2, 50 ≥ 5 and 4 × 50 = 200 ≥ 100.
						prob *= f1.X / (f1.N + 1);
						prob *= f2.X / (f2.N + 1);
						// Stems seen under twice, affixes seen under five times, or pairs whose
						// counts multiply to under 100 are scored zero.
						if (f1.N < 2 || f2.N < 5 || f1.N * f2.N < 100)
							prob = 0;
						if (prob < 0.01)
							prob = 0;
					}
					else
					{
						prob = 0;
					}
					pc[i][j] = prob;
				}
			}
		}

		/// <summary>
		/// One candidate cut of Item; Infl is empty for the no-affix cut and null only in fallback
		/// results from GetFinalSplits.
		/// </summary>
		private sealed class Split
		{
			public string Item;
			public string Stem;
			public string Infl;
		}

		/// <summary>
		/// A null Prefix or Suffix means none was found; ToString shows pre&lt;stem&gt;suf.
		/// </summary>
		private sealed class Analysis
		{
			public string Stem;
			public string Prefix;
			public string Suffix;

			public override string ToString()
			{
				return (Prefix != null ? Prefix + "<" : "") + Stem + (Suffix != null ? ">" + Suffix : "");
			}
		}

		/// <summary>
		/// Per-iteration totals for one stem or affix string: N counts the splits it appears in, X
		/// sums their scores.
		/// </summary>
		private class Frag
		{
			public string S;
			public double X;
			public int N;

			public Frag(string s)
			{
				S = s;
			}

			public override string ToString()
			{
				return $"{S}  {X}/{N}";
			}
		}
	}
}
