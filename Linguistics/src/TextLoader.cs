/*
 * Builds catalog sets for a project, or for a project and a model text, by running itemizers in a
 * fixed order. Words come first, then either a lemma list or a morphology, then morphs, then
 * phrases, and last reverse lookups for every catalog. A morphology is read from a per-corpus XML
 * cache if one is newer than the corpus; otherwise its type is guessed from the word list, it is
 * analysed against a SemanticDB and the cache is rewritten. Every path is rooted in the glossing
 * directory.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Linguistics.Morph;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PtxUtils.Progress;
using SIL.IO;

namespace Linguistics
{
	public class TextLoader
	{
		/// <summary>
		/// All three base paths point at the glossing directory: corpus caches, morphology files
		/// and the SemanticDB are all looked up there.
		/// </summary>
		public readonly string CorpusCacheBasePath;
		private readonly string morphologyBasePath;
		private readonly string lemmaListBasePath;

		public TextLoader()
		{
			CorpusCacheBasePath = ScrTextCollection.GlossingDirectory;
			morphologyBasePath = ScrTextCollection.GlossingDirectory;
			lemmaListBasePath = ScrTextCollection.GlossingDirectory;
		}

		/// <summary>
		/// Builds the corpus through the cache path and loads the project's own lemma list, which
		/// may be null.
		/// </summary>
		public void LoadText(ScrText project, int prjPhraseLength, out CatalogSet prjCatalogSet, out MorphTypes morphologyType)
		{
			Corpus prjCorpus = Paratext.CreateCorpus(project, CorpusCacheBasePath);
			LoadText(prjCorpus, LemmaList.LoadLemmaList(project), prjPhraseLength, project,
				out prjCatalogSet, out morphologyType);
		}

		public void LoadText(Corpus prjCorpus, LemmaList lemmaList, int prjPhraseLength, ScrText scrText,
			out CatalogSet prjCatalogSet, out MorphTypes morphologyType)
		{
			prjCatalogSet = new CatalogSet(prjCorpus);

			// The word catalog has to exist before morphology, because CreateOrLoadMorphology
			// reads prjCatalogSet[typeof(WordItem)].
			using (IProgressSession sess = Progress.Mgr.StartTask(0, 6))
			{
				// Words are normalized with the project's own Normalize rather than the itemizer's
				// default.
				Itemizer itemizer = new WordItemizer {NormalizeFunction = s => scrText.Normalize(s)};
				itemizer.Itemize(prjCatalogSet);
				sess.Incr();

				MorphGroup[] prjMorphGroups = null;
				sess.Incr();

				// A lemma list replaces morphology entirely and reports None. Otherwise the out
				// type comes from the cache or the analysis, so it is assigned on both branches.
				if (lemmaList != null)
				{
					itemizer = new LemmaItemizer(lemmaList);
					itemizer.Itemize(prjCatalogSet);
					morphologyType = MorphTypes.None;
				}
				else
					prjMorphGroups = CreateOrLoadMorphology(prjCorpus, prjCorpus.LastModified, prjCatalogSet[typeof(WordItem)], out morphologyType);
				sess.Incr();

				// Null when a lemma list was used or no SemanticDB was found. An empty array,
				// cached for type None, still runs MorphItemizer, which then has nothing to add.
				if (prjMorphGroups != null)
				{
					MorphItemizer morphItemizer = new MorphItemizer(prjMorphGroups);
					morphItemizer.Itemize(prjCatalogSet);
				}
				sess.Incr();

				// Phrases of 2 up to prjPhraseLength words are built only when the length exceeds
				// 1.
				if (prjPhraseLength > 1)
				{
					itemizer = new PhraseItemizer(2, prjPhraseLength);
					itemizer.Itemize(prjCatalogSet);
				}
				sess.Incr();

				// Reverse lookups are made last, after all itemizers, so the phrase and morph
				// catalogs get them too.
				using (IProgressSession sess2 = Progress.Mgr.StartTask(0, prjCatalogSet.Catalogs.Count(), Localizer.Str("Generating Lookups")))
				{
					foreach (Catalog catalog in prjCatalogSet.Catalogs)
					{
						catalog.GenerateReverse();
						sess2.Incr();
					}
				}
			}
		}

		/// <summary>
		/// Loads project and model together. Both catalog sets are limited to the part of the two
		/// corpora that IntersectCorpuses keeps, and the model's lemma list, possibly null, is
		/// handed back.
		/// </summary>
		public void LoadTexts(ScrText project, ScrText model, int prjPhraseLength,
			out CatalogSet prjCatalogSet, out CatalogSet mdlCatalogSet, out LemmaList mdlLemmaList,
			out MorphTypes prjMorphologyType)
		{
			Corpus prjCorpus, mdlCorpus;
			using (IProgressSession sess = Progress.Mgr.StartTask(0, 2))
			{
				prjCorpus = Paratext.CreateCorpus(project, CorpusCacheBasePath);
				sess.Incr();

				mdlCorpus = Paratext.CreateCorpus(model, CorpusCacheBasePath);
			}

			using (IProgressSession sess = Progress.Mgr.StartTask(0, 9))
			{
				Corpus filteredPrjCorpus, filteredMdlCorpus;
				// The model corpus comes first in both inputs and outputs. Swapping them would
				// swap the filtered results.
				Corpus.IntersectCorpuses(mdlCorpus, prjCorpus, out filteredMdlCorpus, out filteredPrjCorpus);
				sess.Incr();

				prjCatalogSet = new CatalogSet(filteredPrjCorpus);
				mdlCatalogSet = new CatalogSet(filteredMdlCorpus);

				// Unlike the single-text LoadText, both sets use the default string.Normalize.
				Itemizer itemizer = new WordItemizer();
				itemizer.Itemize(prjCatalogSet);
				sess.Incr();
				itemizer.Itemize(mdlCatalogSet);
				sess.Incr();

				MorphGroup[] prjMorphGroups = null;
				MorphGroup[] mdlMorphGroups = null;
				LemmaList prjLemmaList = LemmaList.LoadLemmaList(project);
				if (prjLemmaList != null)
				{
					itemizer = new LemmaItemizer(prjLemmaList);
					itemizer.Itemize(prjCatalogSet);
					prjMorphologyType = MorphTypes.None;
				}
				else
					prjMorphGroups = CreateOrLoadMorphology(prjCorpus, prjCorpus.LastModified,
						prjCatalogSet[typeof(WordItem)], out prjMorphologyType);
				sess.Incr();

				mdlLemmaList = LemmaList.LoadLemmaList(model);
				if (mdlLemmaList != null)
				{
					itemizer = new LemmaItemizer(mdlLemmaList);
					itemizer.Itemize(mdlCatalogSet);
				}
				else
				{
					// The model's morphology type is computed but not returned.
					MorphTypes mdlMorphologyType;
					mdlMorphGroups = CreateOrLoadMorphology(mdlCorpus, mdlCorpus.LastModified,
						mdlCatalogSet[typeof(WordItem)], out mdlMorphologyType);
				}
				sess.Incr();

				if (prjMorphGroups != null)
					new MorphItemizer(prjMorphGroups).Itemize(prjCatalogSet);
				if (mdlMorphGroups != null)
					new MorphItemizer(mdlMorphGroups).Itemize(mdlCatalogSet);
				sess.Incr();

				if (prjPhraseLength > 1)
				{
					itemizer = new PhraseItemizer(2, prjPhraseLength);
					itemizer.Itemize(prjCatalogSet);
				}
				sess.Incr();

				// The model always gets phrases of exactly two words, whatever prjPhraseLength is.
				itemizer = new PhraseItemizer(2, 2);
				itemizer.Itemize(mdlCatalogSet);
				sess.Incr();

				// The total counts catalogs of both sets; model catalogs are processed before
				// project catalogs.
				using (IProgressSession sess2 = Progress.Mgr.StartTask(0,
					mdlCatalogSet.Catalogs.Count() + prjCatalogSet.Catalogs.Count(),
					Localizer.Str("Generating Lookups")))
				{
					foreach (Catalog catalog in mdlCatalogSet.Catalogs)
					{
						catalog.GenerateReverse();
						sess2.Incr();
					}

					foreach (Catalog catalog in prjCatalogSet.Catalogs)
					{
						catalog.GenerateReverse();
						sess2.Incr();
					}
				}
			}
		}

		/// <summary>
		/// The cache wins only when LoadMorphology finds a file written after prjLoadDate; a corpus
		/// modified since then forces CreateMorphology.
		/// </summary>
		public MorphGroup[] CreateOrLoadMorphology(Corpus corpus, DateTime prjLoadDate, Catalog wordCatalog, out MorphTypes morphologyType)
		{
			MorphGroup[] morphGroups = LoadMorphology(corpus.Id, prjLoadDate, out morphologyType);
			if (morphGroups != null)
				return morphGroups;

			morphGroups = CreateMorphology(corpus, wordCatalog, out morphologyType);
			return morphGroups;
		}

		private static void SaveMorphologyToFile(string morphPath, MorphGroup[] morphGroups)
		{
			// Writes the groups as XML through Memento's serializer, overwriting any existing file
			// at morphPath.
			XmlSerializer serializer = Memento.CreateXmlSerializer(typeof(MorphGroup[]));
			TextWriter writer = new StreamWriter(morphPath);
			serializer.Serialize(writer, morphGroups);
			writer.Close();
		}

		/// <summary>
		/// Deletes every cached file for this corpus under each MorphTypes value first, so
		/// LoadMorphology cannot later pick a stale file of another type.
		/// </summary>
		public MorphGroup[] CreateMorphology(Corpus corpus, Catalog wordCatalog, out MorphTypes morphologyType)
		{
			foreach (MorphTypes morphType in EnumUtils.GetValues<MorphTypes>())
			{
				if (File.Exists(MorphologyPath(corpus.Id, morphType)))
					RobustFile.Delete(MorphologyPath(corpus.Id, morphType));
			}

			List<Entry> wordEntries = wordCatalog.Entries;
			string[] entryStrs = new string[wordEntries.Count];
			// Each word entry's item is cast to WordItem, so the catalog must come from
			// WordItemizer.
			for (int i = 0; i < wordEntries.Count; i++)
				entryStrs[i] = ((WordItem) wordEntries[i].Item).Str;
			EMMorphAnalyzer sntr = new EMMorphAnalyzer(entryStrs);
			morphologyType = sntr.GuessMorphType();
			System.Diagnostics.Debug.Print("Morphology for {0} is {1}", corpus.Id, morphologyType);

			string morphPath = MorphologyPath(corpus.Id, morphologyType);
			// For None an empty array is cached. Next time LoadMorphology finds that file, loads
			// an empty array rather than null, reports None and skips the analysis.
			if (morphologyType == MorphTypes.None)
			{
				ErrorUtils.IgnoreErrors("Caching of morphology is optional",
					() => SaveMorphologyToFile(morphPath, new MorphGroup[0]));
				return new MorphGroup[0];
			}

			MorphGroup[] morphGroups = AnalyseMorphology(corpus, morphologyType);
			// With no SemanticDB, nothing is cached and null is returned, so later loads retry the
			// analysis.
			if (morphGroups == null)
				return null;

			// Save failures go through ErrorUtils.IgnoreErrors, labelled as optional caching, and
			// the computed groups are still returned.
			ErrorUtils.IgnoreErrors("Caching of morphology is optional",
				() => SaveMorphologyToFile(morphPath, morphGroups));

			return morphGroups;
		}

		/// <summary>
		/// Tries each MorphTypes value in enum order. The first file that exists, is newer than
		/// oldestDate and loads non-null fixes both the result and the out type; otherwise null is
		/// returned with None.
		/// </summary>
		public MorphGroup[] LoadMorphology(string prjTextId, DateTime oldestDate, out MorphTypes morphologyType)
		{
			morphologyType = MorphTypes.None;
			foreach (MorphTypes morphType in EnumUtils.GetValues<MorphTypes>())
			{
				string morphPath = MorphologyPath(prjTextId, morphType);
				if (File.Exists(morphPath) && File.GetLastWriteTime(morphPath) > oldestDate)
				{
					MorphGroup[] morphGroups = LoadMorphologyFromFile(morphPath);
					if (morphGroups != null)
					{
						morphologyType = morphType;
						return morphGroups;
					}
				}
			}

			return null;
		}

		/// <summary>
		/// Any result that is not usable comes back null so the caller regenerates.
		/// </summary>
		private static MorphGroup[] LoadMorphologyFromFile(string morphPath)
		{
			MorphGroup[] morphGroups;

			using (Progress.Mgr.StartTask(0, 1, Localizer.Str("Loading Morphology")))
			{
				try
				{
					XmlSerializer serializer = Memento.CreateXmlSerializer(typeof(MorphGroup[]));
					using (TextReader reader = new StreamReader(morphPath))
						morphGroups = (MorphGroup[]) serializer.Deserialize(reader);

					// Any stem not in Unicode form C makes the whole cached file count as stale.
					if (ContainsUnnormalizedForms(morphGroups))
						return null;
				}
				catch (IOException)
				{
					return null;
				}
				catch (InvalidOperationException)
				{
					return null;
				}
			}
			return morphGroups;
		}

		private static bool ContainsUnnormalizedForms(MorphGroup[] morphGroups)
		{
			foreach (MorphGroup morphGroup in morphGroups)
			{
				// Only StemRoot roots are checked; other root types pass.
				StemRoot stemRoot = morphGroup.Root as StemRoot;
				if (stemRoot != null && !stemRoot.Stem.IsNormalized())
						return true;
			}
			return false;
		}

		private MorphGroup[] AnalyseMorphology(Corpus prjCorpus, MorphTypes morphologyType)
		{
			SemanticDB semanticDb;
			using (Progress.Mgr.StartTask(0, 1, Localizer.Str("Loading Semantic Database")))
			{
				// The compressed .xmz file is tried before the plain .xml.
				semanticDb = SemanticDB.LoadXml(Path.Combine(lemmaListBasePath, "SemanticDB.xmz"));
				if (semanticDb == null)
					semanticDb = SemanticDB.LoadXml(Path.Combine(lemmaListBasePath, "SemanticDB.xml"));
			}
			if (semanticDb == null)
				return null;
			Corpus sdbCorpus = semanticDb.CreateCorpus();
			Corpus filteredSdbCorpus, filteredPrjCorpus;
			// The SemanticDB corpus comes first, as in the other IntersectCorpuses call.
			Corpus.IntersectCorpuses(sdbCorpus, prjCorpus, out filteredSdbCorpus, out filteredPrjCorpus);
			Catalog sdbCatalog = semanticDb.CreateCatalog(filteredSdbCorpus);
			var prjCatalogSet = new CatalogSet(filteredPrjCorpus);
			// A fresh word catalog is built over the filtered project corpus with default
			// normalization, separate from the caller's catalog set.
			new WordItemizer().Itemize(prjCatalogSet);
			Catalog prjCatalog = prjCatalogSet[typeof(WordItem)];

			InflSystem inflSystem;
			// None never reaches here, because CreateMorphology returns early for it; any value
			// other than the three handled throws.
			switch (morphologyType)
			{
				case MorphTypes.Affix:
					inflSystem = new AffixInflSystem();
					break;

				case MorphTypes.Suffix:
					inflSystem = new SuffixInflSystem();
					break;

				case MorphTypes.Prefix:
					inflSystem = new PrefixInflSystem();
					break;

				default:
					throw new InvalidOperationException("Unknown morphology type " + morphologyType);
			}
			MorphAnalyser morphAnalyzer = new MorphAnalyser(inflSystem, prjCatalog, sdbCatalog);
			var morphGroups = morphAnalyzer.Analyse();
			return morphGroups.ToArray();
		}

		/// <summary>
		/// Example: corpus Id "ABC" with Affix gives "Morphology_ABC_Affix.xml" in the glossing
		/// directory, since the enum formats as its name.
		/// </summary>
		private string MorphologyPath(string prjTextId, MorphTypes morphologyType)
		{
			return Path.Combine(morphologyBasePath, string.Format("Morphology_{0}_{1}.xml", prjTextId, morphologyType));
		}
	}
}
