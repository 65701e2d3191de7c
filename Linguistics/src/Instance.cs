using System;

namespace Linguistics
{
	/// <summary>	An instance of an item. </summary>
    public class Instance
    {
        public readonly Entry Entry;
        public readonly int Index;
        public readonly ushort Length;
		
		/// <summary>	Constructor. </summary>
		/// <exception cref="ArgumentException">	Thrown when one or more arguments have unsupported or
		/// 										illegal values. </exception>
		/// <param name="entry">	The entry. </param>
		/// <param name="index">	Zero-based index of the instance. </param>
		/// <param name="length">	The length. </param>
        public Instance(Entry entry, int index, int length)
        {
            // Length is stored as ushort to save memory; longer spans are rejected.
            if (length > ushort.MaxValue)
                throw new ArgumentException("length ("+length+") must fit inside an unsigned short");
            this.Entry = entry;
            this.Index = index;
            this.Length = (ushort)length;
        }
		/// <summary>	The end index of the instance. </summary>
		/// <value>	The end. </value>
        public int End { get { return Index + Length; } }
		
		/// <summary>	Query if the two instances overlap. </summary>
		/// <param name="a">	The Instance to process. </param>
		/// <param name="b">	The Instance to process. </param>
		/// <returns>	true if overlaps, false if not. </returns>
        public static bool Overlaps(Instance a, Instance b)
        {
            if (a.Index < b.Index)
                return b.Index < a.End;
            else
                return a.Index < b.End;
        }
    }
}
