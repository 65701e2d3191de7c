using System;
using PtxUtils;

namespace Linguistics
{
    /// <summary>
    /// A verse of a corpus; its SeqId is set by Corpus.AddVerse and is its position in that corpus.
    /// </summary>
    public class Verse : System.IComparable
    {
        // required fields (never null)
        public readonly object VerseRef;
        public readonly string Text;
        public readonly StringRange[] WordRanges;
        internal int seqId;
		
        /// <summary>	Constructor. </summary>
	    /// <param name="verseRef">  	The verse reference. </param>
	    /// <param name="text">		 	The text. </param>
	    /// <param name="wordRanges">	The word ranges. </param>
       internal Verse(object verseRef, string text, StringRange[] wordRanges)
        {
            this.VerseRef = verseRef;
            this.Text = text;
            this.WordRanges = wordRanges;
        }
		
        /// <summary>	Unique identifier of this verse. </summary>
	    /// <value>	The identifier of the sequence. </value>
        public int SeqId { get { return seqId; } }
		
        /// <summary>	Compares this verse with another by sequence identifier. </summary>
	    /// <exception cref="ArgumentException">	Thrown when obj is not a Verse. </exception>
	    /// <param name="obj">	An object to compare with this instance. </param>
		/// <returns>
		/// 	A value that indicates the relative order of the objects being compared.
		/// </returns>
        public int CompareTo(object obj)
        {
            if (obj is Verse)
            {
                Verse other = (Verse)obj;
                // Ordering by SeqId matches corpus order, and is meaningful only for verses of the
                // same corpus.
                return seqId.CompareTo(other.seqId);
            }
            else
                throw new ArgumentException("Object is not a Verse");
        }
    }
}
