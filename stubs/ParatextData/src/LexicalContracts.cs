// Replacement of outside code: the contracts between a project and a lexicon (the lexical plug-in
// interfaces), written from the callers and implementers in this repo (002 Lingustics).
using System.Collections.Generic;

namespace Paratext.LexicalContracts
{
	public enum LexemeType
	{
		Word,
		Prefix,
		Suffix,
		Stem,
		Infix,
		Root,
		Bound,
		Enclitic,
		InflPrefix,
		InflSuffix,
		Phrase,
	}

	public enum LexicalProjectValidationResult
	{
		Valid,
		NotConfigured,
		ProjectDoesNotExist,
		InvalidLanguage,
		AccessDenied,
		UnknownError,
	}

	/// <summary>A text in a language (e.g. a gloss).</summary>
	public interface LanguageText
	{
		string Language { get; }
		string Text { get; }
	}

	public interface LexiconSemanticDomain
	{
		string Name { get; }
	}

	/// <summary>One meaning of a lexeme.</summary>
	public interface LexiconSense
	{
		IEnumerable<LanguageText> Glosses { get; }
		IEnumerable<LexiconSemanticDomain> SemanticDomains { get; }
	}

	/// <summary>A link from a lexeme to another (e.g. a synonym).</summary>
	public interface LexicalRelation
	{
		Lexeme Lexeme { get; }
		string Name { get; }
	}

	/// <summary>An entry of a lexicon: a form of a type (word, stem, affix, ...).</summary>
	public interface Lexeme
	{
		string Id { get; }
		LexemeType Type { get; }
		string LexicalForm { get; }
		string DisplayString { get; }
		string CitationForm { get; }
		int HomographNumber { get; }
		IEnumerable<LexiconSense> Senses { get; }
		LexiconSense AddSense();
		void RemoveSense(LexiconSense sense);
		IEnumerable<LexicalRelation> LexicalRelations { get; }
		IEnumerable<string> AlternateForms { get; }
	}

	public interface Lexicon
	{
		IEnumerable<Lexeme> Lexemes { get; }
		IEnumerable<string> ValidLanguages { get; }
		Lexeme FindOrCreateLexeme(LexemeType type, string lexicalForm);
	}

	/// <summary>How a word splits into lexemes (morphemes), in order.</summary>
	public interface WordAnalysis : IEnumerable<Lexeme>
	{
		string Word { get; }
	}

	/// <summary>The known analyses of words.</summary>
	public interface WordAnalyses
	{
		IEnumerable<WordAnalysis> GetWordAnalyses(string word);
		WordAnalysis CreateWordAnalysis(string word, IEnumerable<Lexeme> lexemes);
		void AddWordAnalysis(WordAnalysis analysis);
		void RemoveWordAnalysis(WordAnalysis analysis);
	}

	/// <summary>A lexicon held by another program.</summary>
	public interface LexiconPlugin
	{
		LexicalProjectValidationResult ValidateLexicalProject(string projectId, string langId);
		Lexicon GetLexicon(string scrTextName, string projectId, string langId);
		WordAnalyses GetWordAnalyses(string scrTextName, string projectId, string langId);
	}
}
