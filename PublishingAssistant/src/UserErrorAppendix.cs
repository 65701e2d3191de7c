namespace PublishingAssistant
{
	/// <summary>
	/// Suffixes the program appends to the localization keys of its user error messages
	/// (Localizer.Str(text, key + suffix)); the Paratext 8 user interface adds none.
	/// </summary>
	public static class UserErrorAppendix
	{
		public const string UIParatext8 = "";
	}
}
