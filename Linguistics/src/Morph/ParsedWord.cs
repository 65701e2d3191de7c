/*
 * One candidate analysis of a word: the word, root and infl set are fixed at construction, while
 * GlossItem and the two counts are public and left for other code to set.
 */
namespace Linguistics.Morph
{
	public sealed class ParsedWord
	{
		public readonly string Word;
		public readonly Root Root;
		public readonly InflSet InflSet;
		public Item GlossItem;
		public int MatchCount, SrcCount;

		public ParsedWord(string word, Root root, InflSet inflSet)
		{
			Word = word;
			Root = root;
			InflSet = inflSet;
		}
	}
}
