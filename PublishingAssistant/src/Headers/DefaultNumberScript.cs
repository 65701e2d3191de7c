using PublishingAssistant.NumberScripts;


namespace PublishingAssistant.Headers
{
	/// <summary>
	/// Default low-level number processor
	/// </summary>
	public class DefaultNumberScript : NumberScriptInterface
	{
		/// <summary>
		/// The value that Settings and DBL refer to
		/// </summary>
		public const string DefaultName = "European (Western Arabic)";

		/// <summary>
		/// This does nothing but pass data back out.
		/// </summary>
		public string Convert(string value)
		{
			// Digits are returned exactly as given, because the default script uses European
			// numerals.
			return value;
		}

		/// <summary>
		/// This does nothing but pass data back out.
		/// </summary>
		public string SafeConvert(string value)
		{
			return value;
		}

		/// <summary>
		/// Convert a string of European numeral(s) by parts without knowing the underlying encoding.
		/// This supports non-numeric characters in the number string.
		/// </summary>
		public string ConvertByParts(string value)
		{
			// The shared part-wise converter calls back into this instance, so non-numeric
			// characters around the digits survive.
			return NumberScripts.NumberScripts.ConvertByParts(value, this);
		}

		/// <summary>
		/// Name of this script
		/// </summary>
		public string Name => DefaultName;

		/// <summary>
		/// Returns the page number placeholder character \x0018.
		/// </summary>
		public string ConvertPageNumber(string number)
		{
			// The input number is ignored. The \x0018 placeholder is returned for substitution
			// later.
			return "\x0018";
		}
	}
}
