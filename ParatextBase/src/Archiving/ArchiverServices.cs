using System.Collections.Generic;
using System.Linq;
using Paratext.Data.DBLServices;

namespace Paratext.Base.Archiving
{
    /// <summary>
    /// Provides support for functions such as archiving.
    /// </summary>
    public static class ArchiverServices
    {
        #region Methods for determining if the manifest has changed
        /// <summary>
        /// SequenceEqual uses each resource's default equality, so a reordered or resized list
        /// counts as changed; either argument being null throws rather than returning false.
        /// </summary>
        internal static bool DoMatchManifestChecksums(IEnumerable<IManifestResource> oldManifest, IEnumerable<IManifestResource> newManifest)
        {
            // Check if both manifests hold equal resources in the same order
            return newManifest.SequenceEqual(oldManifest);
        }
        #endregion
    }
}
