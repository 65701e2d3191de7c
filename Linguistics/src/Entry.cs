using System;

namespace Linguistics
{
	/// <summary>	An entry of a catalog. </summary>
    public sealed class Entry
    {
        public readonly Item Item;
        internal ushort count;
        internal int seqId;

		/// <summary>	Constructor. </summary>
		/// <param name="item">	The item. </param>
		/// <param name="seqId">	Index of the entry in its catalog. </param>
        internal Entry(Item item, int seqId)
        {
            this.Item = item;
            this.seqId = seqId;
            count = 0;
        }

		/// <summary>	Number of verses in which the item occurs. </summary>
        public int Count { get { return count; } }

		/// <summary>	Index of the entry in its catalog. </summary>
        public int SeqId { get { return seqId; } }
    }
}
