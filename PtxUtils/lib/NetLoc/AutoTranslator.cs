namespace NetLoc
{
	/// <summary>
	/// Stand-in for the machine translation services that developers use to pre-fill language
	/// files. Those are outside web services, which this build does not reach (no network): a
	/// request reports that the service is unavailable, so the callers keep the translations they
	/// already have and tell the user to try again later.
	/// </summary>
	public static class AutoTranslator
	{
		public enum Engines
		{
			Google
		}

		public static Engines Engine { get; set; }

		/// <summary>The text translated from one language to the other by the chosen engine.</summary>
		public static string TranslateText(string fromLanguageId, string toLanguageId, string text)
		{
			throw new System.Net.WebException("The " + Engine + " translation service is not available (" + fromLanguageId +
				" to " + toLanguageId + ").", System.Net.WebExceptionStatus.ConnectFailure);
		}
	}
}
