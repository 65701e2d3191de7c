namespace PublishingAssistant
{
	/// <summary>Constants for Indesign's event objects types</summary>
	public static class IdEventObjectTypes
	{
		/// <summary>Event object type: document</summary>
		public const string OBJECT_DOCUMENT = "[object Document]";

		/// <summary>Event object type: rectangle</summary>
		public const string OBJECT_RECTANGLE = "[object Rectangle]";

		/// <summary>Event object type: image</summary>
		public const string OBJECT_IMAGE = "[object Image]";

		/// <summary>Event object type: link</summary>
		public const string OBJECT_LINK = "[object Link]";
	}

	/// <summary>Constants for Indesign's event names</summary>
	public static class IdEventTypes
	{
		/// <summary>Event: App became active</summary>
		public const string AFTER_ACTIVATE  = "afterActivate";

		/// <summary>Event: Document has closed</summary>
		public const string AFTER_CLOSE  = "afterClose";

		/// <summary>Event: Context changed</summary>
		public const string AFTER_CONTEXT_CHANGED  = "afterContextChanged";

		/// <summary>Event: Object deleted</summary>
		public const string AFTER_DELETE  = "afterDelete";

		/// <summary>Event: Link was embedded</summary>
		public const string AFTER_EMBED  = "afterEmbed";

		/// <summary>Event: Object: AfterInvoke</summary>
		public const string AFTER_INVOKE  = "afterInvoke";

		/// <summary>Event: Document Links were updated</summary>
		public const string AFTER_LINKS_CHANGED  = "afterLinksChanged";

		/// <summary>Event: Object moved</summary>
		public const string AFTER_MOVE  = "afterMove";

		/// <summary>Event: Document created</summary>
		public const string AFTER_NEW  = "afterNew";

		/// <summary>Event: Object assigned content, or link was updated</summary>
		public const string AFTER_PLACE  = "afterPlace";

		/// <summary>Event: App finished quitting</summary>
		public const string AFTER_QUIT  = "afterQuit";

		/// <summary>Event: Attribute has changed in a document</summary>
		public const string AFTER_SELECTION_ATTRIBUTE_CHANGED  = "afterSelectionAttributeChanged";

		/// <summary>Event: Text selection has changed</summary>
		public const string AFTER_SELECTION_CHANGED  = "afterSelectionChanged";

		/// <summary>Event: Link was unembedded</summary>
		public const string AFTER_UNEMBED  = "afterUnembed";

		/// <summary>Event: Link was updated</summary>
		public const string AFTER_UPDATE  = "afterUpdate";

		/// <summary>Event: Document is closing</summary>
		public const string BEFORE_CLOSE  = "beforeClose";

		/// <summary>Event: Canceling activation</summary>
		public const string BEFORE_DEACTIVATE  = "beforeDeactivate";

		/// <summary>Event: Object deleting</summary>
		public const string BEFORE_DELETE  = "beforeDelete";

		/// <summary>Event: Object is to be displayed</summary>
		public const string BEFORE_DISPLAY  = "beforeDisplay";

		/// <summary>Event: Link is to be embedded</summary>
		public const string BEFORE_EMBED  = "beforeEmbed";

		/// <summary>Event: Object: BeforeInvoke</summary>
		public const string BEFORE_INVOKE  = "beforeInvoke";

		/// <summary>Event: Object moving</summary>
		public const string BEFORE_MOVE  = "beforeMove";

		/// <summary>Event: Content to be assigned</summary>
		public const string BEFORE_PLACE  = "beforePlace";

		/// <summary>Event: App quitting</summary>
		public const string BEFORE_QUIT  = "beforeQuit";

		/// <summary>Event: Link is to be unembedded</summary>
		public const string BEFORE_UNEMBED  = "beforeUnembed";

		/// <summary>Event: Link is to be updated</summary>
		public const string BEFORE_UPDATE  = "beforeUpdate";

		/// <summary>Event: Invoke</summary>
		public const string ON_INVOKE  = "onInvoke";
	}
}
