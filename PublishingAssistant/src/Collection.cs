/*
 * Exposes a Count property and an integer indexer, and both throw NotSupportedException on every
 * read.
 */
using System;

namespace PublishingAssistant
{
    /// <summary>
    /// Not Done
    /// </summary>
    public class Collection
    {
        public int Count
        {
            get { throw new NotSupportedException(); }
        }

        public Object this[int i]
        {
            get { throw new NotSupportedException(); }
        }
    }
}
