/*
 * A number script converts strings; Convert, SafeConvert, ConvertByParts and ConvertPageNumber
 * each take a string and return one.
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
