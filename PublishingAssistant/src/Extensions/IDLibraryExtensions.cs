/*
 * Looks up and resets assets in an InDesign library, identifying each asset by the key that KeyGet
 * returns. AssetGet for a manual insertion item chooses the key from the item's type, the note ID
 * for sidebar notes and the full link ID for illustrations, then scans the assets for it. The
 * reset methods walk every asset and set one status field back to its neutral value.
 */
using InDesign;
using PublishingAssistant.PALibraries;
using PublishingAssistant.StudyBible;

namespace PublishingAssistant.Extensions
{
    public static class IDLibraryExtensions
    {
        /// <summary>
        /// Builds a dictionary from all assets with IDToDict on every call, then tests whether the
        /// key is among its keys.
        /// </summary>
        public static bool ContainsAsset(this Library library, string key) => library.Assets.IDToDict().ContainsKey(key);

        public static bool ContainsAsset(this Library library, Asset asset)
        {
            string key = asset.KeyGet();
            return library.ContainsAsset(key);
        }

        public static Asset AssetGet(this Library library, ManualInsertionItem mii)
        {
            string sourceKey;
            switch (mii.ItemType)
            {
                case ManualInsertionItem.ManualInsertionItemType.SidebarNote:
                    sourceKey = mii.NoteItem.NoteID;
                    break;
                case ManualInsertionItem.ManualInsertionItemType.Illustration:
                    sourceKey = mii.illustrationInfoItem.FullLinkID;
                    break;
                // Any other item type throws NotSupportedException.
                default: throw new System.NotSupportedException();
            }
            return library.AssetGet(sourceKey);
        }

        public static Asset AssetGet(this Library library, string label)
        {
            // The loop runs from 1 to Count, indexing the collection from 1; the first asset whose
            // key matches is returned, or null if none does.
            for (int i = 1; i <= library.Assets.Count; i++)
            {
                Asset asset = library.Assets.IDItem(i);
                if (asset.KeyGet() == label) return asset;
            }
            return null;
        }

        /// <summary>
        /// Returns the library so the call can be chained.
        /// </summary>
        public static Library ResetItemsStatusAndDescription(this Library library, SBDocument sbDoc)
        {
            foreach (Asset asset in library.Assets.IDToEnumerable())
                asset.ResetStatusAndDescription(sbDoc);
            return library;
        }

        public static void ResetAdjustCycleStatus(this Library library)
        {
            foreach (Asset asset in library.Assets.IDToEnumerable())
                asset.AdjustCycleStatusSet(IDExtensionsForSBAssets.AdjustCycleStatusType.None);
        }

        public static void ResetInNoteFrameThreadingStatus(this Library library)
        {
            foreach (Asset asset in library.Assets.IDToEnumerable())
                asset.InNoteFrameThreadingStatusSet(IDExtensionsForSBAssets.InNoteFrameThreadingStatusType.NoStatus);
        }
    }
}
