/*
 * Tests the lexicon side of the program: how cached morphology becomes stem-and-suffix guesses,
 * and how the lexicon and word-analysis managers choose between a project's own files and a
 * lexicon plugin for an associated project. It also covers how analyses are moved out of the
 * lexicon file, how lexemes are marked in interlinear text, and how related lexemes are found by
 * gloss. Each test adds throwaway projects through TestProjects. TearDown puts back a fresh
 * default plugin manager, because the plugin test swaps the static Default, and then disposes the
 * projects.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Linguistics.Morph;
using Linguistics.Tests;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.Linguistics;
using Paratext.InternalShared.Lingustics;
using Paratext.LexicalContracts;
using PtxUtils;

namespace ParatextInternalShared.Tests
{
	[TestFixture]
	public class LexiconTests
	{
		private TestProjects projects;

		[SetUp]
		public void SetUp() => projects = new TestProjects();

		[TearDown]
		public void TearDown()
		{
			LexiconPluginManager.Default = new LexiconPluginManager();
			projects.Dispose();
		}

		/// <summary>
		/// Writes each lexeme as Type:Form, separated by spaces. For example, stem pamob and suffix
		/// a give "Stem:pamob InflSuffix:a".
		/// </summary>
		private static string Show(IEnumerable<Lexeme> lexemes) => string.Join(" ", lexemes.Select(l => l.Type + ":" + l.LexicalForm));

		[Test]
		public void FindGuesses_TurnsTheCachedMorphologyIntoStemAndSuffixAnalyses()
		{
			ScrText scrText = projects.Add("TST", "xx", "", TestProjects.Book("RUT", "lo pamoba ke pamob"));
			// Builds a morphology cache by hand: one root, pamob, with suffix -a (surface form
			// pamoba) and an empty suffix (surface form pamob). It is serialized into the glossing
			// directory under a name keyed by project and "Suffix", where FindGuesses is expected
			// to pick it up.
			var group = new MorphGroup { Root = new StemRoot("pamob") };
			group.AddMorphGroupInfl(new MorphGroupInfl { InflSet = new InflSet(new SuffixInfl("a")), SurfForms = new[] { "pamoba" } });
			group.AddMorphGroupInfl(new MorphGroupInfl { InflSet = new InflSet(new SuffixInfl("")), SurfForms = new[] { "pamob" } });
			// StreamWriter fails on a missing folder, and creating a directory that already exists
			// does nothing.
			Directory.CreateDirectory(ScrTextCollection.GlossingDirectory);
			using (var writer = new StreamWriter(Path.Combine(ScrTextCollection.GlossingDirectory, "Morphology_TST_Suffix.xml")))
				Memento.CreateXmlSerializer(typeof(MorphGroup[])).Serialize(writer, new[] { group });
			XmlLexicon lexicon = XmlLexicon.Get(scrText);

			var guesses = StatisticalMorphGuesser.FindGuesses(scrText, lexicon, WordAnalysesFile.Get(scrText, lexicon));

			// Only the surface forms in the cache get guesses; lo and ke from the verse get none.
			Assert.That(guesses.Keys, Is.EquivalentTo(new[] { "pamoba", "pamob" }));
			Assert.That(Show(guesses["pamoba"].Single()), Is.EqualTo("Stem:pamob InflSuffix:a"));
			// An empty suffix adds no lexeme.
			Assert.That(Show(guesses["pamob"].Single()), Is.EqualTo("Stem:pamob"));
			// Guessing also adds the lexemes it made to the lexicon, each once, though pamob is
			// shared by both guesses.
			Assert.That(Show(lexicon.Lexemes), Is.EqualTo("Stem:pamob InflSuffix:a"));
		}

		[Test]
		public void FindGuesses_TextWithoutMorphology_GivesNoGuessesAndCachesThat()
		{
			ScrText scrText = projects.Add("TST", "xx", "", TestProjects.Book("RUT", "in the beginning was the word", "and the word was with god"));
			XmlLexicon lexicon = XmlLexicon.Get(scrText);

			// Plain English text yields no morphology, so the result is null, and that outcome is
			// cached as a file keyed by project and "None".
			Assert.That(StatisticalMorphGuesser.FindGuesses(scrText, lexicon, lexicon), Is.Null);
			Assert.That(File.Exists(Path.Combine(ScrTextCollection.GlossingDirectory, "Morphology_TST_None.xml")), Is.True);
		}

		/// <summary>
		/// Test plugin that counts validations and returns the result the test sets. It hands back
		/// a fixed lexicon and no word analyses.
		/// </summary>
		private sealed class Plugin : LexiconPlugin
		{
			public LexicalProjectValidationResult Result = LexicalProjectValidationResult.Valid;
			public readonly XmlLexicon Lexicon;
			public int Validations;

			public Plugin(XmlLexicon lexicon) => Lexicon = lexicon;

			public LexicalProjectValidationResult ValidateLexicalProject(string projectId, string langId)
			{
				Validations++;
				return Result;
			}

			public Lexicon GetLexicon(string scrTextName, string projectId, string langId) => Lexicon;
			public WordAnalyses GetWordAnalyses(string scrTextName, string projectId, string langId) => null;
		}

		private sealed class PluginManager : LexiconPluginManager
		{
			private readonly LexiconPlugin plugin;
			public PluginManager(LexiconPlugin plugin) => this.plugin = plugin;
			/// <summary>
			/// Registers the test plugin under "Other", the part before the colon in the projects'
			/// AssociatedLexicalProject setting.
			/// </summary>
			protected override void InitializeWrapper() => lexiconPlugins["Other"] = plugin;
		}

		[Test]
		public void Get_UsesTheProjectLexicon_OrThePluginOfTheAssociatedProject()
		{
			ScrText own = projects.Add("OWN", "en", "");
			// LNK and BAD name plugin "Other" with projects P1 and P2; OWN names none.
			ScrText linked = projects.Add("LNK", "en", "<AssociatedLexicalProject>Other:P1</AssociatedLexicalProject>");
			ScrText failing = projects.Add("BAD", "en", "<AssociatedLexicalProject>Other:P2</AssociatedLexicalProject>");
			// The plugin's lexicon is OWN's own XmlLexicon, so identity checks show which object
			// each manager returns.
			var plugin = new Plugin(XmlLexicon.Get(own));
			LexiconPluginManager.Default = new PluginManager(plugin);

			Assert.That(LexiconManager.Get(own), Is.SameAs(XmlLexicon.Get(own)));
			Assert.That(LexiconManager.Get(linked), Is.SameAs(plugin.Lexicon));
			// A second Get on LNK does not validate again: the count of 2 below is one for
			// LexiconManager and one for WordAnalysesManager, so this repeat is served from a
			// cache.
			Assert.That(LexiconManager.Get(linked), Is.SameAs(plugin.Lexicon));
			// The plugin returns no word analyses, so the analyses file is used with the plugin's lexicon.
			Assert.That(WordAnalysesManager.Get(linked), Is.SameAs(WordAnalysesFile.Get(linked, plugin.Lexicon)));
			Assert.That(plugin.Validations, Is.EqualTo(2), "validated once by LexiconManager, once by WordAnalysesManager");

			// P2 has not been validated yet, so the failing result set now makes BAD's Get throw.
			// P1's earlier Valid result is untouched.
			plugin.Result = LexicalProjectValidationResult.ProjectDoesNotExist;
			Assert.Throws<LexicalProjectValidationException>(() => LexiconManager.Get(failing));
			Assert.That(LexiconManager.IsAvailableDB(linked.Settings.AssociatedLexicalProject, "en"), Is.True, "the result of P1 stays cached");
			// Asking for a plugin name that was never registered throws ArgumentException.
			Assert.Throws<System.ArgumentException>(() => LexiconPluginManager.Default.GetLexiconPlugin("None"));
		}

		[Test]
		public void GetInternal_MovesAnalysesOutOfTheLexiconFile()
		{
			ScrText scrText = projects.Add("TST", "xx", "");
			XmlLexicon lexicon = XmlLexicon.Get(scrText);
			WordAnalysis analysis = lexicon.CreateWordAnalysis("unmade",
				new[] { lexicon.FindOrCreateLexeme(LexemeType.Prefix, "un"), lexicon.FindOrCreateLexeme(LexemeType.Stem, "made") });
			lexicon.AddWordAnalysis(analysis);

			// Getting the internal analyses moves the analysis of "unmade" out of the lexicon into
			// the analyses store. The same object comes back, and the lexicon's list is left
			// empty.
			var analyses = WordAnalysesManager.GetInternal(scrText);

			Assert.That(analyses.GetWordAnalyses("unmade"), Is.EqualTo(new[] { analysis }));
			Assert.That(lexicon.WordAnalyses, Is.Empty);
			// Inside an analysis the prefix is shown as "un+", unlike the "un-" it gets on its own
			// below, and the stem is shown in its bare form.
			Assert.That(analysis.InterlinearDisplayString(), Is.EqualTo("un+ made"));
		}

		[Test]
		public void Get_WithoutAnAssociatedProject_GivesTheAnalysesFile()
		{
			ScrText scrText = projects.Add("TST", "xx", "");
			XmlLexicon lexicon = XmlLexicon.Get(scrText);
			lexicon.AddWordAnalysis(lexicon.CreateWordAnalysis("made", new[] { lexicon.FindOrCreateLexeme(LexemeType.Stem, "made") }));

			var analyses = WordAnalysesManager.Get(scrText);

			// With no associated lexical project, Get returns the same object that
			// WordAnalysesFile.Get gives, and the analysis is moved out of the lexicon as in the
			// test above.
			Assert.That(analyses, Is.SameAs(WordAnalysesFile.Get(scrText, lexicon)));
			Assert.That(lexicon.WordAnalyses, Is.Empty);
		}

		[Test]
		public void InterlinearDisplayString_MarksEachKindOfLexeme()
		{
			ScrText scrText = projects.Add("TST", "xx", "");
			XmlLexicon lexicon = XmlLexicon.Get(scrText);
			// Each call finds or makes a lexeme of the given type and form in the lexicon.
			string Display(LexemeType type, string form) => lexicon.FindOrCreateLexeme(type, form).InterlinearDisplayString();

			Assert.That(Display(LexemeType.Prefix, "un"), Is.EqualTo("un-"));
			Assert.That(Display(LexemeType.Suffix, "ed"), Is.EqualTo("-ed"));
			// An empty suffix shows as nothing, without a hyphen.
			Assert.That(Display(LexemeType.Suffix, ""), Is.EqualTo(""));
			Assert.That(Display(LexemeType.Infix, "um"), Is.EqualTo("<um>"));
			Assert.That(Display(LexemeType.Bound, "ceive"), Is.EqualTo("/ceive/"));
			Assert.That(Display(LexemeType.Enclitic, "ne"), Is.EqualTo("[ne]"));
			// A root is shown by its Id, not by a marked form.
			Assert.That(Display(LexemeType.Root, "r"), Is.EqualTo(lexicon.FindOrCreateLexeme(LexemeType.Root, "r").Id));
		}

		[Test]
		public void GetRelatedLexemes_FindsOtherLexemesWithTheSameGloss()
		{
			ScrText scrText = projects.Add("TST", "en", "");
			// The file is written before XmlLexicon.Get so that the lexicon is loaded from it. It
			// holds two stems glossed walk and Walk, a word lexeme glossed walk, and a stem
			// glossed run.
			File.WriteAllText(Path.Combine(scrText.Directory, "Lexicon.xml"), "<Lexicon>" +
				"<Lexeme Type='Stem' Form='pamob'><Sense Id='s1'><Gloss Language='en'>walk</Gloss></Sense></Lexeme>" +
				"<Lexeme Type='Stem' Form='tiruc'><Sense Id='s2'><Gloss Language='en'>Walk</Gloss></Sense></Lexeme>" +
				"<Lexeme Type='Word' Form='kelod'><Sense Id='s3'><Gloss Language='en'>walk</Gloss></Sense></Lexeme>" +
				"<Lexeme Type='Stem' Form='sunaf'><Sense Id='s4'><Gloss Language='en'>run</Gloss></Sense></Lexeme></Lexicon>");
			XmlLexicon lexicon = XmlLexicon.Get(scrText);
			Lexeme pamob = lexicon.Lexemes.First();

			var related = lexicon.GetRelatedLexemes(pamob).ToList();

			// Glosses match without regard to case; word lexemes and the lexeme itself are left out.
			Assert.That(related.Select(r => r.Lexeme.LexicalForm), Is.EqualTo(new[] { "tiruc" }));
			// The relation is reported as coming from a shared gloss.
			Assert.That(related[0].Type, Is.EqualTo(RelatedLexemeType.Gloss));
		}
	}
}
