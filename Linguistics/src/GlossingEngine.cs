/*
 * Finds, for a set of verses, the target-language items that co-occur with them, and reports per
 * verse which target instance scores best. GlossVerses builds a source catalog whose single
 * synthetic item occurs once in each requested verse. JunctureFinder then collects co-occurring
 * target items, which are scored with the Scorer or the Bayesian engine. The best-scoring instance
 * in each verse is picked, and a derived instance, such as a lemma, then replaces its origin word
 * where that derived item already won some verse.
 */
using System.Collections.Generic;
using System.Linq;
using SIL.Scripture;

namespace Linguistics
{
	public class GlossingEngine
	{
		private readonly CatalogSet trgtCatalogSet;
		private readonly Scorer scorer;

		public enum Algorithms {Simple, Bayes}
		/// <summary>
		/// Chooses how GlossItem scores junctures; Simple is the default.
		/// </summary>
		public Algorithms Algorithm = Algorithms.Simple;

		public GlossingEngine(CatalogSet trgtCatalogSet, Scorer scorer)
		{
			this.trgtCatalogSet = trgtCatalogSet;
			this.scorer = scorer;
		}

		public List<VerseResult> GlossVerses(List<VerseRef> verseRefs)
		{
			var verseCollection = VerseRefsToVerseCollection(verseRefs);
			return GlossVerses(verseCollection);
		}

		/// <summary>
		/// Converts references to English versification and drops duplicates, returning their
		/// string forms; two references to the same English verse give one entry.
		/// </summary>
		public static List<object> VerseRefsToVerseCollection(List<VerseRef> verseRefs)
		{
			Dictionary<object, object> verseCollection = new Dictionary<object, object>(verseRefs.Count);
			foreach (var vr in verseRefs)
			{
				VerseRef normalizedVerseRef = vr.Clone();
				if (normalizedVerseRef.Versification != ScrVers.English)
					normalizedVerseRef.ChangeVersification(ScrVers.English);
				verseCollection[normalizedVerseRef.ToString()] = "";
			}
			return verseCollection.Keys.ToList();
		}

		public static CatalogSet CreateVersesCatalogSet(CatalogSet trgtCatalogSet, IEnumerable<object> verseRefs)
		{
			// The catalog shares the target corpus, so the verse sequence ids looked up below line
			// up with the target catalogs.
			var glossWordsCat = new Catalog(trgtCatalogSet.Corpus, typeof(GlossWordsItem));
			var entry = glossWordsCat.GenerateEntry(GlossWordsItem.Item);
			foreach (object vr in verseRefs)
			{
				var instance = new List<Instance>(1);
				// The instance has zero index and length; one per verse is enough to tie the item
				// to that verse.
				instance.Add(new Instance(entry, 0, 0));
				int seqId = trgtCatalogSet.Corpus.LookupVerseSeqId(vr);
				glossWordsCat.AddVerseInstances(seqId, instance);
			}
			glossWordsCat.Seal();
			CatalogSet glossCatalogSet = new CatalogSet(glossWordsCat.Corpus);
			glossCatalogSet.AddCatalog(glossWordsCat);
			return glossCatalogSet;
		}

		public List<VerseResult> GlossVerses(IEnumerable<object> verseRefs)
		{
			CatalogSet glossCatalogSet = CreateVersesCatalogSet(trgtCatalogSet, verseRefs);
			JunctureFinder jf = new JunctureFinder(glossCatalogSet, trgtCatalogSet, scorer);
			var junctures = jf.FindJunctures(GlossWordsItem.Item);
			return GlossItem(glossCatalogSet, GlossWordsItem.Item, junctures);
		}

		private List<VerseResult> GlossItem(CatalogSet srcCatalogSet, Item srcItem, List<Juncture> junctures)
		{
			Catalog srcCat = srcCatalogSet[srcItem.GetType()];

			// Maps each target item to its scored juncture; Dictionary.Add throws if two junctures
			// share a target item.
			Dictionary<Item, ScoredJuncture> itemMap = new Dictionary<Item, ScoredJuncture>(junctures.Count);
			switch (Algorithm)
			{
				case Algorithms.Simple:
					foreach (Juncture j in junctures)
						itemMap.Add(j.TrgtItem, new ScoredJuncture(j, scorer.Score(j)));
					break;
				case Algorithms.Bayes:
					var engine = new BayesianEngine(srcCatalogSet, trgtCatalogSet);
					foreach (var j in engine.ScoreBayes(srcItem, junctures))
						itemMap.Add(j.Juncture.TrgtItem, j);
					break;
			}

			// find the highest scoring target language instances of the source language word at each verse
			var verseResults = new List<VerseResult>();
			// Per verse, the first matching instance is taken and later ones replace it only with
			// a strictly higher score, so ties keep the earlier one. A verse with no scored
			// instance gets a null instance and score 0.
			foreach (int srcVerse in srcCat.Reverse.LookupItemVerseSeqIds(srcItem))
			{
				double maxScore = 0;
				Instance maxInstance = null;
				foreach (var catalog in trgtCatalogSet.Catalogs)
				{
					foreach (Instance instance in catalog.GetVerseInstances(srcVerse))
					{
						if (!itemMap.TryGetValue(instance.Entry.Item, out var j))
							continue;
						if (maxInstance == null)
						{
							maxScore = j.Score;
							maxInstance = instance;
						}
						else if (j.Score > maxScore)
						{
							maxScore = j.Score;
							maxInstance = instance;
						}
					}
				}
				verseResults.Add(new VerseResult(trgtCatalogSet.Corpus.Verses[srcVerse], maxInstance, maxScore));
			}

			// Derived items that won at least one verse; only these may replace their origin
			// instances below.
			var derivedSet = new HashSet<Item>();
			foreach (VerseResult verseResult in verseResults)
			{
				if (verseResult.Instance is DerivedInstance)
					derivedSet.Add(verseResult.Instance.Entry.Item);
			}

			// If the word "walked" wins verse 5 and the lemma [walk] won verse 3, the lemma
			// instance derived from verse 5's "walked" becomes its result, while the score stays
			// the word's.
			foreach (VerseResult verseResult in verseResults)
			{
				foreach (var catalog in trgtCatalogSet.Catalogs)
				{
					// Catalogs without an origin are not derived, so they are skipped.
					if (catalog.Origin == null)
						continue;

					foreach (Instance instance in catalog.GetVerseInstances(verseResult.Verse))
					{
						var derivedInstance = instance as DerivedInstance;
						if (derivedInstance != null)
						{
							if (derivedInstance.OriginInstance == verseResult.Instance)
							{
								if (derivedSet.Contains(instance.Entry.Item))
									verseResult.Instance = instance;
							}
						}
					}
				}
			}

			return verseResults;
		}

		private sealed class GlossWordsItem : Item
		{
			/// <summary>
			/// Single shared item standing for the requested verses in the synthetic source
			/// catalog.
			/// </summary>
			public static readonly GlossWordsItem Item = new GlossWordsItem();

			private GlossWordsItem()
			{
			}

			public override string ToString()
			{
				return "Gloss Words";
			}
		}
	}

	public sealed class VerseResult
	{
		public readonly Verse Verse;
		public readonly double Score;
		public Instance Instance;

		public VerseResult(Verse verse, Instance instance, double score)
		{
			this.Verse = verse;
			this.Instance = instance;
			Score = score;
		}
	}
}
