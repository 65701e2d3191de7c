using InDesign;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// The object styles of the illustration groups in study-bible note frames (the extended notes'
	/// frames and the sidebars): set up as the document's ImageGroup style is (IDUtilities.SetupObjectStyles).
	/// </summary>
	public static class ObjectStyleUtilities
	{
		/// <summary>The style of an illustration group in an extended-notes (\ef) frame.</summary>
		public static ObjectStyle ConfigureEFNoteImageGroupStyle(ObjectStyle style) => ConfigureImageGroupStyle(style);

		/// <summary>The style of an illustration group in a sidebar.</summary>
		public static ObjectStyle ConfigureSBarImageGroupStyle(ObjectStyle style) => ConfigureImageGroupStyle(style);

		/// <summary>The document's root sidebar illustration group style (IDUtilities.SBAR_IMAGE_GROUP_STYLE_NAME).</summary>
		public static ObjectStyle CreateRootSBarImageGroupStyle(Document idDoc) =>
			ConfigureSBarImageGroupStyle(IDUtilities.CreateNewObjectStyle(IDUtilities.SBAR_IMAGE_GROUP_STYLE_NAME, idDoc));

		private static ObjectStyle ConfigureImageGroupStyle(ObjectStyle style)
		{
			style.EnableFrameFittingOptions = true;
			style.FrameFittingOptions.FittingAlignment = idAnchorPoint.idTopCenterAnchor;
			IDUtilities.SetupGraphicsObjectStyleDefaults(style, IDUtilities.IDParentUntilClassEncountered<Document>(style));
			return style;
		}
	}

	/// <summary>Runs host operations without the host's warning dialogs (user interaction off, restored after).</summary>
	public static class IDWarningUtilities
	{
		public static void RunWithIDWarning(System.Action action)
		{
			var preferences = PAGlobal.IDApp.ScriptPreferences;
			var level = preferences.UserInteractionLevel;
			preferences.UserInteractionLevel = idUserInteractionLevels.idNeverInteract;
			try
			{
				action();
			}
			finally
			{
				preferences.UserInteractionLevel = level;
			}
		}
	}
}
