/*
 * Three kinds of relation by which one lexeme can be related to another.
 */
namespace Paratext.InternalShared.Lingustics
{
	public enum RelatedLexemeType { Gloss, SemanticDomain, Lexical }
}
