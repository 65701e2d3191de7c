/*
 * Integration tests over real project folders made by TestProjects: building and caching a corpus
 * from USFM, choosing a lemma list, loading word, lemma and phrase catalogs, aligning a project
 * with a model text, caching the guessed morphology, and saving gloss corrections. SetUp makes a
 * fresh temp projects folder; each Add registers it with ScrTextCollection. TearDown resets the
 * collection and deletes the folder.
 */
using System;
using System.IO;
using System.Linq;
using Linguistics;
using NUnit.Framework;
using Paratext.Data;

namespace Linguistics.Tests
{
	[TestFixture]
	public class ProjectTests
	{
		private TestProjects projects;

		[SetUp]
		public void SetUp() => projects = new TestProjects();

		[TearDown]
		public void TearDown() => projects.Dispose();

		[Test]
		public void CreateCorpus_ReadsTheProjectsVerses_AndCachesThemUntilABookChanges()
		{
			ScrText scrText = projects.Add("TST", "xx", "",
				"\\id RUT\n\\c 1\n\\p\n\\v 1 Naomi went home.\n\\v 2-3 She wept, and Ruth stayed.\n");
			string cache = Path.Combine(projects.Folder, "cache");

			Corpus corpus = Paratext.CreateCorpus(scrText, cache);

			Assert.That(corpus.Verses.Select(v => v.VerseRef + "=" + v.Text), Is.EqualTo(new[]
				{ "RUT 1:1=Naomi went home.", "RUT 1:2=She wept, and Ruth stayed.", "RUT 1:3=She wept, and Ruth stayed." }));
			Verse first = corpus.Verses[0];
			// Word ranges hold letters only, so the full stop is left out.
			Assert.That(first.WordRanges.Select(r => first.Text.Substring(r.Index, r.Length)), Is.EqualTo(new[] { "Naomi", "went", "home" }));
			Assert.That(File.Exists(Path.Combine(cache, "TST.dat")), Is.True);

			// With the books unchanged, a second call is expected to read TST.dat, keeping the
			// first LastModified and word ranges.
			Corpus cached = Paratext.CreateCorpus(scrText, cache);
			Assert.That(cached.LastModified, Is.EqualTo(corpus.LastModified), "read back from the cache");
			Assert.That(cached.Verses.Select(v => v.Text), Is.EqualTo(corpus.Verses.Select(v => v.Text)));
			Assert.That(cached.Verses[0].WordRanges, Is.EqualTo(first.WordRanges));

			// A later write time on the book file makes the cache stale, so the corpus is rebuilt
			// with a later LastModified.
			File.SetLastWriteTime(scrText.BookFilePath(8), DateTime.Now.AddMinutes(1));
			Assert.That(Paratext.CreateCorpus(scrText, cache).LastModified, Is.GreaterThan(corpus.LastModified), "rebuilt");
		}

		[Test]
		public void LoadLemmaList_TakesTheProjectsList_ElseTheBuiltInOneOfItsLanguage()
		{
			ScrText english = projects.Add("ENG", "en", "");
			ScrText other = projects.Add("OTH", "xx", "");
			ScrText own = projects.Add("OWN", "en", "");
			// OWN shares language en but has its own LemmaList.txt, which is expected to replace
			// the built-in list entirely, so went is unknown there; language xx has no built-in
			// list and gives null.
			File.WriteAllText(Path.Combine(own.Directory, "LemmaList.txt"), "gehen ging gegangen\n");

			Assert.That(LemmaList.LoadLemmaList(english)["went"], Is.EqualTo("go"));
			Assert.That(LemmaList.LoadLemmaList(other), Is.Null);
			Assert.That(LemmaList.LoadLemmaList(own)["ging"], Is.EqualTo("gehen"));
			Assert.That(LemmaList.LoadLemmaList(own)["went"], Is.Null);
		}

		[Test]
		public void LoadText_BuildsWordLemmaAndPhraseCatalogsOfAProject()
		{
			// Verses 1-6 repeat one sentence holding "good shepherd"; the rest read "Day", a word
			// unique by two letters, then "came".
			var verses = Enumerable.Range(1, 60).Select(v => v <= 6 ? "The good shepherd went out" : "Day " + (char)('a' + v % 26) + (char)('a' + v / 26) + " came").ToArray();
			ScrText scrText = projects.Add("ENG", "en", "", TestProjects.Book("RUT", verses));

			new TextLoader().LoadText(scrText, 3, out CatalogSet set, out MorphTypes morphology);

			Assert.That(morphology, Is.EqualTo(MorphTypes.None), "a lemma list replaces the morphology");
			Assert.That(set.Catalogs.Select(c => c.ItemType.Name), Is.EquivalentTo(new[] { "WordItem", "LemmaItem", "PhraseItem" }));
			// Expected lemmas are go, day and come, from went, Day and came.
			Assert.That(set[typeof(LemmaItem)].Entries.Select(e => e.Item.ToSimpleString()), Is.EquivalentTo(new[] { "go", "day", "come" }));
			Assert.That(set[typeof(PhraseItem)].Entries.Select(e => e.Item.ToSimpleString()), Has.Member("good shepherd"));
		}

		[Test]
		public void LoadTexts_AlignsProjectAndModelVerses_SoAModelWordCanBeGlossed()
		{
			var model = Enumerable.Range(1, 40).Select(v => "The " + (v <= 8 ? "water" : "land") + " is here").ToList();
			var project = Enumerable.Range(1, 40).Select(v => "La " + (v <= 8 ? "agua" : "tierra") + " esta aqui").ToList();
			// This 41st verse exists only in the project, so alignment drops it.
			project.Add("La casa");
			ScrText prj = projects.Add("PRJ", "xx", "", TestProjects.Book("RUT", project.ToArray()));
			ScrText mdl = projects.Add("MDL", "en", "", TestProjects.Book("RUT", model.ToArray()));

			new TextLoader().LoadTexts(prj, mdl, 1, out CatalogSet prjSet, out CatalogSet mdlSet, out LemmaList mdlLemmas, out MorphTypes morphology);

			Assert.That(prjSet.Corpus.Verses.Count, Is.EqualTo(40), "only the verses both have");
			Assert.That(mdlSet.Corpus.Verses.Select(v => v.VerseRef), Is.EqualTo(prjSet.Corpus.Verses.Select(v => v.VerseRef)));
			Assert.That(mdlLemmas["is"], Is.EqualTo("be"));
			Assert.That(mdlSet[typeof(LemmaItem)], Is.Not.Null);
			// The model's water verses are turned into references and glossed against the project
			// set.
			int[] waterVerses = mdlSet[typeof(WordItem)].Reverse.LookupItemVerseSeqIds(new WordItem("water"));
			var glosses = new GlossingEngine(prjSet, new BetaInvScorer()).GlossVerses(waterVerses.Select(i => mdlSet.Corpus.Verses[i].VerseRef));
			// Every gloss is expected to be agua, the only project word confined to those verses.
			Assert.That(glosses.Select(g => g.Instance.Entry.Item).Distinct(), Is.EqualTo(new[] { new WordItem("agua") }));
		}

		[Test]
		public void CreateOrLoadMorphology_CachesTheGuessedType()
		{
			ScrText scrText = projects.Add("TST", "xx", "", TestProjects.Book("RUT", "in the beginning", "was the word"));
			var loader = new TextLoader();
			// The corpus goes to the loader's own cache path, where the morphology is cached as
			// well.
			Corpus corpus = Paratext.CreateCorpus(scrText, loader.CorpusCacheBasePath);
			Catalog words = TestCorpus.Words(corpus)[typeof(WordItem)];

			// Two short verses give type None and no groups; the cached result is used for a text
			// dated before the cache and refused for one dated a day after it.
			Assert.That(loader.CreateOrLoadMorphology(corpus, DateTime.Now.AddDays(-1), words, out MorphTypes type), Is.Empty);
			Assert.That(type, Is.EqualTo(MorphTypes.None));
			Assert.That(loader.LoadMorphology("TST", DateTime.Now.AddDays(-1), out type), Is.Empty);
			Assert.That(loader.LoadMorphology("TST", DateTime.Now.AddDays(1), out type), Is.Null, "a cache older than the text is not used");
		}

		[Test]
		public void GlossCorrectionList_SavesAndLoadsTheUsersChoices()
		{
			projects.Add("TST", "xx", "");
			// Creates the glossing folder before the list is saved into it.
			Directory.CreateDirectory(ScrTextCollection.GlossingDirectory);
			var list = new GlossCorrectionList("grc", "en");
			// Three corrections for two source items; the two for the same lemma collapse, so only
			// speak survives the save and load.
			list.Add(new GlossCorrection(new WordItem("ὕδωρ"), new PhraseItem("the water"), 0.5));
			list.Add(new GlossCorrection(new LemmaItem("λέγω"), new WordItem("say"), 1.0));
			list.Add(new GlossCorrection(new LemmaItem("λέγω"), new WordItem("speak"), 1.0));
			list.SaveGlossCorrectionList();

			GlossCorrectionList loaded = GlossCorrectionList.LoadGlossCorrectionList("grc", "en");

			Assert.That(loaded.GlossCorrections.Length, Is.EqualTo(2));
			Assert.That(loaded[new WordItem("ὕδωρ")].TrgtItem, Is.EqualTo(new PhraseItem("the water")));
			Assert.That(loaded[new WordItem("ὕδωρ")].Score, Is.EqualTo(0.5));
			Assert.That(loaded[new LemmaItem("λέγω")].TrgtItem, Is.EqualTo(new WordItem("speak")), "a later correction replaces the earlier");
			// A list for another target language loads empty, not null.
			Assert.That(GlossCorrectionList.LoadGlossCorrectionList("grc", "fr").GlossCorrections, Is.Empty);
		}
	}
}
