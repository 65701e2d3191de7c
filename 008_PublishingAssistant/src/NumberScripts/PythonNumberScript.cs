/*
 * Wraps a Python number script file, calling its ConvertNumber function through
 * PythonUtilities.Run with in_number and reading out_number back. Results are memoized per input
 * in valueCache. ConvertPageNumber and ConvertByParts go through NumberScripts.ConvertByParts, so
 * only the digit runs reach the script.
 */
using System;
using System.Collections.Generic;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.NumberScripts
{
	public class PythonNumberScript : NumberScriptInterface
	{
		private readonly string filename;
		private readonly Dictionary<string, string> valueCache = new Dictionary<string, string>();

		public PythonNumberScript(string filename)
		{
			this.filename = filename;
			Load();
		}

		public string Convert(string value)
		{
			string cachedValue;
			if (valueCache.TryGetValue(value, out cachedValue))
				return cachedValue;

			var inArgs = new Dictionary<string, string>
			{
				{ "in_number", value }
			};
			var outArgs = new Dictionary<string, string>
			{
				{ "out_number", "" }
			};
			// If the run fails, the input is returned unchanged. That fallback is cached too, so
			// this instance does not retry the value.
			var converted = PythonUtilities.Run(filename, "ConvertNumber", inArgs, ref outArgs) ?
				outArgs["out_number"] :
				value;
			valueCache[value] = converted;
			return converted;
		}

		/// <summary>Convert already gives the number back unchanged when the script fails.</summary>
		public string SafeConvert(string value) => Convert(value);

		static void Load()
		{
		}

		/// <summary>
		/// This value is not cached: each read runs the script's GetLangID function.
		/// NumberScripts.Init uses the result as the registry key.
		/// </summary>
		public string Name
		{
			get
			{
				var inArgs = new Dictionary<string, string>();
				var outArgs = new Dictionary<string, string>
				{
					{ "out_LangID", "" }
				};
				PythonUtilities.Run(filename, "GetLangID", inArgs, ref outArgs);
				return outArgs["out_LangID"];
			}
		}

		public string ConvertByParts(string value)
		{
			return NumberScripts.ConvertByParts(value, this);
		}

		public string ConvertPageNumber(string number)
		{
			return ConvertByParts(number);
		}
	}
}
