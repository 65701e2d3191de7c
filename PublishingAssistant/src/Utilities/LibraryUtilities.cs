namespace PublishingAssistant.Utilities
{
	using InDesign;

	using Microsoft.CSharp.RuntimeBinder;

	using Newtonsoft.Json;

	using NetLoc;

	using PublishingAssistant.DocumentNotes;
	using PublishingAssistant.Extensions;
	using PublishingAssistant.Illustrations;
	using PublishingAssistant.PALibraries;
	using PublishingAssistant.StudyBible;

	using PtxUtils;

	using System;
	using System.Collections.Generic;
	using System.Diagnostics;
	using System.Dynamic;
	using System.IO;
	using System.Linq;

	/// <summary>
	/// Utility class containing wrappers for Library API calls.
	/// </summary>
	/// <remarks>
	/// Take care that placed items have, or are given after placement,
	/// consistent page and text frame positioning no error in the document.
	/// </remarks>
	public class LibraryUtilities
	{
		// General-usage methods

		/// <summary>
		/// Empties all assets from a library.
		/// </summary>
		/// <param name="library">The library to empty.</param>
		public static void EmptyLibrary(Library library)
		{
			if (library?.Assets == null)
			{
				return;
			}

			// The assets are copied to a list first, so deleting them does not disturb the
			// enumeration.
			foreach (Asset asset in library.Assets.IDToList())
			{
				asset.Delete();
			}
		}

		public static void CloseLibrary(ref Library library)
		{
			if (library != null)
			{
				// FullName is read before Close, because the path is still needed after the
				// library has been closed and the caller's reference has been cleared.
				string fileName = library.FullName;
				library.Close();
				// Clearing the caller's reference through ref stops later use of the closed
				// library object.
				library = null;
				WaitForInDesignToCloseTheLibrary(fileName);
			}
		}

		/// <summary>
		/// Quickly deleting a library asset whose zip file has just been closed throws an exception.
		/// </summary>
		/// <remarks>
		/// Also see ReleaseComObjects in <see cref="SBDocument.AddNoteGroup"/>.
		/// </remarks>
		private static void WaitForInDesignToCloseTheLibrary(string libraryFileName)
		{
			FileUtilities.DeleteWithDelays(libraryFileName);
		}

		/// <summary>
		/// Find or create the specified Library for this Job.
		/// </summary>
		/// <remarks>
		/// The name includes the document name and job name.
		/// If the Library is not open, we check whether it exists on disk in which case we open it.
		/// If we create a new Library it is physically created on disk, empty.
		/// We ensure the Libraries directory exists.
		/// This means that after calling this method the Library file definitely exists on disk.
		/// If the params specifies not to create the Library if it doesn't exist, and it doesn't exist, it returns null.
		/// </remarks>
		/// <param name="libraryName">One of our standard library names.</param>
		/// <param name="job">Job that owns this selection.</param>
		/// <param name="documentFileName">For distinguishing Libraries owned by different documents.</param>
		/// <param name="createIfDoesNotExist">If true, the library will be created if it does not exist.</param>
		/// <param name="app">Your InDesign application</param>
		/// <returns>null if createIfDoesNotExist is false and the Library does not exist; otherwise a valid Library is returned. Check this before calling StoreIn, RemoveFrom, etc</returns>
		public static Library FindOrCreateLibrary(string libraryName, Job job, string documentFileName, bool createIfDoesNotExist, Application app)
		{
			Debug.Assert(app != null);
			string dir = Path.Combine(job.JobDirectory, "Libraries");
			// Example: document "Genesis", library "Used" and job "Job1" give
			// "Libraries\Genesis_Used (Job1).indl" under the job directory.
			string fileName = Path.Combine(dir, documentFileName + "_" + libraryName + " (" + job.JobName + ").indl");
			if (!System.IO.Directory.Exists(dir))
			{
				// The folder is created even when the call ends up returning null.
				PathUtilities.CreateFolder(dir);
			}
			int libraryCount = app.Libraries.Count;
			// Open libraries are checked first, then the file on disk, and a new library is
			// created only as a last step. InDesign collections are 1-based.
			for (int i = 1; i <= libraryCount; i++)
			{
				Library library = PAGlobal.IDApp.Libraries.IDItem(i);
				// This is an exact string match. A path that differs in case or in form is not
				// matched here and falls through to File.Exists and Open.
				if (library.FullName == fileName)
				{
					return library;
				}
			}
			if (File.Exists(fileName))
			{
				return (Library)PAGlobal.IDApp.Open(fileName);
			}
			return createIfDoesNotExist ? PAGlobal.IDApp.Libraries.Add(fileName) : null;
		}
		// Add a text frame or an illustration to a library
		private static Asset StoreObjectInLibrary(object obj, AssetProps assetProps, Library destinationLibrary)
		{
			// Only Groups and TextFrames can be stored.
			if (!(obj is Group) && !(obj is TextFrame))
			{
				throw new ArgumentException("Expected Group or TextFrame");
			}

			// Note that in InDesign there is no such thing as a duplicate asset key, so this will just
			// create another asset with the same name which will be a pain to remove later!
			// Design feature: For debugging purposes we don't want to silently overwrite existing assets.
			Asset current = destinationLibrary.AssetGet(assetProps.Key);
			if (current != null)
			{
				throw DuplicateAssetException(current, destinationLibrary);
			}

			Asset storedObject = destinationLibrary.Store(obj);
			// The properties are applied after Store, because Store creates the asset with default
			// properties.
			storedObject.SetProperties(assetProps);
			return storedObject;
		}

		/// <summary>
		/// Store an illustration group in a library.
		/// </summary>
		public static Asset StoreInLibrary(IllustrationGroup group, AssetProps assetProps, Library destinationLibrary)
		{
			return StoreObjectInLibrary(group.Group, assetProps, destinationLibrary);
		}

		/// <summary>
		/// Store a text frame in a library.
		/// </summary>
		public static Asset StoreInLibrary(TextFrame tf, AssetProps assetProps, Library destinationLibrary)
		{
			return StoreObjectInLibrary(tf, assetProps, destinationLibrary);
		}

		/// <summary>
		/// Store the text frame behind an IDTextFrame in a library.
		/// </summary>
		public static Asset StoreInLibrary(IDTextFrame tf, AssetProps assetProps, Library destinationLibrary)
		{
			if (!tf.IsValid)
			{
				throw IDTextFrame.InvalidTextFrameException();
			}
			return StoreObjectInLibrary(tf.GetBackingTextFrame(), assetProps, destinationLibrary);
		}

		/// <summary>
		/// Move an illustration group from the document into a library, removing its asset from the source library.
		/// </summary>
		/// <param name="group">The illustration group to move.</param>
		/// <param name="sourceLibrary">The library currently holding the group's asset.</param>
		/// <param name="destinationLibrary">The library to store the group in.</param>
		/// <returns>The stored asset</returns>
		public static Asset RemoveToLibrary(IllustrationGroup group, Library sourceLibrary, Library destinationLibrary)
		{
			string key = group.FullLinkID;
			Asset sourceAsset = sourceLibrary.AssetGet(key);
			if (sourceAsset == null)
			{
				throw AssetNotFoundException(key);
			}

			AssetProps props = AssetProps.FromAsset(sourceAsset);
			// The destination copy is stored before the source asset and the group are deleted. If
			// storing throws, for example on a duplicate key, the source asset and the group are
			// still in place.
			Asset storedAsset = StoreInLibrary(group, props, destinationLibrary);
			sourceAsset.Delete();
			group.Delete();
			return storedAsset;
		}

		/// <summary>
		/// Move an asset to another library by placing it in the active document and storing it again.
		/// </summary>
		/// <param name="asset">The asset to move.</param>
		/// <param name="sourceLibrary">The library currently holding the asset.</param>
		/// <param name="destinationLibrary">The library to move the asset to.</param>
		/// <returns>The new asset</returns>
		public static Asset MoveAssetByPlacing(Asset asset, Library sourceLibrary, Library destinationLibrary)
		{
			asset = asset.EnsureValid();
			string key = asset.KeyGet();
			// Duplicates are checked before anything is placed, so a conflict leaves the document
			// and both libraries unchanged.
			Asset duplicate = destinationLibrary.AssetGet(key);
			if (duplicate != null)
			{
				throw DuplicateAssetException(asset, duplicate, sourceLibrary, destinationLibrary);
			}

			object placedObject = IDO.FirstItem(asset.PlaceAsset(PAGlobal.IDApp.ActiveDocument));
			AssetProps props = AssetProps.FromAsset(asset);
			// The properties are read before Delete, because the asset can't be queried once it is
			// deleted. They carry the key, name and description over to the new asset.
			asset.Delete();
			asset = StoreObjectInLibrary(placedObject, props, destinationLibrary);
			// The document is only a staging area here. The placed copy is removed once it has
			// been stored.
			IDO.Delete(placedObject);
			return asset;
		}

		/// <summary>
		/// Get the assets of a library that are of the given manual insertion type.
		/// </summary>
		/// <param name="library">The library to search.</param>
		/// <param name="type">The type of item wanted.</param>
		/// <returns>The matching assets; empty for other types.</returns>
		public static List<Asset> AssetsByType(Library library, ManualInsertionItem.ManualInsertionItemType type)
		{
			List<Asset> assets = library.Assets.IDToList();
			switch (type)
			{
				case ManualInsertionItem.ManualInsertionItemType.SidebarNote:
					// The match is ordinal and case-sensitive: "sbar1" matches, but "Sbar1" does
					// not.
					return assets.Where(asset => asset.Name.StartsWith("sbar", StringComparison.Ordinal)).ToList();
				case ManualInsertionItem.ManualInsertionItemType.Illustration:
					return assets.Where(asset => asset.Name.StartsWith("fig", StringComparison.Ordinal)).ToList();
				default:
					return new List<Asset>();
			}
		}

		/// <summary>
		/// Place an object from a library into the document, and return that object.
		/// </summary>
		/// <param name="asset">The library asset to place.</param>
		/// <param name="sbPage">The StudyBible page on which to place the object.</param>
		/// <param name="options">Options for the current operation.</param>
		public static (IllustrationContext illustrationContext, object placedObject, Asset asset) PlaceLibraryItemOnPage(
			Asset asset, SBPage sbPage, OperationOptions options)
		{
			Trace.TraceInformation("~~~ Place Item on Page.");
			// The target page is selected before anything is placed.
			sbPage.IDPage.Select();
			var sbDoc = sbPage.SBDocument;

			asset = asset.EnsureValid();
			var props = AssetProps.FromAsset(asset);

			// Place the item from the library.
			// PlaceAsset always places the asset on its own page, i.e. in the Document,
			// Even if we called asset.Library.PlaceAsset.

			var (context, assetPlaced, placedObject) = PlaceItem();
			// The asset returned by PlaceItem is deleted, and the placed object is stored again in
			// the Used library with the original properties. This moves the item from its current
			// library into the Used library.
			assetPlaced.Delete();

			Asset placed = StoreObjectInLibrary(placedObject, props, sbDoc.UsedItemsLibrary());
			sbDoc.UpdateAssetDescription(placed);
			// New assets in the Used library are always marked: InAdjust when the operation runs
			// inside an adjust cycle, otherwise UseBeforeAdjust.
			placed.AdjustCycleStatusSet(options.InAdjust ? Extensions.IDExtensionsForSBAssets.AdjustCycleStatusType.InAdjust : Extensions.IDExtensionsForSBAssets.AdjustCycleStatusType.UseBeforeAdjust);
			asset = placed;
			return (context, placedObject, placed);

			(IllustrationContext illustrationContext, Asset, object) PlaceItem()
			{
				object placedItem = IDO.FirstItem(asset.PlaceAsset(sbDoc.IDDoc));

				if (placedItem is Group group)
				{
					// The adjust status is read from the library asset before the group is moved,
					// and then passed along to the move.
					var adjustStatus = asset.AdjustCycleStatusGet();
					var illo = IllustrationGroup.CreateFrom(group, null);
					var (illoContext, created) = sbPage.SBDocument.MoveIllustrationGroupToPage(illo, sbPage, adjustStatus, options);
					// Moving the group to the page can store a new asset under the same key, so
					// the asset is looked up again by key rather than reusing the one just placed.
					asset = FindAssetInLibraries(props.Key, sbDoc).asset;
					return (illoContext, asset, created.Group);
				}
				else if (placedItem is TextFrame tf)
				{
					//text frame position was set when it was moved to new location.
					return (IllustrationContext.Page, asset, tf.MoveToPage(sbPage.IDPage, sbDoc.Preferences.RTL));
				}
				else
				{
					throw InvalidAssetTypeException(placedItem);
				}
			}
		}

		public static void UpdateAvailableItemsLibraryAsset(Asset asset, SBDocument sbDoc)
		{
			asset = asset.EnsureValid();
			var key = asset.KeyGet();
			Group groupInDocument = sbDoc.FindGroupInDocument(key);
			IDTextFrame tfInDocument = sbDoc.FindTextFrameInDocument(key);

			// Do nothing if the asset is not in the available library.
			if (sbDoc.AvailableItemsLibrary()?.AssetGet(key) == null)
			{
				return;
			}
			var usedAsset = sbDoc.UsedItemsLibrary().AssetGet(key);  // could be null
			var hasNoResource = groupInDocument == null && tfInDocument == null;

			if (hasNoResource)
			{
				// Neither a group nor a text frame carries this key in the document, so a Used
				// asset for it is left over and is removed.
				if (usedAsset != null)
				{
					// The group was deleted while PA was closed.
					usedAsset.Delete();
				}
				else
				{
					// Has no resources, so update its description.
					sbDoc.UpdateAssetDescription(asset);
				}
				return;
			}

			// The item is in the document but has no Used asset, so the Available asset is
			// replaced by a fresh Used asset built from the document object.
			if (usedAsset == null)
			{
				// Update on the fly a SBAvailableItemsLibrary asset that has a counterpart in the document.
				AssetProps props = AssetProps.FromAsset(asset);
				asset.Delete();
				// At least one of the two document objects is non-null here, so when no group is
				// found the text frame is used.
				Asset replacedAsset = StoreObjectInLibrary(groupInDocument ?? tfInDocument.GetBackingTextFrame(), props, sbDoc.UsedItemsLibrary());
				sbDoc.UpdateAssetDescription(replacedAsset);
			}
			else
			{
				// The asset already exists. Just get rid of the useless one.
				asset.Delete();
			}
		}

		/// <summary>
		/// Replaces an illustration in one of the libraries.
		/// </summary>
		/// <param name="group">The InDesign group to be stored in the library</param>
		/// <param name="sbDoc">The SBDocument</param>
		/// <returns>The stored asset</returns>
		/// <remarks>If the group is not found in one of the libraries, returns null</remarks>
		public static Asset ReplaceExistingLibraryAsset(IllustrationGroup group, SBDocument sbDoc)
		{
			(LibraryType whichLibrary, Library library, Asset asset) = FindAssetInLibraries(group.FullLinkID, sbDoc);
			return whichLibrary == LibraryType.None ?
				null :
				ReplaceExistingLibraryAsset(group,
											group.FullLinkID,
											library);
		}

		// Change the asset, but maintain the name and description
		// Case 2
		// The group in the advanced library was modified/edited while PA was closed.
		// Also New Automatic Projects. The illo has been adjusted in the document.
		private static Asset ReplaceExistingLibraryAsset(IllustrationGroup group, string assetId, Library library)
		{
			// Completely replace the advanced library asset.
			Asset asset = library.AssetGet(assetId);
			if (asset == null)
			{
				throw AssetNotFoundException(assetId, library.FullName);
			}

			// The properties are read before deleting, so the replacement keeps the same key, name
			// and description.
			AssetProps props = asset.GetProperties();
			asset.Delete();
			return StoreInLibrary(group, props, library);
		}

		// Find an asset by id in either the Available or Used library
		/// <summary>
		/// Find an asset by id in either the Available or Used library.
		/// </summary>
		private static (LibraryType whichLibrary, Library library, Asset asset) FindAssetInLibraries(string key, SBDocument sbDoc)
		{
			var sbAvailable = sbDoc.AvailableItemsLibrary();
			var sbUsed = sbDoc.UsedItemsLibrary();
			// Either library may be missing. A key found in both resolves to the Available
			// library, which also makes ReplaceExistingLibraryAsset replace the Available copy.
			var available = sbAvailable?.AssetGet(key);
			var used = sbUsed?.AssetGet(key);
			if (available == null)
			{
				if (used == null)
				{
					return (LibraryType.None, null, null);
				}
				else
				{
					return (LibraryType.Used, sbUsed, used);
				}
			}
			else
			{
				return (LibraryType.Available, sbAvailable, available);
			}
		}

		/// <summary>
		/// Set the in-note-frame threading status of a TextFrame's assets, if any.
		/// </summary>
		/// <param name="tf">The TextFrame</param>
		/// <param name="status">The type of in-note-frame threading</param>
		/// <param name="parentSBPage">Document page parent</param>
		public static void SetTfAssetsInNoteFrameThreadingStatus(IDTextFrame tf, Extensions.IDExtensionsForSBAssets.InNoteFrameThreadingStatusType status, SBPage parentSBPage)
		{
			// NoAction, or a frame that is not an EF notes frame, leaves the assets untouched.
			if (tf.IsEFNotesFrame(parentSBPage.SBDocument) && status != Extensions.IDExtensionsForSBAssets.InNoteFrameThreadingStatusType.NoAction)
			{
				var frame = new EFNotesFrame(tf, parentSBPage);
				var groups = frame.FindGroupsAsAssets();
				foreach (var group in groups)
				{
					group.InNoteFrameThreadingStatusSet(status);
				}
			}
		}

		private static InvalidPADataException DuplicateAssetException(Asset asset, Asset duplicate, Library sourceLibrary, Library destinationLibrary)
		{
			// Each message is built twice, once in plain English and once localized.
			return new InvalidPADataException(
				string.Format("\"{0}\" contains \"{1}\".", sourceLibrary.Name, asset.Name + asset.Description) + "\r\n\r\n" +
				string.Format("\"{0}\" contains \"{1}\".", destinationLibrary.Name, duplicate.Name + duplicate.Description) + "\r\n\r\n" +
				"These conflict with each other. You should use Menu > Tools > Library Manager > Refresh Libraries.",
				string.Format(Localizer.Str("\"{0}\" contains \"{1}\"."), sourceLibrary.Name, asset.Name + asset.Description) + "\r\n\r\n" +
				string.Format(Localizer.Str("\"{0}\" contains \"{1}\"."), destinationLibrary.Name, duplicate.Name + duplicate.Description) + "\r\n\r\n" +
				Localizer.Str("These conflict with each other. You should use Menu > Tools > Library Manager > Refresh Libraries."));
		}

		private static InvalidPADataException DuplicateAssetException(Asset duplicate, Library destinationLibrary)
		{
			return new InvalidPADataException(
				string.Format("Library \"{0}\" already contains asset \"{1}\".", destinationLibrary.Name, duplicate.Name + duplicate.Description) + "\r\n\r\n" +
				"You should use Menu > Tools > Library Manager > Refresh Libraries.",
				string.Format(Localizer.Str("Library \"{0}\" already contains asset \"{1}\"."), destinationLibrary.Name, duplicate.Name + duplicate.Description) + "\r\n\r\n" +
				Localizer.Str("You should use Menu > Tools > Library Manager > Refresh Libraries."));
		}

		private static InvalidPADataException InvalidAssetTypeException(object realObject)
		{
			return new InvalidPADataException(
				string.Format("Cannot place asset because it is not of the correct type. Expected: Group or TextFrame. Actual type: {0}.", realObject.GetType()),
				string.Format(Localizer.Str("Cannot place asset because it is not of the correct type. Expected: Group or TextFrame. Actual type: {0}."), realObject.GetType())
			);
		}

		private static InvalidPADataException AssetNotFoundException(string fullLinkID)
		{
			return new InvalidPADataException(
				string.Format("Asset corresponding to {0} cannot be found in either the used or available items libraries.", fullLinkID),
				string.Format(Localizer.Str("Asset corresponding to {0} cannot be found in either the used or available items libraries."), fullLinkID)
			);
		}

		private static InvalidPADataException AssetNotFoundException(string fullLinkID, string libraryName)
		{
			return new InvalidPADataException(
				string.Format("Asset corresponding to {0} cannot be found in library {1}.", fullLinkID, libraryName),
				string.Format(Localizer.Str("Asset corresponding to {0} cannot be found in library {1}."), fullLinkID, libraryName)
			);
		}

		public static InvalidPADataException InvalidAssetException()
		{
			var localized =
				Localizer.Str("The library asset you are attempting to use is not valid, which usually means that the asset is not in the expected library. You could try refreshing your libraries to see if this fixes the problem.");
			return new InvalidPADataException(
				"The library asset you are attempting to use is not valid, which usually means that the asset is not in the expected library. You could try refreshing your libraries to see if this fixes the problem.",
				localized
			);
		}

		public static InvalidPADataException NoAvailableItemsLibraryException()
		{
			var localized = Localizer.Str("The Available Items Library is missing. Please refresh the libraries using the Library Manager and try again.");
			return new InvalidPADataException(
				"The Available Items Library is missing. Please refresh the libraries using the Library Manager and try again.",
				localized
			);
		}

		public static InvalidPADataException NoUsedItemsLibraryException()
		{
			var localized = Localizer.Str("The Used Items Library is missing. Please refresh the libraries using the Library Manager and try again.");
			return new InvalidPADataException(
				"The Used Items Library is missing. Please refresh the libraries using the Library Manager and try again.",
				localized
			);
		}
	}
}
