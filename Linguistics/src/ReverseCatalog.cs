/*
 * Precomputes, for each entry of a catalog, the ascending list of verse sequence ids it occurs in
 * and, when the catalog has an origin, the distinct origin entries its derived instances came
 * from. Both tables are indexed by Entry.SeqId, so lookups are array reads. The static set
 * operations merge two sorted, duplicate-free verse id arrays in one linear pass, which is why
 * entryVerses must stay ascending.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace Linguistics
{
	/// <summary>
	/// Utility class to provide quick lookups of the verses and origin entries of an Item
	/// </summary>
	public class ReverseCatalog
	{
		/// <summary>
		/// Kept so item lookups can resolve an Item to its Entry.
		/// </summary>
		private readonly Catalog catalog;
		/// <summary>
		/// entryVerses[seqId] holds ascending, distinct verse ids for that entry.
		/// </summary>
		private readonly int[][] entryVerses;
		/// <summary>
		/// Stays null unless the catalog has an origin.
		/// </summary>
		private readonly List<Entry>[] originEntries;

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="ReverseCatalog"/> class.
		/// </summary>
		/// <param name="catalog">The catalog.</param>
		/// ------------------------------------------------------------------------------------
		public ReverseCatalog(Catalog catalog)
		{
			this.catalog = catalog;
			// Records the last verse each entry was added to, starting at -1 so verse 0 counts as
			// new; since verses are visited in ascending order, this drops repeat occurrences
			// within a verse without searching the list.
			int[] lastItemVerseId = new int[catalog.Entries.Count];
			for (int i = 0; i < lastItemVerseId.Length; i++)
				lastItemVerseId[i] = -1;
			List<int>[] tempEntryVerses = new List<int>[catalog.Entries.Count];
			for (int i = 0; i < tempEntryVerses.Length; i++)
				tempEntryVerses[i] = new List<int>();
			for (int verseId = 0; verseId < catalog.Corpus.Verses.Count; verseId++)
			{
				foreach (Instance inst in catalog.GetVerseInstances(verseId))
				{
					if (verseId > lastItemVerseId[inst.Entry.SeqId])
					{
						tempEntryVerses[inst.Entry.SeqId].Add(verseId);
						lastItemVerseId[inst.Entry.SeqId] = verseId;
					}
				}
			}
			entryVerses = new int[catalog.Entries.Count][];
			for (int i = 0; i < entryVerses.Length; i++)
				entryVerses[i] = tempEntryVerses[i].ToArray();

			// Only instances that are DerivedInstance contribute, and the Contains check keeps
			// each origin entry once per entry, in first-seen order.
			if (catalog.Origin != null)
			{
				List<Entry>[] tempOriginEntries = new List<Entry>[catalog.Entries.Count];
				for (int i = 0; i < tempOriginEntries.Length; i++)
					tempOriginEntries[i] = new List<Entry>();
				for (int verseId = 0; verseId < catalog.Corpus.Verses.Count; verseId++)
				{
					foreach (Instance inst in catalog.GetVerseInstances(verseId))
					{
						DerivedInstance di = inst as DerivedInstance;
						if (di != null)
						{
							if (!tempOriginEntries[inst.Entry.SeqId].Contains(di.OriginInstance.Entry))
								tempOriginEntries[inst.Entry.SeqId].Add(di.OriginInstance.Entry);
						}
					}
				}

				originEntries = tempOriginEntries;
			}
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Lookups the item verse seq ids.
		/// </summary>
		/// <param name="entry">The entry.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public int[] LookupItemVerseSeqIds(Entry entry)
		{
			return entryVerses[entry.SeqId];
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Lookups the item verse seq ids.
		/// </summary>
		/// <param name="item">The item.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public int[] LookupItemVerseSeqIds(Item item)
		{
			// An item absent from the catalog yields an empty array rather than null.
			Entry entry = catalog.GetEntryByItem(item);
			return entry == null ? new int[0] : LookupItemVerseSeqIds(entry);
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Lookups the item origin entries.
		/// </summary>
		/// <param name="entry">The entry.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public List<Entry> LookupItemOriginEntries(Entry entry)
		{
			// Returns the stored list itself, so callers that modify it change later lookups.
			return originEntries[entry.SeqId];
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Counts the intersections.
		/// </summary>
		/// <param name="vsidsA">The vsids A.</param>
		/// <param name="vsidsB">The vsids B.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public static int CountIntersections(int[] vsidsA, int[] vsidsB)
		{
			// Both inputs must be sorted ascending; i only moves forward through B while j walks
			// A, so the pass is linear. Example: A=[1,3,5], B=[3,4,5]: 1 meets B[0]=3 and misses,
			// 3 matches, 5 skips 4 and matches, giving 2.
			int counter = 0;
			int i = 0;
			for (int j = 0; j < vsidsA.Length; j++)
			{
				while (i < vsidsB.Length && vsidsB[i] < vsidsA[j])
					i++;
				// Once B is exhausted no later value of A can match.
				if (i >= vsidsB.Length)
					break;
				if (vsidsB[i] == vsidsA[j])
					counter++;
			}
			return counter;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Intersections the specified vsids A.
		/// </summary>
		/// <param name="vsidsA">The vsids A.</param>
		/// <param name="vsidsB">The vsids B.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public static int[] Intersection(int[] vsidsA, int[] vsidsB)
		{
			// Sized for the worst case where every value of A matches, then trimmed to the matches
			// found; the example above gives [3,5].
			int[] result = new int[vsidsA.Length];
			int resultCounter = 0;
			int i = 0;
			for (int j = 0; j < vsidsA.Length; j++)
			{
				while (i < vsidsB.Length && vsidsB[i] < vsidsA[j])
					i++;
				if (i >= vsidsB.Length)
					break;
				if (vsidsB[i] == vsidsA[j])
					result[resultCounter++] = vsidsA[j];
			}
			var gloss = new int[resultCounter];
			Array.Copy(result, gloss, resultCounter);
			return gloss;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Unions the specified vsids A.
		/// </summary>
		/// <param name="vsidsA">The vsids A.</param>
		/// <param name="vsidsB">The vsids B.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public static int[] Union(int[] vsidsA, int[] vsidsB)
		{
			// Sized for no shared values; equal values are emitted once, so A=[1,3,5], B=[3,4,5]
			// fills four of six slots with [1,3,4,5] before trimming.
			int[] result = new int[vsidsA.Length + vsidsB.Length];
			int resultCounter = 0;
			int i = 0;
			int j = 0;
			while (i < vsidsA.Length || j < vsidsB.Length)
			{
				// When one array is exhausted, the rest of the other is copied in order.
				if (i >= vsidsA.Length)
				{
					result[resultCounter++] = vsidsB[j];
					j++;
				}
				else if (j >= vsidsB.Length)
				{
					result[resultCounter++] = vsidsA[i];
					i++;
				}
				else if (vsidsA[i] > vsidsB[j])
				{
					result[resultCounter++] = vsidsB[j];
					j++;
				}
				else if (vsidsA[i] < vsidsB[j])
				{
					result[resultCounter++] = vsidsA[i];
					i++;
				}
				else
				{
					result[resultCounter++] = vsidsA[i];
					i++;
					j++;
				}
			}
			var gloss = new int[resultCounter];
			Array.Copy(result, gloss, resultCounter);
			return gloss;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Subtract B from A.
		/// </summary>
		/// <param name="vsidsA">The vsids A.</param>
		/// <param name="vsidsB">The vsids B.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public static int[] Difference(int[] vsidsA, int[] vsidsB)
		{
			// Keeps values of A not present in B; j skips B values below the current A, and a
			// match drops the value from both, so the same example gives [1].
			int[] result = new int[vsidsA.Length];
			int resultCounter = 0;
			int i = 0;
			int j = 0;
			while (i < vsidsA.Length)
			{
				// Once B runs out, every remaining value of A is kept.
				if (j >= vsidsB.Length)
				{
					result[resultCounter++] = vsidsA[i];
					i++;
				}
				else if (vsidsA[i] > vsidsB[j])
				{
					j++;
				}
				else if (vsidsA[i] < vsidsB[j])
				{
					result[resultCounter++] = vsidsA[i];
					i++;
				}
				else
				{
					i++;
					j++;
				}
			}
			var gloss = new int[resultCounter];
			Array.Copy(result, gloss, resultCounter);
			return gloss;
		}
	}
}
