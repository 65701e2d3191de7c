/*
 * Counts, for one source item, how often each target-language entry occurs in the verses where
 * that item occurs, and turns viable counts into Juncture records. ScoredJuncture attaches a
 * score, and ScoredJunctureScoreComparer orders scored junctures from highest score to lowest. The
 * scorer is consulted twice: once per instance, to skip entries whose frequency rules them out,
 * and once per finished juncture.
 */
using System.Collections;
using System.Collections.Generic;

namespace Linguistics
{
	public class Juncture
	{
		public Catalog SrcCatalog;
		public Catalog TrgtCatalog;
		public Item SrcItem;
		public Item TrgtItem;
		/// <summary>
		/// VerseCount is the corpus verse total, SrcCount the number of source verses, TrgtCount
		/// the target entry's total count, and MatchCount the number of source verses containing
		/// it.
		/// </summary>
		public int SrcCount;
		public int TrgtCount;
		public int MatchCount;
		public int VerseCount;

		public Juncture(Catalog srcCatalog, Catalog trgtCatalog, Item srcItem, Item trgtItem,
			int verseCount, int srcCount, int trgtCount, int matchCount)
		{
			SrcCatalog = srcCatalog;
			TrgtCatalog = trgtCatalog;
			SrcItem = srcItem;
			TrgtItem = trgtItem;
			VerseCount = verseCount;
			SrcCount = srcCount;
			TrgtCount = trgtCount;
			MatchCount = matchCount;
		}
	}

	public class ScoredJuncture
	{
		public Juncture Juncture;
		public double Score;

		public ScoredJuncture(Juncture juncture, double score)
		{
			Juncture = juncture;
			Score = score;
		}
	}

	public class ScoredJunctureScoreComparer : IComparer, IComparer<ScoredJuncture>
	{
		public int Compare(object x, object y)
		{
			var x1 = x as ScoredJuncture;
			var y1 = y as ScoredJuncture;
			// Arguments are swapped so higher scores sort first.
			return y1.Score.CompareTo(x1.Score);
		}

		public int Compare(ScoredJuncture x, ScoredJuncture y)
		{
			return y.Score.CompareTo(x.Score);
		}
	}

	public sealed class JunctureFinder
	{
		private readonly CatalogSet srcCatalogSet;
		private readonly CatalogSet trgtCatalogSet;
		private readonly Scorer scorer;

		public JunctureFinder(CatalogSet srcCatalogSet, CatalogSet trgtCatalogSet, Scorer scorer)
		{
			this.srcCatalogSet = srcCatalogSet;
			this.trgtCatalogSet = trgtCatalogSet;
			this.scorer = scorer;
		}

		public List<Juncture> FindJunctures(Item item)
		{
			// Returns null, not an empty list, when the item's catalog or entry is missing.
			Catalog srcCat = srcCatalogSet[item.GetType()];
			if (srcCat == null)
				return null;
			Entry srcEntry = srcCat[item];
			return srcEntry == null ? null : FindJunctures(srcEntry);
		}

		public List<Juncture> FindJunctures(Entry entry)
		{
			Catalog srcCat = srcCatalogSet[entry.Item.GetType()];
			if (srcCat == null)
				return null;
			int[] verseSeqIds = srcCat.Reverse.LookupItemVerseSeqIds(entry.Item);
			return FindJunctures(srcCat, entry.Item, verseSeqIds);
		}

		public List<Juncture> FindJunctures(Catalog srcCat, Item srcItem, int[] verseSeqIds)
		{
			var junctures = new List<Juncture>();
			foreach (Catalog trgtCat in trgtCatalogSet.Catalogs)
			{
				// Indexed by Entry.SeqId, so every seq id in trgtCat must be below its entry
				// count; only entries actually seen get a stat.
				EntryStat[] stats = new EntryStat[trgtCat.Entries.Count];
				EntryStat firstNewStat = null;

				for (int i = 0; i < verseSeqIds.Length; i++)
				{
					int verseSeqId = verseSeqIds[i];
					foreach (Instance instance in trgtCat.GetVerseInstances(verseSeqId))
					{
						if (!scorer.IsViable(verseSeqIds.Length, instance.Entry.Count))
							continue;
						EntryStat stat = stats[instance.Entry.SeqId];
						if (stat == null)
						{
							stat = new EntryStat(instance.Entry);
							stats[instance.Entry.SeqId] = stat;
							// New stats are chained through Next, so the loop below visits only
							// the entries seen, in reverse order of first sight, without scanning
							// the whole array.
							stat.Next = firstNewStat;
							firstNewStat = stat;
						}
						// Counts a verse once however often the entry occurs in it: source verses
						// [4, 9, 12] with the entry twice in 9 and once in 12 give MatchCount 2.
						// Repeats are detected only against the last verse recorded.
						if (stat.LastVerseSeqId != verseSeqId)
						{
							stat.MatchCount++;
							stat.LastVerseSeqId = verseSeqId;
						}
					}
				}

				for (EntryStat stat = firstNewStat; stat != null; stat = stat.Next)
				{
					var juncture = new Juncture(srcCat, trgtCat, srcItem, stat.Entry.Item,
						trgtCat.Corpus.Verses.Count, verseSeqIds.Length, stat.Entry.Count, stat.MatchCount);
					if (scorer.IsViable(juncture))
						junctures.Add(juncture);
				}
			}
			return junctures;
		}

		private sealed class EntryStat
		{
			public readonly Entry Entry;
			public int MatchCount;
			public int LastVerseSeqId;
			public EntryStat Next;

			public EntryStat(Entry entry)
			{
				Entry = entry;
				MatchCount = 0;
				// -1 matches no verse seq id, so the first verse seen always counts.
				LastVerseSeqId = -1;
			}
		}
	}
}
