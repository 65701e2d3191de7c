/*
 * Stores typed metadata on InDesign library assets as keyed label strings, and reads and writes
 * lists as nested XML elements. Enum fields are saved as their integer text and read back through
 * ParseUtilities.ParseInteger with a "0" prefix. SetProperties writes every field from an
 * AssetProps in one pass. ResetNotUsingStatus moves a NotUsing asset from the used-items library
 * to the available-items library. Each XML read helper goes through one ReadElementContentAsList
 * loop that runs a callback once per item element, and the writers produce the same list-then-item
 * nesting.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using PublishingAssistant.Utilities;
using PublishingAssistant.StudyBible;
using PublishingAssistant.PALibraries;

namespace PublishingAssistant.Extensions
{
	#region IDExtensionsForSBAssets static class
	// Additional methods that let InDesign Asset objects carry additional data payloads
	// (stored as labels on the asset).
	public static class IDExtensionsForSBAssets
	{
		#region Constants

		// Label keys used for Asset data payload management
		private const string ASSET_REF_KEY_NAME = "Ref"; // payload Name/Key
		private const string ASSET_STATUS_KEY_NAME = "AssetStatus"; // payload Name/Key
		private const string ASSET_KEY_NAME = "Key"; // payload Name/Key
		private const string ASSET_TYPE_KEY_NAME = "Type"; // payload Name/Key
		/// <summary>
		/// These strings are the label names stored on existing assets, so renaming one means
		/// labels already saved under the old name are no longer found.
		/// </summary>
		private const string ASSET_IDENTIFYING_TEXT_KEY_NAME = "IdentifyingText";
		private const string ASSET_ADJUST_CYCLE_STATUS_KEY_NAME = "AdjustCycleStatus";
		private const string IN_NOTE_FRAME_THREADING_STATUS_KEY_NAME = "InThreadingStatus"; // payload Name/Key

		#endregion

		public static AdjustCycleStatusType AdjustCycleStatusGet(this InDesign.Asset asset)
		{
			// The "0" prefix keeps the parsed text non-empty, so an empty label becomes "0"
			// (None), and a stored "4" becomes "04", which is InAdjust.
			return (AdjustCycleStatusType)ParseUtilities.ParseInteger("0" + asset.ExtractLabel(ASSET_ADJUST_CYCLE_STATUS_KEY_NAME));
		}

		public static void AdjustCycleStatusSet(this InDesign.Asset asset, AdjustCycleStatusType status)
		{
			// Only the integer is stored, so changing an enum member's number changes what labels
			// already on assets mean.
			var statusString = ((int)status).ToString();
			asset.InsertLabel(ASSET_ADJUST_CYCLE_STATUS_KEY_NAME, statusString);
		}

		public static InNoteFrameThreadingStatusType InNoteFrameThreadingStatusGet(this InDesign.Asset asset)
		{
			return (InNoteFrameThreadingStatusType)ParseUtilities.ParseInteger("0" + asset.ExtractLabel(IN_NOTE_FRAME_THREADING_STATUS_KEY_NAME));
		}

		public static void InNoteFrameThreadingStatusSet(this InDesign.Asset asset, InNoteFrameThreadingStatusType status)
		{
			var StatusString = ((int)status).ToString();
			asset.InsertLabel(IN_NOTE_FRAME_THREADING_STATUS_KEY_NAME, StatusString);
		}

		public static void ResetInNoteFrameThreadingStatus(this InDesign.Asset asset)
		{
			InNoteFrameThreadingStatusSet(asset, InNoteFrameThreadingStatusType.NoStatus);
		}
		public static void ResetAdjustCycleStatus(this InDesign.Asset asset)
		{
			AdjustCycleStatusSet(asset, AdjustCycleStatusType.None);
		}

		public static string ReferenceGet(this InDesign.Asset asset)
		{
			return asset.ExtractLabel(ASSET_REF_KEY_NAME);
		}

		public static void ReferenceSet(this InDesign.Asset asset, string value)
		{
			asset.InsertLabel(ASSET_REF_KEY_NAME, value);
		}

		public static void StatusSet(this InDesign.Asset asset, AssetStatusTypes value)
		{
			asset.InsertLabel(ASSET_STATUS_KEY_NAME, ((int)value).ToString());
		}

		public static AssetStatusTypes StatusGet(this InDesign.Asset asset)
		{
			return (AssetStatusTypes)ParseUtilities.ParseInteger("0" + asset.ExtractLabel(ASSET_STATUS_KEY_NAME));
		}

		public static void KeySet(this InDesign.Asset asset, string value)
		{
			asset.InsertLabel(ASSET_KEY_NAME, value);
		}

		public static String KeyGet(this InDesign.Asset asset)
		{
			return asset.ExtractLabel(ASSET_KEY_NAME);
		}

		public static void TypeSet(this InDesign.Asset asset, AssetTypes value)
		{
			asset.InsertLabel(ASSET_TYPE_KEY_NAME, ((int)value).ToString());
		}

		public static AssetTypes TypeGet(this InDesign.Asset asset)
		{
			return (AssetTypes)ParseUtilities.ParseInteger("0" + asset.ExtractLabel(ASSET_TYPE_KEY_NAME));
		}

		public static void IdentifyingTextSet(this InDesign.Asset asset, String value)
		{
			asset.InsertLabel(ASSET_IDENTIFYING_TEXT_KEY_NAME, value);
		}

		public static String IdentifyingTextGet(this InDesign.Asset asset)
		{
			return asset.ExtractLabel(ASSET_IDENTIFYING_TEXT_KEY_NAME);
		}

		public static InDesign.Asset ResetStatusAndDescription(this InDesign.Asset asset, SBDocument sbDoc)
		{
			// Same as SetStatusAndDescription with NoStatus, the zero member that StatusGet also
			// yields for an empty label.
			return SetStatusAndDescription(asset, AssetStatusTypes.NoStatus, sbDoc);
		}

		public static InDesign.Asset SetStatusAndDescription(this InDesign.Asset asset, AssetStatusTypes statusType, SBDocument sbDoc)
		{
			// The status is written before UpdateAssetDescription is called on the same asset. The
			// asset is returned so calls can be chained.
			asset.StatusSet(statusType);
			sbDoc.UpdateAssetDescription(asset);
			return asset;
		}

		public static InDesign.Asset ResetNotUsingStatus(this InDesign.Asset asset, SBDocument sbDoc)
		{
			// A stale asset fails here with the library's invalid-asset exception before any label
			// is read.
			asset.EnsureValid();

			// The library checks below run only for NotUsing assets, so other assets return
			// unchanged even when the libraries are absent.
			if (asset.StatusGet() != AssetStatusTypes.NotUsing)
				return asset;

			var usedItemsLibrary = sbDoc.UsedItemsLibrary(false);
			var availableItemsLibrary = sbDoc.AvailableItemsLibrary(false);

			if (usedItemsLibrary == null)
				throw LibraryUtilities.NoUsedItemsLibraryException();

			if (availableItemsLibrary == null)
				throw LibraryUtilities.NoAvailableItemsLibraryException();

			// A NotUsing asset that is not in the used-items library is returned as is, with its
			// status still NotUsing.
			if (!usedItemsLibrary.ContainsAsset(asset))
				return asset;

			// From here on the result is the asset returned by MoveAssetByPlacing, not the
			// argument. Callers must continue with the returned value.
			var newAsset = LibraryUtilities.MoveAssetByPlacing(asset, usedItemsLibrary, availableItemsLibrary);
			newAsset.StatusSet(AssetStatusTypes.NoStatus);
			sbDoc.UpdateAssetDescription(newAsset);

			return newAsset;
		}

		public static InDesign.Asset SetProperties(this InDesign.Asset asset, AssetProps properties)
		{
			asset.Name = properties.Name;
			asset.Description = properties.Description;
			asset.Label = properties.Label;

			asset.ReferenceSet(properties.Reference);

			// The status is written, read back and normalised. Passing NoWarning (1) stores "1",
			// reads 1, then rewrites "0", so SetProperties never leaves NoWarning on an asset.
			asset.StatusSet(properties.Status);
			if (asset.StatusGet() == AssetStatusTypes.NoWarning)
				asset.StatusSet(AssetStatusTypes.NoStatus);

			asset.KeySet(properties.Key);
			asset.TypeSet(properties.Type);
			asset.IdentifyingTextSet(properties.IdentifyingText);
			asset.AdjustCycleStatusSet(properties.AdjustCycleStatus);
			asset.InNoteFrameThreadingStatusSet(properties.InNoteFrameThreadingStatus);
			return asset;
		}

		public static AssetProps GetProperties(this InDesign.Asset asset)
		{
			return AssetProps.FromAsset(asset);
		}

		[System.Diagnostics.DebuggerNonUserCode]
		public static InDesign.Asset EnsureValid(this InDesign.Asset asset)
		{
			try
			{
				// The returned properties are discarded. The call only touches the asset so that a
				// COM failure shows up here.
				asset.GetProperties();
			}
			catch(System.Runtime.InteropServices.COMException exception)
			{
				const int InvalidAssetError = 30476;
				// Only the InvalidAssetError code is translated into the library exception. Every
				// other COMException is rethrown with its original stack.
				if(exception.ErrorCode == InvalidAssetError)
					throw LibraryUtilities.InvalidAssetException();

				throw;
			}

			return asset;
		}

		/// <summary>
		/// The values are persisted as integers, so the explicit numbers must stay fixed.
		/// </summary>
		public enum AdjustCycleStatusType
		{
			None,
			InsertWithoutAsking,
			DoNotInsert = 3,
			InAdjust = 4, // placed from the library inside an adjust cycle
			UseBeforeAdjust = 5, // placed from the library outside one
		}

		public enum InNoteFrameThreadingStatusType
		{
			NoStatus,
			InsertWithoutAsking,
			NoAction,
		}

		public enum AssetStatusTypes // Stored in the asset's labels
		{
			NoStatus = 0,
			NoWarning = 1,
			NotUsing = 2,
			OnPageAlready = 3,
			ReplacedByOtherAsset = 4,
			InsertionNeeded = 5,
		}

		public enum AssetTypes // Stored in the asset's labels
		{
			UnKnown = 0,
			Sidebar = 1,
			Fig = 2,
		}
	}
	#endregion

	#region XmlSerializableExtensions
	public static class XmlSerializableExtensions
	{
		public static List<T> ReadElementContentAsList<T>(this XmlReader reader,
			string listTag, string itemTag)
			where T : IXmlSerializable
		{
			var result = new List<T>();

			// T must have a public constructor that takes one XmlReader. It is found by reflection
			// and called with the reader positioned on each item's start tag, so it has to consume
			// the whole item element itself.
			var ctor = typeof(T).GetConstructor(new Type[] { typeof(XmlReader) });
			reader.ReadElementContentAsList(listTag, itemTag, () =>
			{
				T value = (T)ctor.Invoke(new object[] { reader });
				result.Add(value);
			});

			return result;
		}

		public static void ReadElementContentAsList(this XmlReader reader,
			string listTag, string itemTag, Action processAction)
		{
			// A self-closing list such as <list/> has no end tag, so it is consumed by
			// ReadStartElement alone. Calling ReadEndElement here would fail.
			if (reader.IsEmptyElement)
			{
				reader.ReadStartElement(listTag);
				return;
			}
			reader.ReadStartElement(listTag);
			// The loop continues only while the current node is an element named itemTag.
			// processAction must move the reader past one whole item, or this loop never ends.
			while (reader.NodeType == XmlNodeType.Element && reader.Name == itemTag)
				processAction();
			// If anything other than another item sits before the list's end tag, the loop stops
			// there and ReadEndElement throws.
			reader.ReadEndElement();
		}

		public static List<string> ReadElementContentAsStringList(this XmlReader reader,
			string listTag, string itemTag)
		{
			var result = new List<string>();

			reader.ReadElementContentAsList(listTag, itemTag, () =>
			{
				// Reads the item's text and moves past its end tag, which advances the loop.
				result.Add(reader.ReadElementContentAsString(itemTag, ""));
			});
			return result;
		}

		public static List<Tuple<string, string>> ReadElementContentAsStringStringTupleList(this XmlReader reader,
			string listTag, string itemTag, string item1Tag, string item2Tag)
		{
			var result = new List<Tuple<string, string>>();

			reader.ReadElementContentAsList(listTag, itemTag, () =>
			{
				// Each item must contain item1Tag and then item2Tag, in that order, with nothing
				// after them.
				reader.ReadStartElement(itemTag);
				var item1 = reader.ReadElementContentAsString(item1Tag, "");
				var item2 = reader.ReadElementContentAsString(item2Tag, "");
				reader.ReadEndElement();
				result.Add(new Tuple<string, string>(item1, item2));
			});
			return result;
		}

		public static List<List<Tuple<string, string>>> ReadElementContentAsStringStringTupleListList(this XmlReader reader,
			string outerListTag, string innerListTag, string itemTag, string item1Tag, string item2Tag)
		{
			var result = new List<List<Tuple<string, string>>>();

			reader.ReadElementContentAsList(outerListTag, innerListTag, () =>
			{
				// Each inner list element acts as the outer list's item and is also the list tag
				// for the tuple reader.
				result.Add(reader.ReadElementContentAsStringStringTupleList(innerListTag, itemTag, item1Tag, item2Tag));
			});

			return result;
		}

		public static void WriteElementList<T>(this XmlWriter writer,
			string listTag, string itemTag, IEnumerable<T> items)
			where T : IXmlSerializable
		{
			writer.WriteElementList(listTag, itemTag, items, item =>
			{
				// The helper writes the item wrapper around WriteXml, so WriteXml writes only the
				// content. On reading, however, T's XmlReader constructor receives the wrapper and
				// must consume it.
				item.WriteXml(writer);
			});
		}

		private static void WriteElementList<T>(this XmlWriter writer,
			string listTag, string itemTag, IEnumerable<T> items, Action<T> process)
		{
			// The list element is written even for an empty sequence. XmlWriter then emits <list
			// />, which the reader's IsEmptyElement branch handles.
			writer.WriteStartElement(listTag);
			foreach (var item in items)
			{
				writer.WriteStartElement(itemTag);
				process(item);
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
		}

		public static void WriteElementStringList(this XmlWriter writer, string listTag, string itemTag,
			IEnumerable<string> list)
		{
			writer.WriteStartElement(listTag);
			foreach (var item in list)
				writer.WriteElementString(itemTag, item);

			writer.WriteEndElement();
		}

		public static void WriteElementStringStringTupleList(this XmlWriter writer, string listTag, string itemTag,
			string item1Tag, string item2Tag, IEnumerable<Tuple<string, string>> list)
		{
			writer.WriteElementList(listTag, itemTag, list, item =>
			{
				// The empty namespace keeps the child elements unqualified, matching
				// ReadElementContentAsString(item1Tag, "") on reading.
				writer.WriteElementString(item1Tag, "", item.Item1);
				writer.WriteElementString(item2Tag, "", item.Item2);
			});
		}

		public static void WriteElementStringStringTupleListList(this XmlWriter writer,
			string outerListTag, string innerListTag, string itemTag, string item1Tag, string item2Tag,
			IEnumerable<List<Tuple<string, string>>> list)
		{
			writer.WriteStartElement(outerListTag);
			foreach (var item in list)
			{
				// There is no extra wrapper per inner list. With outer "Groups", inner "Group" and
				// item "Pair", the output is <Groups><Group><Pair>…</Pair></Group></Groups>, the
				// same shape ReadElementContentAsStringStringTupleListList expects.
				writer.WriteElementStringStringTupleList(innerListTag, itemTag, item1Tag, item2Tag, item);

			}
			writer.WriteEndElement();
		}
	}
	#endregion
}
