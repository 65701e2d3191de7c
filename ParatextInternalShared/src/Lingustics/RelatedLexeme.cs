using Paratext.LexicalContracts;

namespace Paratext.InternalShared.Lingustics
{
	/// <summary>
	/// A lexeme found to be related to another lexeme or term, with the kind of relation and the
	/// gloss, semantic domain or relation name that links them.
	/// </summary>
	public sealed class RelatedLexeme
	{
		public RelatedLexeme(Lexeme lexeme, RelatedLexemeType type, string relation)
		{
			Lexeme = lexeme;
			Type = type;
			Relation = relation;
		}

		public Lexeme Lexeme { get; }

		public RelatedLexemeType Type { get; }

		public string Relation { get; }
	}
}
