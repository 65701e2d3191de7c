using InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using System;
using System.IO;
using System.Linq;
using static PublishingAssistant.Extensions.IDCollectionExtensions;
using static PublishingAssistant.Extensions.IDExtensionsForSBAssets;

namespace PublishingAssistant.Utilities
{
    public class IDLibraryUtilities
    {
        /// <summary>
        ///  Empty the given library of all its assets.
        /// </summary>
        public static void EmptyLibrary(Library library)
        {
            if (library?.Assets != null)
            {
                // The asset list is copied first so deleting does not change the collection while
                // it is being walked.
                foreach (Asset asset in library.Assets.IDToList())
                    asset.Delete();
            }
        }

        /// <summary>
        /// Close the given library and clear the ref parameter
        /// </summary>
        public static void CloseLibrary(ref Library library)
        {
            if (library != null)
            {
                // FullName is read before Close, as the file is deleted after the library is
                // closed and the variable cleared.
                string fileName = library.FullName;
				library.Close();
                library = null;
                WaitForInDesignToCloseTheLibrary(fileName);
            }
        }

        /// <summary>
        /// Deletes the library file, retrying while it may still be locked after closing.
        /// </summary>
        private static void WaitForInDesignToCloseTheLibrary(string libraryFileName)
        {
            FileUtilities.DeleteWithDelays(libraryFileName);
        }

        /// <summary>
        /// Return the indicated library, creating it if necessary.
        /// </summary>
        /// <param name="libName">The name of the library (without the path, the .indl, underline character and job name</param>
        /// <param name="job">The job being produced</param>
        /// <param name="docFileName">the source sfm file being processed</param>
        /// <param name="createIfNecessary">True indicates the library should be created if it doesn't already exist, False says return null if the file doesn't exist</param>
        public static InDesign.Library GetLibrary(string libName, Job job, string docFileName, bool createIfNecessary, InDesign.Application idApp)
        {
            string libFolder = Path.Combine(job.JobDirectory, @"Libraries");
            // The name of the library file is "<doc>_<lib> (<job>).indl", and open libraries are
            // matched on this full path.
            string fileName = Path.Combine(libFolder, docFileName + "_" + libName + " (" + job.JobName + ").indl");
            if (!Directory.Exists(libFolder))
            {
                PathUtilities.CreateFolder(libFolder);
            }

            // See if InDesign already has the library
            for (int i = 1; i <= idApp.Libraries.Count; i++)
            {
                Library lib = PAGlobal.IDApp.Libraries.IDItem(i);
                if (lib.FullName == fileName)
                    return lib;
            }
            InDesign.Library sbLib;
            // An existing file is opened rather than added, because adding a library at an
            // existing path would not reuse that file.
            if (File.Exists(fileName))
            {
                // Otherwise, it might not be open so try opening it, if it exists.
                sbLib = (InDesign.Library)PAGlobal.IDApp.Open(fileName, true, InDesign.idOpenOptions.idDefaultValue);
            }
            else if (createIfNecessary)
            {
                sbLib = PAGlobal.IDApp.Libraries.Add(fileName);
            }
            else
            {
                sbLib = null;
            }
            return sbLib;
        }

        /// <summary>
        /// Moves an InDesign element to a different library
        /// </summary>
        /// <param name="asset">Instance of InDesign asset</param>
        /// <param name="sourceLib">Instance to hold old InDesign library</param>
        /// <param name="destLib">Instance to hold new InDesign library</param>
        /// <returns>Instance to hold the new asset</returns>
        public static InDesign.Asset MoveAsset(object asset, InDesign.Library sourceLib, InDesign.Library destLib)
        {
            // The stored copy takes its key from the object's name, which must match the old
            // asset's key for the lookup below.
            Asset assetDest = destLib.Store(asset);
            string key = IDO.Name(asset);

            Asset oldAsset = sourceLib.AssetGet(key);

            assetDest.Name = oldAsset.Name;
            assetDest.Description = oldAsset.Description;
            assetDest.Label = oldAsset.Label;

            assetDest.ReferenceSet(oldAsset.ReferenceGet());

            // set this asset's status based on the old asset status
            assetDest.StatusSet(oldAsset.StatusGet());
            // A NoWarning status is turned into NoStatus in the destination library.
            if (assetDest.StatusGet() == AssetStatusTypes.NoWarning)
                assetDest.StatusSet(AssetStatusTypes.NoStatus);

            assetDest.KeySet(oldAsset.KeyGet());
            assetDest.TypeSet(oldAsset.TypeGet());
            assetDest.IdentifyingTextSet(oldAsset.IdentifyingTextGet());

            // The source asset is removed only after every property has been copied.
            oldAsset.Delete();

            return assetDest;
        }

		/// <summary>
		/// Places the asset in the active document, stores it in the destination library and removes it from the source library
		/// </summary>
		public static InDesign.Asset MoveAssetByPlacing(InDesign.Asset asset, InDesign.Library sourceLib, InDesign.Library destLib)
		{
			// A key that already exists in the destination means the two libraries conflict; the
			// move is refused before anything is placed.
			Asset assetAlreadyInDest = destLib.AssetGet(asset.KeyGet());
			if (assetAlreadyInDest != null)
			{
				string messageToLog = $"\"{sourceLib.Name}\" contains \"{asset.Name + asset.Description}\".\r\n\r\n\"{destLib.Name}\" contains \"{assetAlreadyInDest.Name + assetAlreadyInDest.Description}\".\r\n\r\nThese conflict with each other. You should use Menu > Tools > Library Manager > Refresh Libraries.";
				string messageToIsolate = String.Format(Localizer.Str("\"{0}\" contains \"{1}\"."), sourceLib.Name, asset.Name + asset.Description) + "\r\n" +
					"\r\n" + String.Format(Localizer.Str("\"{0}\" contains \"{1}\"."), destLib.Name, assetAlreadyInDest.Name + assetAlreadyInDest.Description) + "\r\n" +
					"\r\n" + Localizer.Str("These conflict with each other. You should use Menu > Tools > Library Manager > Refresh Libraries.");
				throw new InvalidPADataException(messageToLog, messageToIsolate);
			}
			object objInDoc = IDO.FirstItem(asset.PlaceAsset(PAGlobal.IDApp.ActiveDocument));
			var assetInDest = MoveAsset(objInDoc, sourceLib, destLib);
			// The placed copy was needed only to store it again, so it is removed from the
			// document.
			IDO.Delete(objInDoc);
			return assetInDest;
		}
	}
}
