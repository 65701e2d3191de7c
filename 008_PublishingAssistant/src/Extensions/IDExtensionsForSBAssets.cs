/*
 * Stores and reads per-asset values as labels on InDesign library assets through InsertLabel and
 * ExtractLabel, each under a fixed key name, and finds a library asset by its Key label. Enum
 * values are written as their integer text and read back by parsing that text with "0" put in
 * front. The ManualInsertionItem lookup derives a key from the item and hands it to the string
 * lookup, which scans the library's assets.
 */
using System.IO;
using InDesign;
using JetBrains.Annotations;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Extensions
{
	/// <summary>
	/// Gets/Sets for Assets
	/// </summary>

	public static class IDExtensionsForSBAssets
	{
		private const string ASSET_REF_KEY_NAME = "Ref";
		private const string ASSET_STATUS_KEY_NAME = "AssetStatus";
		private const string ASSET_KEY_NAME = "Key";
		private const string ASSET_TYPE_KEY_NAME = "Type";
		
		const string ASSET_IDENTIFYING_TEXT_KEY_NAME = "IdentifyingText";

		public enum AssetTypes
		{
			[UsedImplicitly]
			UnKnown = 0,
			Sidebar = 1,
			Fig = 2
		}

		public enum AssetStatusTypes
		{
			NoStatus = 0,
			NoWarning = 1,
			NotUsing = 2
		}

		public static string ReferenceGet(this Asset asset) => asset.ExtractLabel(ASSET_REF_KEY_NAME);
		public static void ReferenceSet(this Asset asset, string value) => asset.InsertLabel(ASSET_REF_KEY_NAME, value);

		/// <summary>
		/// The enum is stored as its integer text, so NotUsing is written as "2".
		/// </summary>
		public static void StatusSet(this Asset asset, AssetStatusTypes value) => asset.InsertLabel(ASSET_STATUS_KEY_NAME, ((int)value).ToString());
		/// <summary>
		/// The "0" prefix means a missing label (null or empty) still gives the text "0" to parse,
		/// and "2" becomes "02".
		/// </summary>
		public static AssetStatusTypes StatusGet(this Asset asset) => (AssetStatusTypes)("0" + asset.ExtractLabel(ASSET_STATUS_KEY_NAME)).ParseInteger();

		public static void KeySet(this Asset asset, string value) => asset.InsertLabel(ASSET_KEY_NAME, value);
		public static string KeyGet(this Asset asset) => asset.ExtractLabel(ASSET_KEY_NAME);

		public static void TypeSet(this Asset asset, AssetTypes value) => asset.InsertLabel(ASSET_TYPE_KEY_NAME, ((int)value).ToString());
		public static AssetTypes TypeGet(this Asset asset) => (AssetTypes)("0" + asset.ExtractLabel(ASSET_TYPE_KEY_NAME)).ParseInteger();

		/// <summary>
		/// Figures are keyed by file name alone, since Path.GetFileName drops the directory, and
		/// sidebar notes by NoteId; any other item type throws NotSupportedException.
		/// </summary>
		public static Asset AssetGet(this Library library, ManualInsertionItem mii)
		{
			string label;
			if (mii.ItemType == ManualInsertionItem.ManualInsertionItemTypes.Figure)
			{
				label = Path.GetFileName(mii.FigureItem.ParatextFileName);
			}
			else if (mii.ItemType == ManualInsertionItem.ManualInsertionItemTypes.SidebarNote)
			{
				label = mii.NoteItem.NoteId;
			}
			else
			{
				throw new System.NotSupportedException();
			}
			return AssetGet(library, label);
		}

		/// <summary>
		/// Finds the library asset whose key matches this label
		/// </summary>
		/// <param name="library">SBAssetsLibrary</param>
		/// <param name="label">Label</param>
		/// <returns>Asset</returns>
		public static Asset AssetGet(this Library library, string label)
		{
			// Asset indexes run from 1 to Count inclusive. The string comparison is
			// case-sensitive, the lowest-indexed match wins when keys repeat, and the method
			// returns null when no asset matches.
			for (var i = 1; i <= library.Assets.Count; i++) if (KeyGet(library.Assets.IDItem(i)) == label) return library.Assets.IDItem(i);
			return null;
		}

		public static void IdentifyingTextSet(this Asset asset, string value) => asset.InsertLabel(ASSET_IDENTIFYING_TEXT_KEY_NAME, value);
		public static string IdentifyingTextGet(this Asset asset) => asset.ExtractLabel(ASSET_IDENTIFYING_TEXT_KEY_NAME);
	}
}
