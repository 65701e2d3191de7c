// Replacement of outside code: a project's own lexicon and word analyses, kept as XML files in the
// project folder, written from the callers in this repo (002 LexiconManager, WordAnalysesManager,
// MorphologicalMatcher, StatisticalMorphGuesser).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Paratext.LexicalContracts;
using PtxUtils;

namespace Paratext.Data.Linguistics
{
	/// <summary>Lexemes found in a text range by an analyser (a guess, or from known analyses).</summary>
	public class LexemeCluster
	{
		public LexemeCluster(StringRange textRange, IEnumerable<Lexeme> morphology, bool isGuess)
		{
			TextRange = textRange;
			Morphology = morphology.ToList();
			IsGuess = isGuess;
		}

		public StringRange TextRange { get; }
		public IEnumerable<Lexeme> Morphology { get; }
		public bool IsGuess { get; }
	}

	/// <summary>The lexicon of another program could not be used.</summary>
	public class LexicalProjectValidationException : Exception
	{
		public LexicalProjectValidationException(LexicalProjectValidationResult result)
			: base("The associated lexical project cannot be used: " + result)
		{
			Result = result;
		}

		public LexicalProjectValidationResult Result { get; }
	}

	internal sealed class XmlLanguageText : LanguageText
	{
		public XmlLanguageText(string language, string text)
		{
			Language = language;
			Text = text;
		}

		public string Language { get; }
		public string Text { get; }
	}

	internal sealed class XmlSense : LexiconSense
	{
		internal readonly List<LanguageText> glosses = new List<LanguageText>();

		public XmlSense(string id)
		{
			Id = id;
		}

		public string Id { get; }
		public IEnumerable<LanguageText> Glosses => glosses;
		public IEnumerable<LexiconSemanticDomain> SemanticDomains => Enumerable.Empty<LexiconSemanticDomain>();

		public LanguageText AddGloss(string language, string text)
		{
			glosses.RemoveAll(g => g.Language == language);
			var gloss = new XmlLanguageText(language, text);
			glosses.Add(gloss);
			return gloss;
		}
	}

	internal sealed class XmlLexeme : Lexeme
	{
		internal readonly List<LexiconSense> senses = new List<LexiconSense>();

		public XmlLexeme(LexemeType type, string form, int homograph = 0)
		{
			Type = type;
			LexicalForm = form;
			HomographNumber = homograph;
		}

		/// <summary>"Type:Form" (with ":n" for a homograph).</summary>
		public string Id => Type + ":" + LexicalForm + (HomographNumber > 0 ? ":" + HomographNumber : "");
		public LexemeType Type { get; }
		public string LexicalForm { get; }
		/// <summary>The form with the dashes that show where an affix joins.</summary>
		public string DisplayString
		{
			get
			{
				switch (Type)
				{
					case LexemeType.Prefix:
					case LexemeType.InflPrefix: return LexicalForm + "-";
					case LexemeType.Suffix:
					case LexemeType.InflSuffix: return "-" + LexicalForm;
					case LexemeType.Infix: return "-" + LexicalForm + "-";
					default: return LexicalForm;
				}
			}
		}
		public string CitationForm => LexicalForm;
		public int HomographNumber { get; }
		public IEnumerable<LexiconSense> Senses => senses;
		public IEnumerable<LexicalRelation> LexicalRelations => Enumerable.Empty<LexicalRelation>();
		public IEnumerable<string> AlternateForms => Enumerable.Empty<string>();

		public LexiconSense AddSense()
		{
			var sense = new XmlSense(Guid.NewGuid().ToString("N").Substring(0, 8));
			senses.Add(sense);
			return sense;
		}

		public void RemoveSense(LexiconSense sense) => senses.Remove(sense);

		public override string ToString() => DisplayString;
	}

	internal sealed class XmlWordAnalysis : WordAnalysis
	{
		private readonly List<Lexeme> lexemes;

		public XmlWordAnalysis(string word, IEnumerable<Lexeme> lexemes)
		{
			Word = word;
			this.lexemes = lexemes.ToList();
		}

		public string Word { get; }
		public IEnumerator<Lexeme> GetEnumerator() => lexemes.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();

		public override bool Equals(object obj) =>
			obj is WordAnalysis other && other.Word == Word && other.Select(l => l.Id).SequenceEqual(lexemes.Select(l => l.Id));

		public override int GetHashCode() => Word.GetHashCode();
	}

	/// <summary>Word analyses kept in a file; analyses name their lexemes by id in the lexicon.</summary>
	public class WordAnalysesFile : WordAnalyses
	{
		private static readonly Dictionary<string, WordAnalysesFile> cache = new Dictionary<string, WordAnalysesFile>(StringComparer.OrdinalIgnoreCase);
		protected readonly List<WordAnalysis> analyses = new List<WordAnalysis>();
		private readonly string path;
		private readonly Func<string, Lexeme> lexemeById;

		protected WordAnalysesFile(string path, Func<string, Lexeme> lexemeById)
		{
			this.path = path;
			this.lexemeById = lexemeById;
		}

		/// <summary>The analyses of a project (WordAnalyses.xml in its folder), with lexemes from the given lexicon.</summary>
		public static WordAnalyses Get(ScrText scrText, Lexicon lexicon)
		{
			string file = Path.Combine(scrText.Directory, "WordAnalyses.xml");
			lock (cache)
			{
				if (!cache.TryGetValue(file, out var analyses))
				{
					cache[file] = analyses = new WordAnalysesFile(file, id => lexicon.Lexemes.FirstOrDefault(l => l.Id == id));
					analyses.Load();
				}
				return analyses;
			}
		}

		/// <summary>All analyses.</summary>
		public IEnumerable<WordAnalysis> WordAnalyses => analyses.ToList();

		public IEnumerable<WordAnalysis> GetWordAnalyses(string word) => analyses.Where(a => a.Word == word).ToList();

		public WordAnalysis CreateWordAnalysis(string word, IEnumerable<Lexeme> lexemes) => new XmlWordAnalysis(word, lexemes);

		public void AddWordAnalysis(WordAnalysis analysis)
		{
			if (analyses.Contains(analysis))
				return;
			analyses.Add(analysis);
			Save();
		}

		public void RemoveWordAnalysis(WordAnalysis analysis)
		{
			if (analyses.Remove(analysis))
				Save();
		}

		protected void Load()
		{
			if (!File.Exists(path))
				return;
			foreach (var element in XDocument.Load(path).Root.Elements("Analysis"))
			{
				var lexemes = element.Elements("Lexeme").Select(l => lexemeById((string)l.Attribute("Id"))).ToList();
				if (lexemes.All(l => l != null))
					analyses.Add(new XmlWordAnalysis((string)element.Attribute("Word"), lexemes));
			}
		}

		protected virtual void Save()
		{
			new XDocument(new XElement("WordAnalyses", analyses.Select(a => new XElement("Analysis",
				new XAttribute("Word", a.Word), a.Select(l => new XElement("Lexeme", new XAttribute("Id", l.Id))))))).Save(path);
		}
	}

	/// <summary>
	/// A project's own lexicon (Lexicon.xml in its folder): lexemes with their senses and glosses, and the word
	/// analyses made before they were kept in their own file.
	/// </summary>
	public class XmlLexicon : WordAnalysesFile, Lexicon
	{
		private static readonly Dictionary<string, XmlLexicon> lexicons = new Dictionary<string, XmlLexicon>(StringComparer.OrdinalIgnoreCase);
		private readonly List<XmlLexeme> lexemes = new List<XmlLexeme>();
		private readonly string file;
		private readonly string language;

		private XmlLexicon(string file, string language) : base(file, null)
		{
			this.file = file;
			this.language = language;
		}

		public static XmlLexicon Get(ScrText scrText)
		{
			string file = Path.Combine(scrText.Directory, "Lexicon.xml");
			lock (lexicons)
			{
				if (!lexicons.TryGetValue(file, out var lexicon))
				{
					lexicons[file] = lexicon = new XmlLexicon(file, scrText.Settings.LanguageID.Id);
					lexicon.LoadLexicon();
				}
				return lexicon;
			}
		}

		public IEnumerable<Lexeme> Lexemes => lexemes.ToList();

		public IEnumerable<string> ValidLanguages => new[] { language, "en" }.Distinct();

		public Lexeme FindOrCreateLexeme(LexemeType type, string lexicalForm)
		{
			var lexeme = lexemes.FirstOrDefault(l => l.Type == type && l.LexicalForm == lexicalForm);
			if (lexeme == null)
			{
				lexemes.Add(lexeme = new XmlLexeme(type, lexicalForm));
				Save();
			}
			return lexeme;
		}

		private void LoadLexicon()
		{
			if (!File.Exists(file))
				return;
			var root = XDocument.Load(file).Root;
			foreach (var element in root.Elements("Lexeme"))
			{
				Enum.TryParse((string)element.Attribute("Type"), out LexemeType type);
				var lexeme = new XmlLexeme(type, (string)element.Attribute("Form"), (int?)element.Attribute("Homograph") ?? 0);
				foreach (var senseElement in element.Elements("Sense"))
				{
					var sense = new XmlSense((string)senseElement.Attribute("Id"));
					foreach (var gloss in senseElement.Elements("Gloss"))
						sense.AddGloss((string)gloss.Attribute("Language"), gloss.Value);
					lexeme.senses.Add(sense);
				}
				lexemes.Add(lexeme);
			}
			foreach (var element in root.Elements("Analysis"))
			{
				var parts = element.Elements("Lexeme").Select(l => (Lexeme)lexemes.FirstOrDefault(x => x.Id == (string)l.Attribute("Id"))).ToList();
				if (parts.All(p => p != null))
					analyses.Add(new XmlWordAnalysis((string)element.Attribute("Word"), parts));
			}
		}

		protected override void Save()
		{
			new XDocument(new XElement("Lexicon",
				lexemes.Select(l => new XElement("Lexeme", new XAttribute("Type", l.Type), new XAttribute("Form", l.LexicalForm),
					new XAttribute("Homograph", l.HomographNumber),
					l.senses.OfType<XmlSense>().Select(s => new XElement("Sense", new XAttribute("Id", s.Id),
						s.Glosses.Select(g => new XElement("Gloss", new XAttribute("Language", g.Language), g.Text)))))),
				analyses.Select(a => new XElement("Analysis", new XAttribute("Word", a.Word),
					a.Select(l => new XElement("Lexeme", new XAttribute("Id", l.Id))))))).Save(file);
		}
	}
}
