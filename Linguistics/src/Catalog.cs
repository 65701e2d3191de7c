using System;
using System.Collections.Generic;

using PtxUtils;

namespace Linguistics
{
	#region Catalog class
    /// <summary>	A catalog. </summary>
    public sealed class Catalog
    {
        /// <summary>	Delegate used to prune and retain a catalog. </summary>
	    /// <param name="entry">	The entry. </param>
	    /// <returns>	true if the given entry should be retained. </returns>
        public delegate bool PruneFilterDelegate(Entry entry);
		
        /// <summary>	Identifier of the corpus on which we based this catalog. </summary>
        public readonly Corpus Corpus;
        /// <summary>	The type of the item. </summary>
        public readonly Type ItemType;
		
        /// <summary>   If this is a reverse catalog, origin is the catalog from which it is built. </summary>
        public readonly Catalog Origin;
		
        /// <summary>  
        /// At index verseSeqId, contains the list of instances of the items
        /// in this catalog that occur in a given verse.
        /// </summary>
        private readonly List<Instance>[] verseInstances;
		
        private Dictionary<Item, Entry> itemToEntry;
        private bool isSealed;
		
        private List<Entry> entries;
        private ReverseCatalog reverse;

		#region Construction
		/// <summary>	Constructor. </summary>
		/// <param name="corpus">   	The corpus. </param>
		/// <param name="itemType"> 	Type of the item. </param>
        public Catalog(Corpus corpus, Type itemType)
		    : this(corpus, itemType, null)
        {
        }

		/// <summary>	Constructor. </summary>
		/// <param name="corpus">   	The corpus. </param>
		/// <param name="itemType"> 	Type of the item. </param>
		/// <param name="origin">   	The origin. </param>
        public Catalog(Corpus corpus, Type itemType, Catalog origin)
        {
            // Verse slots are sized from corpus.Verses.Count, so the corpus has to be complete
            // first.
            if (!corpus.Sealed)
                throw new ArgumentException("Corpus is not sealed");
            this.Corpus = corpus;
            this.ItemType = itemType;
            this.Origin = origin;
            this.entries = new List<Entry>();
            this.itemToEntry = new Dictionary<Item, Entry>();
            verseInstances = new List<Instance>[corpus.Verses.Count];
            isSealed = false;
        }
		#endregion
		#region Sealing methods

		/// <summary>	Seals this object. </summary>
        public void Seal()
        {
            Seal(1);
        }

		/// <summary>	Seals with a minimum count. </summary>
		/// <param name="minCount">	Minimum count an entry must have to be retained. </param>
        public void Seal(int minCount)
        {
            // A minCount of 1 or less skips pruning, since every entry present in some verse has a
            // count of at least 1.
            if (minCount > 1)
                Seal(new PruneFilterDelegate(delegate(Entry e)
                {
                    return e.Count >= minCount;
                }));
            else
                Seal(null);
        }
       
		/// <summary>	Seals and prunes with the given filter. </summary>
		/// <param name="filter">	Specifies the filter. </param>
        public void Seal(PruneFilterDelegate filter)
        {
            // Tracks the last verse that counted each entry, so an item occurring several times in
            // one verse is counted only once.
            int[] seqIds = new int[entries.Count];
            for (int i = 0; i < entries.Count; i++)
                seqIds[i] = -1;
            for (int v = 0; v < verseInstances.Length; v++)
            {
                if (verseInstances[v] == null)
                    continue;
                foreach (Instance instance in verseInstances[v])
                {
                    if (seqIds[instance.Entry.SeqId] != v)
                    {
                        // Count is a ushort, so more than 65535 verses for one entry would wrap
                        // around.
                        instance.Entry.count++;
                        seqIds[instance.Entry.SeqId] = v;
                    }
                }
            }
            // Pruning uses the counts computed above and therefore has to follow counting.
            if (filter != null)
                Prune(filter);
            isSealed = true;
        }

		/// <summary>	Prunes using the given filter. </summary>
		/// <param name="filter">	Specifies the filter. </param>
        private void Prune(PruneFilterDelegate filter)
        {
            // prune verseInstances lists
            for (int v = 0; v < verseInstances.Length; v++)
            {
                if (verseInstances[v] == null)
                    continue;
                List<Instance> newList = new List<Instance>(verseInstances[v].Count);
                foreach (Instance inst in verseInstances[v])
                {
                    if (filter(inst.Entry))
                        newList.Add(inst);
                }
                newList.TrimExcess();
                verseInstances[v] = newList;
            }
            // prune entries
            List<Entry> prunedEntries = new List<Entry>(entries.Count);
            foreach (Entry entry in entries)
            {
                if (filter(entry))
                {
                    // Entries are renumbered to stay dense, matching their new positions in the
                    // list.
                    entry.seqId = prunedEntries.Count;
                    prunedEntries.Add(entry);
                }
            }
            prunedEntries.TrimExcess();
            entries = prunedEntries;
            // recreate the hash table
            itemToEntry = new Dictionary<Item, Entry>(entries.Count);
            foreach (Entry entry in entries)
                itemToEntry.Add(entry.Item, entry);
        }

        public ReverseCatalog Reverse
        {
            get 
			{
                // Built lazily when first used; it captures the catalog as it stands at that
                // point, so it should be requested only after sealing.
                if (reverse == null) 
                    GenerateReverse();
                return reverse;
            }
        }

		/// <summary>	Generate a reverse. </summary>
        public void GenerateReverse()
        {
            if (reverse == null)
                reverse = new ReverseCatalog(this);
        }

		#endregion
		#region Public catalog methods

		/// <summary>	Gets the entries. </summary>
		/// <returns>	The entries. </returns>
        public List<Entry> Entries
        {
            get
            {
                return entries;
            }
        }

		/// <summary>	Gets the entry by item. </summary>
		/// <param name="item">	The item. </param>
		/// <returns>	The entry by item. </returns>
        public Entry GetEntryByItem(Item item)
        {
            Entry entry;
            itemToEntry.TryGetValue(item, out entry);
            return entry;
        }

		/// <summary>	Gets the entry by item. </summary>
		/// <param name="item">	The item. </param>
		/// <returns>	The entry by item. </returns>
        public Entry this[Item item] { get { return GetEntryByItem(item); } }

		/// <summary>	Gets the verse instances. </summary>
		/// <param name="verseSeqId">	Identifier for the verse sequence. </param>
		/// <returns>	The verse instances. </returns>
        public List<Instance> GetVerseInstances(int verseSeqId)
        {
            // Out-of-range or empty verses give a fresh empty list instead of throwing.
            if (verseSeqId < 0 || verseSeqId >= verseInstances.Length ||
                verseInstances[verseSeqId] == null)
                return new List<Instance>(0);
            return verseInstances[verseSeqId];
        }

		/// <summary>	Gets the verse instances. </summary>
		/// <param name="verse">	The verse. </param>
		/// <returns>	The verse instances. </returns>
		public List<Instance> GetVerseInstances(Verse verse)
		{
			return GetVerseInstances(verse.SeqId);
		}

		/// <summary>	Adds a verse instances. </summary>
		/// <exception cref="InvalidOperationException">	Thrown when the requested operation is invalid. </exception>
		/// <exception cref="ArgumentException">	Thrown when one or more arguments have unsupported or
		/// 										illegal values. </exception>
		/// <param name="verseSeqId">	Identifier for the verse sequence. </param>
		/// <param name="instances">	The instances. </param>
        public void AddVerseInstances(int verseSeqId, List<Instance> instances)
        {
            if (isSealed)
                throw new InvalidOperationException("Catalog is sealed");
            // Each verse may be filled only once.
            if (verseInstances[verseSeqId] != null)
                throw new ArgumentException("Duplicate verse index added");
            // The list is kept by reference, so later changes to it by the caller would alter the
            // catalog.
            instances.TrimExcess();
            verseInstances[verseSeqId] = instances;
        }

		/// <summary>	Generates an entry. </summary>
		/// <exception cref="InvalidOperationException">	Thrown when the requested operation is invalid. </exception>
		/// <exception cref="ArgumentException">	Thrown when one or more arguments have unsupported or
		/// 										illegal values. </exception>
		/// <param name="item">	The item. </param>
		/// <returns>	The new entry. </returns>
        public Entry GenerateEntry(Item item)
        {
            if (isSealed)
                throw new InvalidOperationException("Catalog is sealed");
            if (!ItemType.IsInstanceOfType(item))
                throw new ArgumentException("Item is of incorrect type");
            Entry entry;
            // Duplicate items reuse their existing entry; SeqId equals the position in entries.
            if (!itemToEntry.TryGetValue(item, out entry))
            {
                entry = new Entry(item, entries.Count);
                itemToEntry[item] = entry;
                entries.Add(entry);
            }
            return entry;
        }
		#endregion
    }
	#endregion
}
