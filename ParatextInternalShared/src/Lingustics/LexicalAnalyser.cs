using System.Collections.Generic;
using LexicalContractsData = Paratext.LexicalContracts;

namespace Paratext.InternalShared.Lingustics
{
	/// <summary>
	/// Executes lexical analysis on a single text
	/// </summary>
	public interface LexicalAnalyser : LexicalContractsData.WordAnalyses
	{
		/// <summary>
		/// Analyses the text.
		/// </summary>
		/// <param name="text">The text.</param>
		/// <param name="analysePhrases">if set to <c>true</c> [analyse phrases].</param>
		/// <returns>List of lexeme clusters</returns>
		IEnumerable<Paratext.Data.Linguistics.LexemeCluster> AnalyseText(string text, bool analysePhrases);

		/// <summary>
		/// Gets word analysis guesses / recommendations for word
		/// </summary>
		IEnumerable<LexicalContractsData.WordAnalysis> GuessWordAnalyses(string word);

		/// <summary>
		/// One overload takes only the word, the other also a data string. Both take allowOnlyOne
		/// and return the WordAnalysis.
		/// </summary>
		LexicalContractsData.WordAnalysis AddWordAnalysis(string word, bool allowOnlyOne);
		LexicalContractsData.WordAnalysis AddWordAnalysis(string word, string data, bool allowOnlyOne);
	}
}
