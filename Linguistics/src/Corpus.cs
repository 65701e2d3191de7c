using System;
using System.Collections.Generic;

using PtxUtils;

namespace Linguistics
{
	/// <summary>	A corpus. </summary>
    public sealed class Corpus
    {
        private readonly List<Verse> verses;
        private readonly Dictionary<Object, Verse> refToVerse;
        private bool isSealed;

        public readonly string Id;
        public readonly string Name;
        public readonly DateTime LastModified;
        public readonly string FontName;
        public readonly float FontSize;

		/// <summary>	Gets the localized language. </summary>
        public string LocalizedLanguage { get; private set; }

		#region Construction

		/// <summary>	Constructor. </summary>
		/// <param name="id">					The identifier. </param>
		/// <param name="name">					The name. </param>
		/// <param name="localizedLanguage">	The localized language. </param>
		/// <param name="fontName">				Name of the font. </param>
		/// <param name="fontSize">				Size of the font. </param>
		/// <param name="lastModified">			The last modified. </param>
        public Corpus(string id, string name, string localizedLanguage, string fontName, float fontSize, DateTime lastModified)
        {
            Id = id;
			Name = name;
			LocalizedLanguage = localizedLanguage;
            LastModified = lastModified;
			// This corpus id always gets a fixed font, whatever font is passed in.
			FontName = (id.Equals("INEU")) ? "Pigiarniq" : fontName;
            FontSize = fontSize;
            verses = new List<Verse>(2000);
            refToVerse = new Dictionary<object,Verse>(2000);
            isSealed = false;
        }

		#endregion
		#region members

		/// <summary>	Gets the verses. </summary>
		/// <value>	The verses. </value>
		public List<Verse> Verses { get { return verses; } }

		/// <summary>	Gets a value indicating whether this Corpus is sealed. </summary>
		/// <value>	true if sealed, false if not. </value>
		public bool Sealed { get { return isSealed; } }
		#endregion

		/// <summary>	Seals this object. </summary>
		public void Seal()
        {
            // Sealing is one-way; afterwards AddVerse throws, and Catalog requires a sealed
            // corpus.
            isSealed = true;
            // a corpus labelled English whose first verses lack " the " is labelled by its id instead
            if (LocalizedLanguage.Equals("English (en)") && verses.Count > 3)
            {
                string start = verses[0].Text + " " + verses[1].Text + " " + verses[2].Text;
                if (start.IndexOf(" the ", StringComparison.Ordinal) == -1)
                    LocalizedLanguage = Id;
            }
        }

		/// <summary>	Adds a verse. </summary>
		/// <exception cref="InvalidOperationException">	Thrown when the requested operation is invalid. </exception>
		/// <param name="verseRef">  	The verse reference. </param>
		/// <param name="text">		 	The text. </param>
		/// <param name="wordRanges">	The word ranges. </param>
        public void AddVerse(object verseRef, string text, StringRange[] wordRanges)
        {
            if (isSealed)
                throw new InvalidOperationException("Corpus is sealed");
            // Repeated references are silently ignored and the first text is kept.
            if (refToVerse.ContainsKey(verseRef))
            {
                return;
            }
            Verse verse = new Verse(verseRef, text, wordRanges);
            // SeqId equals the position in verses, which catalogs use as an array index.
            verse.seqId = verses.Count;
            refToVerse.Add(verse.VerseRef, verse);
            verses.Add(verse);
        }

		/// <summary>	Looks up the given verse. </summary>
		/// <param name="verseRef">	The verse reference. </param>
		/// <returns>	Null if the verse cannot be found. </returns>
        public Verse LookupVerse(object verseRef)
        {
            Verse verse;
            refToVerse.TryGetValue(verseRef, out verse);
            return verse;
        }

		/// <summary>	Looks up the given verse and returns its index. </summary>
		/// <param name="verseRef">	The verse reference. </param>
		/// <returns>	
		/// 	<para>The index of the given verse;</para>
		/// 	<para>-1 if the verse cannot be found.</para>
		/// </returns>
        public int LookupVerseSeqId(object verseRef)
        {
            Verse verse = LookupVerse(verseRef);
            if (verse == null)
                return -1;
            return verse.SeqId;
        }

		/// <summary>	Intersect corpuses. </summary>
		/// <param name="a">	A corpus to process. </param>
		/// <param name="b">	A corpus to process. </param>
		/// <param name="aprime">	[out] The verses of a that are also in b. </param>
		/// <param name="bprime">	[out] The verses of b that are also in a. </param>
        public static void IntersectCorpuses(Corpus a, Corpus b, out Corpus aprime, out Corpus bprime)
        {
            aprime = new Corpus(a.Id, a.Name, a.LocalizedLanguage, a.FontName, a.FontSize, a.LastModified);
            bprime = new Corpus(b.Id, b.Name, b.LocalizedLanguage, b.FontName, b.FontSize, b.LastModified);
            // Follows a's verse order, so both outputs get matching SeqIds for shared references.
            foreach (Verse av in a.verses)
            {
                Verse bv = b.LookupVerse(av.VerseRef);
                if (bv != null)
                {
                    aprime.AddVerse(av.VerseRef, av.Text, av.WordRanges);
                    bprime.AddVerse(bv.VerseRef, bv.Text, bv.WordRanges);
                }
            }
            aprime.Seal();
            bprime.Seal();
        }

		/// <summary>	Filter verses. </summary>
		/// <param name="verseFilter">	Provides verse filtering. </param>
		/// <returns>	A Corpus. </returns>
        public Corpus FilterVerses(Predicate<Verse> verseFilter)
        {
            // Verses get new, dense SeqIds in the filtered corpus, so catalogs built on the source
            // corpus do not match it.
            Corpus newCorpus = new Corpus(Id, Name, LocalizedLanguage, FontName, FontSize, LastModified);
            foreach (Verse verse in verses)
            {
                if (verseFilter(verse))
                    newCorpus.AddVerse(verse.VerseRef, verse.Text, verse.WordRanges);
            }
            newCorpus.Seal();
            return newCorpus;
        }
    }
}
