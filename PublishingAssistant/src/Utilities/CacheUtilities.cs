using Paratext.Data;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.Utilities
{
    /// <summary>
    /// Manages various caches we've built up, so that later passes don't need to re-do things.
    /// </summary>
    public static class CacheUtilities
    {
        /// <summary>
        /// Holds only the ids of documents found to have empty libraries, so a missing id means
        /// "not yet checked or not empty", never a confirmed non-empty library.
        /// </summary>
        static HashSet<HexId> libraryCache = new HashSet<HexId>();

        #region Croak on Empty docs

        public static bool AreLibrariesEmpty(HexId documentGuid)
        {
            return libraryCache.Contains(documentGuid);
        }

        public static void LibrariesAreEmpty(HexId documentGuid)
        {
            libraryCache.Add(documentGuid);
        }

        /// <summary>
        /// Clears only the header/footer gathered data; ids recorded in the library cache stay set.
        /// </summary>
        public static void DocumentReset()
        {
            Headers.HeaderFooterDataGatherer.ResetCache();
        }

        #endregion
    }
}
