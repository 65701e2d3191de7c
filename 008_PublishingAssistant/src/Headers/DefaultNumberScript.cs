/*
 * Number script that keeps digits as written. Convert returns its input, ConvertByParts hands
 * itself to the shared NumberScripts helper, and ConvertPageNumber ignores the number and returns
 * one U+0018 character.
 */
using System;
using PublishingAssistant.NumberScripts;

// ReSharper disable CheckNamespace
namespace PublishingAssistant.Headers
// ReSharper restore CheckNamespace
{
	public class DefaultNumberScript : NumberScriptInterface
	{
		public const string DefaultName = "European (Western Arabic)";

		public string Convert(string value)
		{
			return value;
		}

		public string ConvertByParts(string value)
		{
			return NumberScripts.NumberScripts.ConvertByParts(value, this);
		}

		public string Name { get { return DefaultName; } }

		public string ConvertPageNumber(string number)
		{
			const char USTR_PLACEHOLDER_CHAR = '\u0018';
			return USTR_PLACEHOLDER_CHAR.ToString();
		}
	}
}
