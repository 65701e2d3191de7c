/*
 * Declares how a named number script converts number strings, including by parts and for page
 * numbers.
 */
using System;

namespace PublishingAssistant.NumberScripts
{
	public interface NumberScriptInterface
	{
		string Convert(string value);
		string SafeConvert(string value);
		string ConvertByParts(string value);
		string Name { get; }
		string ConvertPageNumber(string number);
	}
}
