/*
 * Tests morphological analysis on made-up data: guessing whether a word list is suffixing,
 * grouping each stem's forms under the semantic concept they render, laying morph-group instances
 * over words, merging inflections, reading a semantic database from plain XML, and how the suffix,
 * prefix and affix inflection systems split words. Stems and suffixes are invented, so the
 * expected groups are known in advance. MorphCorpus builds the word catalog and semantic catalog
 * shared by the analyser test.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Linguistics;
using Linguistics.Morph;
using NUnit.Framework;
using PtxUtils;

namespace Linguistics.Tests
{
	[TestFixture]
	public class MorphologyTests
	{
		private static readonly string[] suffixes = { "a", "en", "ist", "o", "um", "yr" };

		/// <summary>Ten made-up stems, each ending in another letter.</summary>
		private static readonly string[] stems = { "pamob", "tiruc", "kelod", "sunaf", "gorih", "vebij", "nomul", "ratip", "dusex", "fihov" };

		/// <summary>
		/// Builds consonant-vowel-consonant-vowel-consonant words by index arithmetic; i = 0 gives
		/// "bagad", i = 1 gives "desak".
		/// </summary>
		private static IEnumerable<string> Stems(int count)
		{
			const string c = "bdfgklmnprstvz", v = "aeiou";
			for (int i = 0; i < count; i++)
				yield return "" + c[i % c.Length] + v[i % v.Length] + c[(i * 7 + 3) % c.Length] + v[(i / 5) % v.Length] + c[(i * 3 + 1) % c.Length];
		}

		[Test]
		public void GuessMorphType_TellsSuffixedWordsFromUninflectedOnes()
		{
			// 30 stems times six suffixes gives 180 words, the same count as the plain list.
			var suffixed = Stems(30).SelectMany(s => suffixes.Select(x => s + x));
			var random = new Random(1);
			// Seed 1 gives the same 180 seven-letter words on every run.
			var plain = Enumerable.Range(0, 180).Select(i => new string(Enumerable.Range(0, 7).Select(j => (char)('a' + random.Next(26))).ToArray()));

			Assert.That(new EMMorphAnalyzer(suffixed).GuessMorphType(), Is.EqualTo(MorphTypes.Suffix));
			Assert.That(new EMMorphAnalyzer(plain).GuessMorphType(), Is.EqualTo(MorphTypes.None));
		}

		/// <summary>
		/// 500 verses: concept Ci (45 verses) is rendered by stem i with one of six suffixes; the
		/// first verse of C0 has the rarer form "pamobox"; 50 verses hold only frequent words.
		/// </summary>
		private static void MorphCorpus(out Catalog words, out Catalog semantics)
		{
			var texts = new List<string>();
			var db = new SemanticDB { Entries = new SemanticDBEntry[stems.Length] };
			for (int i = 0; i < stems.Length; i++)
			{
				var refs = new List<string>();
				for (int j = 0; j < 45; j++)
				{
					// Suffixes cycle with j, so over 45 verses a, en and ist appear 8 times and o,
					// um and yr 7; for stem 0 the first verse takes "ox" in place of "a".
					texts.Add("lo " + stems[i] + (i == 0 && j == 0 ? "ox" : suffixes[j % suffixes.Length]) + " ke");
					// Ref is taken after Add, so references are 1-based and name the verse just
					// added.
					refs.Add(TestCorpus.Ref(texts.Count));
				}
				db.Entries[i] = new SemanticDBEntry { Name = "C" + i, Verses = refs.ToArray() };
			}
			texts.AddRange(Enumerable.Repeat("lo ke", 50));
			Corpus corpus = TestCorpus.Create("PRJ", texts);
			// The database lists every corpus verse reference, in corpus order.
			db.Verses = corpus.Verses.Select(v => (string)v.VerseRef).ToArray();

			words = TestCorpus.Words(corpus)[typeof(WordItem)];
			semantics = db.CreateCatalog(db.CreateCorpus());
		}

		[Test]
		public void Analyse_GroupsTheFormsOfEachStemUnderTheConceptTheyRender()
		{
			MorphCorpus(out Catalog words, out Catalog semantics);

			List<MorphGroup> groups = new MorphAnalyser(new SuffixInflSystem(), words, semantics).Analyse();

			// One group per stem is expected, with pamob glossed by concept C0.
			Assert.That(groups.Select(g => g.Root), Is.EquivalentTo(stems.Select(s => new StemRoot(s))));
			MorphGroup pamob = groups.Single(g => g.Root.Equals(new StemRoot("pamob")));
			Assert.That(pamob.GlossItem, Is.EqualTo(new SemanticItem("C0")));
			// "pamobox" was not among the frequent forms but is added as a further inflection.
			Assert.That(pamob.MorphGroupInfls.SelectMany(m => m.SurfForms),
				Is.EquivalentTo(suffixes.Select(x => "pamob" + x).Concat(new[] { "pamobox" })));
		}

		[Test]
		public void MorphItemizer_PutsAGroupInstanceOverEachWordOfTheGroup()
		{
			Corpus corpus = TestCorpus.Create("PRJ", new[] { "lo pamoba ke", "pamoben tiruca" });
			CatalogSet set = TestCorpus.Words(corpus);
			var group = new MorphGroup { Root = new StemRoot("pamob") };
			foreach (string form in new[] { "pamoba", "pamoben" })
				group.AddMorphGroupInfl(new MorphGroupInfl { InflSet = new InflSet(new SuffixInfl(form.Substring(5))), SurfForms = new[] { form } });

			new MorphItemizer(new[] { group }).Itemize(set);

			Catalog morphs = set[typeof(MorphGroup)];
			// The morph catalog is built over the word catalog; verse 1's instance starts at index
			// 0, where pamoben begins.
			Assert.That(morphs.Origin, Is.SameAs(set[typeof(WordItem)]));
			Assert.That(morphs.Entries.Single().Count, Is.EqualTo(2));
			var instance = (MorphInstance)morphs.GetVerseInstances(1).Single();
			Assert.That(((WordItem)instance.OriginInstance.Entry.Item).Str, Is.EqualTo("pamoben"));
			Assert.That(instance.Index, Is.EqualTo(0));
		}

		[Test]
		public void AddMorphGroupInfl_AddsTheFormsOfAKnownInflectionSet()
		{
			var group = new MorphGroup { Root = new StemRoot("pamob") };
			group.AddMorphGroupInfl(new MorphGroupInfl { InflSet = new InflSet(new SuffixInfl("a")), SurfForms = new[] { "pamoba" } });
			// An inflection with an equal InflSet is expected to merge into the existing one,
			// appending its forms in order.
			group.AddMorphGroupInfl(new MorphGroupInfl { InflSet = new InflSet(new SuffixInfl("a")), SurfForms = new[] { "Pamoba" } });

			Assert.That(group.MorphGroupInfls.Single().SurfForms, Is.EqualTo(new[] { "pamoba", "Pamoba" }));
		}

		[Test]
		public void LoadXml_ReadsAnUncompressedDatabase()
		{
			string path = Path.GetTempFileName();
			try
			{
				// Memento's serializer writes the database as plain XML, which LoadXml is expected
				// to read back.
				using (var writer = new StreamWriter(path))
					Memento.CreateXmlSerializer(typeof(SemanticDB)).Serialize(writer, new SemanticDB { Verses = new[] { "GEN 1:1" },
						Entries = new[] { new SemanticDBEntry { Name = "C0", Verses = new[] { "GEN 1:1" } } } });

				Assert.That(SemanticDB.LoadXml(path).Entries.Single().Name, Is.EqualTo("C0"));
			}
			finally
			{
				File.Delete(path);
			}
		}

		[Test]
		public void InflSystems_SplitWordsWithinTheirLimits()
		{
			var suffix = new SuffixInflSystem();
			// With no limits, every split is listed, from a three-letter root up to the whole word
			// with a null inflection set.
			Assert.That(suffix.ParseWord("walked").Select(p => p.Root + "|" + p.InflSet),
				Is.EqualTo(new[] { "wal|ked", "walk|ed", "walke|d", "walked|<null>" }));
			suffix.LimitInfls(new Infl[] { new SuffixInfl("ed") });
			// Limiting inflections to ed leaves only walk + ed.
			Assert.That(suffix.ParseWord("walked").Single().Root, Is.EqualTo(new StemRoot("walk")));

			var prefix = new PrefixInflSystem();
			prefix.LimitRoots(new Root[] { new StemRoot("able") });
			Assert.That(prefix.ParseWord("unable").Single().InflSet, Is.EqualTo(new InflSet(new PrefixInfl("un"))));

			var affix = new AffixInflSystem();
			affix.LimitInfls(new Infl[] { new PrefixInfl("un"), new SuffixInfl("ing") });
			affix.LimitRoots(new Root[] { new StemRoot("do") , new StemRoot("doing") });
			// The stem must have at least four letters, so "do" is never a stem.
			Assert.That(affix.ParseWord("undoing"), Is.Empty);
			// With an empty suffix allowed, un plus the five-letter root doing covers the whole
			// word.
			affix.LimitInfls(new Infl[] { new PrefixInfl("un"), new SuffixInfl("") });
			Assert.That(affix.ParseWord("undoing").Single().InflSet.ToString(), Is.EqualTo("un+<null>"));
		}
	}
}
