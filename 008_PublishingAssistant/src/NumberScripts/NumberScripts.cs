/*
 * Maps number-script names to converters that rewrite the digits in text, and builds that map
 * lazily from the NumberScripts folder under the application path. Every public entry runs Init
 * first. Init fills a static name-to-file table and an empty test table. LanguageFactory then
 * resolves a name through the test scripts, a per-name cache and finally the file table.
 * ConvertByParts and UnconvertByParts apply a resolved script to the digit runs of a string.
 */
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.NumberScripts
{
	public class NumberScripts
	{
		/// <summary>
		/// Filled only by LanguageFactory, so it creates each named converter at most once.
		/// </summary>
		static private readonly Dictionary<string, NumberScriptInterface> scriptCache = new Dictionary<string, NumberScriptInterface>();
		static private Dictionary<string, string> fileNames;
		static Dictionary<string, NumberScriptInterface> testScripts;

		/// <summary>
		/// Chooses the converter by extension, ignoring case. A null or empty name gives the
		/// built-in default, which is what the "European (Western Arabic)" entry resolves to, since
		/// its file is null. Any other extension gives null.
		/// </summary>
		public static NumberScriptInterface FileNameFactory(string fileName)
		{
			if (string.IsNullOrEmpty(fileName))
				return new Headers.DefaultNumberScript();
			if (fileName.ToLowerInvariant().EndsWith(".xml", System.StringComparison.Ordinal))
				return new XMLNumberScript(fileName);
			if (fileName.ToLowerInvariant().EndsWith(".py", System.StringComparison.Ordinal))
				return new PythonNumberScript(fileName);
			Trace.TraceInformation("##" + "# Unexpected number script file type: " + fileName);
			return null;
		}
		public static NumberScriptInterface LanguageFactory(string language)
		{
			Init();
			// Test registrations take precedence over both the cache and the file-based scripts of
			// the same name.
			if (testScripts.ContainsKey(language))
				return testScripts[language];

			NumberScriptInterface script;
			if (scriptCache.TryGetValue(language, out script))
				return script;

			if (fileNames.ContainsKey(language))
			{
				script = FileNameFactory(fileNames[language]);
				scriptCache[language] = script;
				return script;
			}
			var englishMsg = $"This job references an unknown number script: \"{language}\". "
				+ "You could try creating your document again.";
			var localizedMsg = string.Format(NetLoc.Localizer.Str(
				"This job references an unknown number script: \"{0}\". You could try creating your document again."),
				language);
			throw new InvalidPADataException(englishMsg, localizedMsg);

		}

		public static bool Exists(string language)
		{
			Init();
			return testScripts.ContainsKey(language) || fileNames.ContainsKey(language);
		}

		protected static void RegisterTestScript(string name, NumberScriptInterface script)
		{
			Init();
			// The first registration under a name wins; later ones are ignored.
			if (!testScripts.ContainsKey(name))
				testScripts.Add(name, script);
		}

		static void Init()
		{
			if (fileNames != null)
				return;
			testScripts = new Dictionary<string, NumberScriptInterface>();
			fileNames = new Dictionary<string, string>();
			// This entry has no file, so FileSpec returns an empty string for it and
			// FileNameFactory returns the default converter.
			fileNames.Add("European (Western Arabic)", null);
			var numberScriptFolder = Path.Combine(PathUtilities.AppPath, "NumberScripts");
			var files = Directory.GetFiles(numberScriptFolder, "*.*");
			foreach (var file in files)
			{
				var script = FileNameFactory(file);
				// A file is listed only if its type is recognised and it turns "176" into
				// non-empty text. Its key is the name the script reports, and Add throws if two
				// files report the same name.
				if (script != null && script.Convert("176").Length > 0)
					fileNames.Add(script.Name, file);
			}
		}

		public static void PopulateNumberScriptCombo(ComboBox numberScriptCombo)
		{
			Init();
			numberScriptCombo.Items.Clear();
			foreach (var entry in fileNames)
				numberScriptCombo.Items.Add(entry.Key);
		}

		public static string ConvertByParts(string value, string scriptName)
		{
			return ConvertByParts(value, LanguageFactory(scriptName));
		}

		public static string ConvertByParts(string value, NumberScriptInterface script)
		{
			var converted = "";
			var isNumber = false;
			// Split with a capturing group keeps the digit runs, so the pieces alternate between
			// text and digits. For example, "p12-3" becomes p, 12, -, 3 and an empty tail, and a
			// leading digit yields an empty first piece, so the odd positions stay numeric.
			foreach (var part in Regex.Split(value, "([0-9]+)"))
			{
				if (isNumber)
					converted += script.Convert(part);
				else
					converted += part;
				isNumber = !isNumber;
			}
			return converted;
		}

		public static string UnconvertByParts(string value, string scriptName)
		{
			if (scriptName == "European (Western Arabic)")
				return value;
			var script = LanguageFactory(scriptName);
			// Only the values 176 down to 1 are reversed. Going largest first replaces a longer
			// converted form before any shorter one it may contain.
			for(var i = 176; i >= 1; i-- )
			{
				var number = i.ToString();
				value = value.Replace(script.Convert(number), number);
			}
			return value;
		}

		/// <summary>
		/// Return the file spec for code. 
		/// If the script does not require an xml file, return an empty string.
		/// </summary>
		public static string FileSpec(string language)
		{
			Init();
			if (fileNames.ContainsKey(language) && fileNames[language] != null)
				return fileNames[language];
			return "";
		}
	}
}
