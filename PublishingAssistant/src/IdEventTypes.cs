/*
 * Holds fixed strings for host event names and for the text form of the object an event concerns,
 * so handlers compare against one spelling rather than scattered literals.
 */
namespace PublishingAssistant
{
	public static class IdEventObjectTypes
	{
		/// <summary>
		/// Each value has the bracketed form "[object Name]" and differs only in the type name.
		/// </summary>
		public const string OBJECT_DOCUMENT = "[object Document]";
		public const string OBJECT_RECTANGLE = "[object Rectangle]";
		public const string OBJECT_IMAGE = "[object Image]";
		public const string OBJECT_LINK = "[object Link]";
	}

	public static class IdEventTypes
	{
		/// <summary>
		/// Names pair as before and after forms of the same action, for example BEFORE_CLOSE and
		/// AFTER_CLOSE; ON_INVOKE is the only one with neither prefix.
		/// </summary>
		public const string AFTER_ACTIVATE = "afterActivate";
		public const string AFTER_CLOSE = "afterClose";
		public const string AFTER_CONTEXT_CHANGED = "afterContextChanged";
		public const string AFTER_DELETE = "afterDelete";
		public const string AFTER_EMBED = "afterEmbed";
		public const string AFTER_INVOKE = "afterInvoke";
		public const string AFTER_LINKS_CHANGED = "afterLinksChanged";
		public const string AFTER_MOVE = "afterMove";
		public const string AFTER_NEW = "afterNew";
		public const string AFTER_PLACE = "afterPlace";
		public const string AFTER_QUIT = "afterQuit";
		public const string AFTER_SELECTION_ATTRIBUTE_CHANGED = "afterSelectionAttributeChanged";
		public const string AFTER_SELECTION_CHANGED = "afterSelectionChanged";
		public const string AFTER_UNEMBED = "afterUnembed";
		public const string AFTER_UPDATE = "afterUpdate";
		public const string BEFORE_CLOSE = "beforeClose";
		public const string BEFORE_DEACTIVATE = "beforeDeactivate";
		public const string BEFORE_DELETE = "beforeDelete";
		public const string BEFORE_DISPLAY = "beforeDisplay";
		public const string BEFORE_EMBED = "beforeEmbed";
		public const string BEFORE_INVOKE = "beforeInvoke";
		public const string BEFORE_MOVE = "beforeMove";
		public const string BEFORE_PLACE = "beforePlace";
		public const string BEFORE_QUIT = "beforeQuit";
		public const string BEFORE_UNEMBED = "beforeUnembed";
		public const string BEFORE_UPDATE = "beforeUpdate";
		public const string ON_INVOKE = "onInvoke";
	}
}
