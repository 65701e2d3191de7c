/*
 * Holds ten values that describe a Storyboard asset in an immutable struct. Values come from the
 * full constructor, from Empty as a blank starting point, or from FromAsset, which reads them off
 * a live InDesign Asset. The With methods derive new values by copying every field and replacing
 * one, so they can be chained.
 */
using InDesign;
using PublishingAssistant.Extensions; 

namespace PublishingAssistant.PALibraries 
{
	/// <summary>
	/// These are the data packed in a Storyboard asset. The asset, specifically the label, is used
	/// to find the illustration in the Illustration Folder. The FolderInfo class contains more metadata
	/// bout each of those pictures.
	/// </summary>
	/// <remarks>
	/// Primarily used for testing a class IllustrationsAssignmentList and IllustrationAssignmentList
	/// </remarks>
	public readonly struct AssetProps
	{
		/// <summary>
		/// All ten values are positional, and six of them are strings. Swapping two string
		/// arguments here, in Empty, in a With method or in FromAsset still compiles but puts data
		/// in the wrong property.
		/// </summary>
		public AssetProps(
			string name,
			string description,
			string label,
			string reference,
			IDExtensionsForSBAssets.AssetStatusTypes status,
			string key,
			IDExtensionsForSBAssets.AssetTypes type,
			string identifyingText,
			IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus,
			IDExtensionsForSBAssets.InNoteFrameThreadingStatusType inNoteFrameThreadingStatus)
		{
			Name = name;
			Description = description;
			Label = label;
			Reference = reference;
			Status = status;
			Key = key;
			Type = type;
			IdentifyingText = identifyingText;
			AdjustCycleStatus = adjustCycleStatus;
			InNoteFrameThreadingStatus = inNoteFrameThreadingStatus;
		}
		public string Name { get; }
		public string Description { get; }
		public string Label { get; }
		public string Reference { get; }
		public IDExtensionsForSBAssets.AssetStatusTypes Status { get; }
		public string Key { get; }
		public IDExtensionsForSBAssets.AssetTypes  Type { get; }
		public string IdentifyingText { get; }
		public IDExtensionsForSBAssets.AdjustCycleStatusType AdjustCycleStatus { get; }
		public IDExtensionsForSBAssets.InNoteFrameThreadingStatusType InNoteFrameThreadingStatus { get; }

		/// <summary>
		/// Every string is empty and each enum takes its no-status, unknown or none member. For
		/// example, Empty().WithLabel("a").WithKey("k") gives a value whose other eight fields keep
		/// these defaults.
		/// </summary>
		public static AssetProps Empty()
		{
			return new AssetProps(
				"",
				"",
				"",
				"",
				IDExtensionsForSBAssets.AssetStatusTypes.NoStatus,
				"",
				IDExtensionsForSBAssets.AssetTypes.UnKnown,
				"",
				IDExtensionsForSBAssets.AdjustCycleStatusType.None,
				IDExtensionsForSBAssets.InNoteFrameThreadingStatusType.NoStatus);
		}

		/// <summary>
		/// The struct is readonly, so this and the following With methods never change the
		/// receiver. Each builds a new value through the constructor, copying the other nine
		/// properties, and the caller must keep the returned value or the change is lost.
		/// </summary>
		public AssetProps WithName(string name)
		{
			return new AssetProps(name, Description, Label, Reference, Status, Key, Type, IdentifyingText,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		public AssetProps WithDescription(string description)
		{
			return new AssetProps(Name, description, Label, Reference, Status, Key, Type, IdentifyingText,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		public AssetProps WithLabel(string label)
		{
			return new AssetProps(Name, Description, label, Reference, Status, Key, Type, IdentifyingText,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		public AssetProps WithReference(string reference)
		{
			return new AssetProps(Name, Description, Label, reference, Status, Key, Type, IdentifyingText,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		public AssetProps WithStatus(IDExtensionsForSBAssets.AssetStatusTypes status)
		{
			return new AssetProps(Name, Description, Label, Reference, status, Key, Type, IdentifyingText,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		public AssetProps WithKey(string key)
		{
			return new AssetProps(Name, Description, Label, Reference, Status, key, Type, IdentifyingText,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		public AssetProps WithType(IDExtensionsForSBAssets.AssetTypes type)
		{
			return new AssetProps(Name, Description, Label, Reference, Status, Key, type, IdentifyingText,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		public AssetProps WithIdentifyingText(string text)
		{
			return new AssetProps(Name, Description, Label, Reference, Status, Key, Type, text,
				AdjustCycleStatus, InNoteFrameThreadingStatus);
		}

		/// <summary>
		/// The parameter is named type, but it holds the adjust cycle status and replaces only that
		/// field.
		/// </summary>
		public AssetProps WithAdjustCycleStatus(IDExtensionsForSBAssets.AdjustCycleStatusType type)
		{
			return new AssetProps(Name, Description, Label, Reference, Status, Key, Type, IdentifyingText,
				type, InNoteFrameThreadingStatus);
		}

		/// <summary>
		/// Name, Description and Label are read as plain properties, while the other seven come
		/// from the Get calls. The result holds the values read at the time of this call, so later
		/// changes to the asset are not reflected in it.
		/// </summary>
		public static AssetProps FromAsset(Asset asset)
		{
			return new AssetProps(
					asset.Name,
					asset.Description,
					asset.Label,
					asset.ReferenceGet(),
					asset.StatusGet(),
					asset.KeyGet(),
					asset.TypeGet(),
					asset.IdentifyingTextGet(),
					asset.AdjustCycleStatusGet(),
					asset.InNoteFrameThreadingStatusGet());
		}

	}
}
