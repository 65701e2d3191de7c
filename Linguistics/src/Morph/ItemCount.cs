/*
 * Per-item tally of distinct words, deduplicated by last counted word index.
 */
namespace Linguistics.Morph
{
    internal sealed class ItemCount
    {
        public int WordCount;
        public int LastWordId = -1;
    }
}
