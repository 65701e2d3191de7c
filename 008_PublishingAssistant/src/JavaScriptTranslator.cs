using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using PublishingAssistant.Utilities;
using InDesign;

namespace PublishingAssistant
{
	/// <summary>
	/// Translates programmatic C# InDesign interactions into vanilla JavaScript. The resulting JavaScript is
	/// hardcoded for the project you are running the taggedtext layout on.
	/// </summary>
	public static class JavaScriptTranslator
	{
		private const string OUTPUT_FILE_LOCATION = @"M:\temp\";
		private const string DEFAULT_FILE_NAME = "pa{0}.js";
		private const bool SUPER_VERBOSE_JAVASCRIPT = false;
		// Trailing escape character is intentional
		private const string TEMP_STORAGE_LOCATION = @"C:\\temp\\";
		private const string OUTPUT_PATH_VARIABLE_NAME = "outputDirectory";

		private static readonly string[] CALLS_TO_IGNORE = new[]
		{
			"get_EventListeners",
			"get_Count",
			"set_Version",
			"SetProperty",
			"GetProperty",
			"CreateContainerItem",
			"get_MetadataPreferences",
			"GetTypeInfo",
			"GetDocumentation",
			"Activate"
		};

		private static readonly string[] CALLS_TO_ALWAYS_IGNORE = new[]
		{
			"PublishTerminology"
		};

		// The javascript function equivalents to the InDesign object member names
		private static readonly string[] FUNCTION_NAMES = new[]
		{
			"Add",
			"Close",
			"Save",
			"Open",
			"CreateContainerItem",
			"SetProperty",
			"Place",
			"Remove",
			"Quit",
			"ApplyCharacterStyle",
			"SendToBack",
			"ApplyObjectStyle",
			"ApplyStyle",
			"Count",
			"FlipItem",
			"ClearOverrides",
			"BringToFront",
			"Fit",
			"FindGrep",
			"NextItem",
			"PreviousItem",
			"GetProperty",
			"FirstItem",
			"LastItem",
			"FindText",
			"Select",
			"ExportFile",
			"ApplyConditions",
			"Override"
		};

		// The javascript property equivalents to the InDesign object member names
		private static readonly string[] PROPERTY_NAMES = new string[0];

		// Some members can be treated as properties or functions. Documentation found here:
		// https://www.adobe.com/content/dam/acom/en/devnet/indesign/sdk/cs6/scripting/InDesign_ScriptingUsingJavaScript.pdf
		private static readonly string[] SOMETIMES_NOT_A_FUNCTION = new[]
		{
			"FirstItem",
			"LastItem",
			"Count"
		};

		// To return the type of the argument
		private static readonly string[] FIRST_ITEM_PROPERTY_TYPES = new[]
		{
			"Objects"
		};

		// The file timestamp is stored once to ensure that logging throughout the entire test run
		// happens in a single place.
		private static readonly string fileTimestamp = string.Format("{0:d4}-{1:d2}-{2:d2}-{3:d2}{4:d2}{5:d2}",
			DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute,
			DateTime.Now.Second);

		/*
		 * The test data variables
		 */

		private static object currentInstance;
		private static object[] currentArgs;
		private static string currentMethodName;

		private static bool versionDeclared = false;
		private static bool featureSetDeclared = false;

		/// <summary>
		/// The static constructor runs before any other member is used, so this line is always the
		/// first in the file. Later path arguments are written relative to the variable it
		/// declares.
		/// </summary>
		static JavaScriptTranslator()
		{
			List<string> linesToOutput = new List<string>();

			linesToOutput.Add(string.Format("var {0} = \"{1}\" // Change this to a temp directory of your choosing.", OUTPUT_PATH_VARIABLE_NAME, TEMP_STORAGE_LOCATION));

			File.AppendAllLines(OutputFileName, linesToOutput);
		}

		/// <summary>
		/// The type-safe dictionary of the instances and the associated variable names
		/// </summary>
		private static readonly Dictionary<object, string> variableNames = new Dictionary<object, string>();

		// Starts at 1 to guarantee no possible overlap of default variable name "empty". Can't start at 0 due
		// to some variable numbering implementations.
		private static int variableNameCounter = 1;

		/// <summary>
		/// Gets the next variable number via variableNameConter++.
		/// </summary>
		/// <value>The next variable number.</value>
		private static int CurrentVariableNumber
		{
			get
			{
				// This is a post-increment, so the first number handed out is 1 and every read
				// advances the counter.
				return variableNameCounter++;
			}
		}

		/// <summary>
		/// The name of the output file. Dynamic based on the file timestamp.
		/// </summary>
		/// <value>The name of the output file.</value>
		private static string OutputFileName
		{
			get
			{
				// The timestamp is fixed when the class initialises, so all appends in one process
				// go to the same file.
				return OUTPUT_FILE_LOCATION + string.Format(DEFAULT_FILE_NAME, fileTimestamp);
			}
		}

		public static void InterceptCall(object instance, object[] args, string methodName)
		{
			// The first instance ever intercepted is registered as app. Every later variable
			// lookup relies on this.
			if (variableNames.Count == 0)
			{
				// We know that the first object will be the application.
				variableNames[instance] = "app";
			}

			currentInstance = instance;
			currentArgs = args;
			// The call is kept until InterceptResponse, so calls must be intercepted and answered
			// one at a time, in pairs.
			currentMethodName = methodName;
		}

		public static void InterceptResponse(object res)
		{
			// Vars that need to go into the file
			List<string> linesToOutput = new List<string>();

			// Renaming happens before any other check, so Delete and Export are then matched
			// against FUNCTION_NAMES as Remove and ExportFile.
			if (currentMethodName == "Delete")
			{
				currentMethodName = "Remove";
			}
			else if (currentMethodName == "Export")
			{
				currentMethodName = "ExportFile";
			}

			if (currentMethodName == "get_Version")
			{
				// The version check is emitted only once per run, however often the version is
				// read.
				if (!versionDeclared)
				{
					string response = res.ToString();
					// The slice keeps everything up to and including the first dot. For "8.0.1",
					// untilDotIndex is 2 and the emitted check compares app.version.substring(0,
					// 2) with "8.". If there is no dot, IndexOf gives -1, so the index and the
					// compared text are both empty.
					int untilDotIndex = response.IndexOf(".", StringComparison.Ordinal) + 1;
					string versionToTest = response.Substring(0, untilDotIndex);

					linesToOutput.Add(string.Format("if (app.version.substring (0, {0}) != \"{1}\")", untilDotIndex,
						versionToTest));
					linesToOutput.Add(string.Format("  alert(\"Needs to be InDesign version {0}\")", versionToTest));

					versionDeclared = true;
				}
			}
			else if (currentMethodName == "get_FeatureSet")
			{
				if (!featureSetDeclared)
				{
					// get_FeatureSet returns an idFeatureSetOptions enum, so linesToOutput has to be cast manually.
					idFeatureSetOptions res1 = (idFeatureSetOptions) res;

					// The first two characters of the enum member name are dropped and the rest is
					// upper-cased. The result must match app.featureSet.toString() in the replayed
					// script.
					string response = res1.ToString().Substring(2).ToUpperInvariant();
					linesToOutput.Add(string.Format("if (\"{0}\" != app.featureSet.toString())", response));
					linesToOutput.Add(string.Format("  alert(\"Needs to be InDesign feature set {0}\")", response));
					// Every open book and document is closed before the recorded steps run, so
					// replay starts from an empty application. The loops always close item 0
					// because each close shifts the rest of the collection down.
					linesToOutput.Add("var startingBooks = app.books");
					linesToOutput.Add("while (startingBooks.count() > 0) {");
					linesToOutput.Add("  startingBooks[0].close()");
					linesToOutput.Add("}");
					linesToOutput.Add("var startingDocuments = app.documents");
					linesToOutput.Add("while (startingDocuments.count() > 0) {");
					linesToOutput.Add("  startingDocuments[0].close(1852776480, undefined, undefined, false) // idNo");
					linesToOutput.Add("}");
					featureSetDeclared = true;
				}
			}
			else if (currentMethodName == "set_UserName")
			{
				// The assigned user name is always the literal "JS Author", whatever value was
				// set.
				string instanceName = GetExistingVariableName(currentInstance);
				linesToOutput.Add(string.Format("{0}.{1} = {2}",
					instanceName,
					ConvertMethodNameToJavascript(currentMethodName),
					"\"JS Author\""
				));


			}
			else if (CALLS_TO_IGNORE.Contains(currentMethodName) || CALLS_TO_ALWAYS_IGNORE.Contains(currentMethodName))
			{
				// Do nothing on purpose. No JavaScript equivalent.
			}
			else if (SOMETIMES_NOT_A_FUNCTION.Contains(currentMethodName) &&
			         FIRST_ITEM_PROPERTY_TYPES.Contains(DebugUtilities.GetTypeName(currentInstance)))
			{
				if (currentMethodName != "Count")
				{
					string instanceName = GetExistingVariableName(currentInstance);
					string responseName = GetNewVariableName(res);
					// FirstItem maps to [0] and LastItem to [Count - 1], with Count read now on
					// the recording side. Count itself emits nothing, because of the check just
					// above.
					int index = (currentMethodName == "FirstItem") ? 0 : ((Objects) currentInstance).Count - 1;
					linesToOutput.Add(string.Format("var {0} = {1}[{2}]", responseName, instanceName, index));
				}
			}
			else if (currentMethodName.StartsWith("set_", StringComparison.Ordinal) && currentArgs.Length == 1)
			{
				string instanceName = GetExistingVariableName(currentInstance);
				Tuple<string, string> convertedArgument = ConvertArgumentToJavascript(currentArgs[0]);
				string arg = convertedArgument.Item1;
				string argsDescriptor = convertedArgument.Item2 == null ? "" : string.Format(" // {0}", convertedArgument.Item2);

				linesToOutput.Add(string.Format("{0}.{1} = {2}{3}",
					instanceName,
					ConvertMethodNameToJavascript(currentMethodName),
					arg,
					argsDescriptor
				));
			}
			else if (FUNCTION_NAMES.Contains(currentMethodName))
			{
				string instanceName = GetExistingVariableName(currentInstance);
				string methodNamePascal =
					FirstCharacterToLower(currentMethodName.EnsureNotStartsWith("get_"));

				// Each argument is converted twice, once for its text and once for its descriptor.
				// A non-primitive argument that was never registered as a variable throws from
				// GetExistingVariableName here.
				List<string> args = currentArgs.Select(currentArg => ConvertArgumentToJavascript(currentArg).Item1).ToList();
				List<string> argsDescriptors = currentArgs.Select(currentArg => ConvertArgumentToJavascript(currentArg).Item2).ToList();

				string todo = string.Format("{0}.{1}({2})",
					instanceName,
					methodNamePascal,
					string.Join(", ", args)
				);

				// Used to add a needed line of code after the containerItem.id is retrieved every time a TextFrame
				// is loaded.
				string invoke = "";

				if (IsObjectNotPrimitive(res))
				{
					string newVariableName = GetNewVariableName(res);

					// Special case
					if (currentMethodName == "NextItem" && currentInstance is Pages)
					{
						// Pages.NextItem has no direct call in the script, so it becomes indexing
						// by the argument page's index plus one. PreviousItem below uses minus
						// one.
						todo = string.Format("var {0} = {1}[{2}.index + 1]", newVariableName, instanceName, args[0]);
					}
					// Special case
					else if (currentMethodName == "PreviousItem" && currentInstance is Pages)
					{
						todo = string.Format("var {0} = {1}[{2}.index - 1]", newVariableName, instanceName, args[0]);
					}
					else
					{
						todo = string.Format("var {0} = {1}", newVariableName, todo);
					}

					if (res is TextFrame)
					{
						invoke = string.Format("var temp_invoke = {0}.id", newVariableName);
					}
				}

				if (currentMethodName == "Place")
				{
					// The placed file is read from its path on the recording machine and embedded
					// in the script. The replay rewrites it as UTF-16 with a leading BOM at the
					// outputDirectory path that args[0] names, so the script does not need the
					// original file.
					string text = File.ReadAllText(currentArgs[0].ToString());
					string jsEscapedText = JavaScriptString("\uFEFF" + text);
					linesToOutput.Add(string.Format("var taggedText = \"{0}\"", jsEscapedText));
					linesToOutput.Add(string.Format("var taggedTextFile = new File({0})", args[0]));
					linesToOutput.Add("taggedTextFile.encoding = \"utf-16\"");
					linesToOutput.Add("taggedTextFile.open(\"w\")");
					linesToOutput.Add("taggedTextFile.write(taggedText)");
					linesToOutput.Add("taggedTextFile.close()");
				}

				string argsDescriptorResult = string.Join(", ", argsDescriptors.Where(x => x != null));
				// The trailing comment is added only when at least one argument is an enum and so
				// produced a descriptor.
				todo += (argsDescriptorResult == "") ? argsDescriptorResult : " // " + argsDescriptorResult;
				linesToOutput.Add(todo);
				
				if (invoke != "")
				{
					linesToOutput.Add(invoke);
				}
			}
			else if (currentMethodName == "get_Item")
			{
				if (IsObjectNotPrimitive(res))
				{
					var instanceName = GetExistingVariableName(currentInstance);
					var newVariableName = GetNewVariableName(res);

					if (currentArgs[0] is int)
					{
						// Javascript arrays start at 0
						var argument = (((int) currentArgs[0]) - 1).ToString();
						linesToOutput.Add(string.Format("var {0} = {1}[{2}]", newVariableName, instanceName, argument));
					}
					else
					{
						Tuple<string, string> convertedArgument = ConvertArgumentToJavascript(currentArgs[0]);
						var argument = convertedArgument.Item1;
						var argsDescriptor = convertedArgument.Item2 == null ? "" : string.Format(" // {0}", convertedArgument.Item2);

						linesToOutput.Add(string.Format("var {0} = {1}.{2}({3}){4}",
							newVariableName, instanceName, ConvertMethodNameToJavascript(currentMethodName), argument, argsDescriptor));
					}
				}
			}
			else if (PROPERTY_NAMES.Contains(currentMethodName) || SOMETIMES_NOT_A_FUNCTION.Contains(currentMethodName))
			{
				if (IsObjectNotPrimitive(res))
				{
					string instanceName = GetExistingVariableName(currentInstance);
					string newVariableName = GetNewVariableName(res);

					linesToOutput.Add(string.Format("var {0} = {1}.{2}",
						newVariableName, instanceName, FirstCharacterToLower(currentMethodName)));
				}
			}
			else if (currentMethodName.StartsWith("get_", StringComparison.Ordinal))
			{
				if (IsObjectNotPrimitive(res))
				{
					string instanceName = GetExistingVariableName(currentInstance);
					string newVariableName = GetNewVariableName(res);

					linesToOutput.Add(string.Format("var {0} = {1}.{2}",
						newVariableName, instanceName, ConvertMethodNameToJavascript(currentMethodName)));
				}
			}
			else if (currentMethodName == "InvokeMember")
			{
				// The first argument holds the actual member name; functions and properties are translated
				// the normal way once the member name and remaining arguments are extracted.
				if (FUNCTION_NAMES.Contains(currentArgs[0]))
				{
					// This is some method call on an InDesign object. Let it go around and get translated the
					// normal way once the real method name is the method name and the list of args is the list of
					// args for said method call.
					currentMethodName = currentArgs[0].ToString();
					// The member name is moved into currentMethodName and dropped from the
					// arguments before re-entering. The nested call then writes its own lines, and
					// this call writes none.
					currentArgs = currentArgs.Skip(1).ToArray();

					InterceptResponse(res);
				}
				else
				{
					// This is a property call on an InDesign object.
					currentMethodName = "get_" + currentArgs[0];
					currentArgs = currentArgs.Skip(1).ToArray();

					InterceptResponse(res);
				}
			}
			else
			{
				// This should be the last resort for javascript translation: the untranslated call is written
				// as a JavaScript comment describing the instance, arguments, method and result.
				try
				{
					string lastly;

					// Only the first argument is shown in the comment, along with the total
					// argument count.
					if (currentArgs.Length != 0)
					{
						lastly = currentArgs[0].ToString();
					}
					else
					{
						lastly = "(none)";
					}

					linesToOutput.Add(string.Format(
						"// Instance: {0}, Args: {1}, memberName: {2}, methodName: {3}, res: {4}",
						DebugUtilities.GetTypeName(currentInstance), currentArgs.Length, lastly,
						currentMethodName, GetVariableTypeName(res)));
				}
				catch (Exception e)
				{
					// If describing the call fails, a comment is still written, so the script
					// keeps a trace of every intercepted call.
					linesToOutput.Add(string.Format("// Exception thrown. Method Name: {0}, {1}", currentMethodName, e.HResult));
				}
			}

			File.AppendAllLines(OutputFileName, linesToOutput);
		}

		/// <summary>
		/// Converts a tagged text layout program to a valid JavaScript string expression. Please see the unit tests
		/// in the HelperClassesTest assembly to see examples inputs and outputs. The whole output is a valid JS
		/// assignable expression (a quoted string containing any special characters).
		/// </summary>
		/// <param name="taggedText">The tagged text to be converted to javascript.</param>
		/// <returns>The javascript quoted text.</returns>
		private static string JavaScriptString(string taggedText)
		{
			var javascriptText = new StringBuilder();

			foreach (var c in taggedText)
			{
				switch (c)
				{
					case '\\':
						javascriptText.Append(@"\\");
						break;
					case '\r':
						javascriptText.Append(@"\r");
						break;
					case '\n':
						javascriptText.Append(@"\n");
						break;
					case '\t':
						javascriptText.Append(@"\t");
						break;
					case '"':
						javascriptText.Append("\\\"");
						break;
					default:
						if (c < 32 || c > 127)
						{
							javascriptText.Append("\\u" + ((int)c).ToString("X4"));
						}
						else
						{
							javascriptText.Append(c);
						}
						break;
				}
			}

			return javascriptText.ToString();
		}

		private static string GetExistingVariableName(object o)
		{
			// Keys are compared with ==, which is reference identity for object. The same object
			// must come back as the same reference to be found.
			foreach (var variableName in variableNames) {
				if (variableName.Key == o)
				{
					return variableName.Value;
				}
			}

			// The application can be resolved by type name even when it was not the first object
			// intercepted.
			if (DebugUtilities.GetTypeName(o) == "Application")
			{
				// We know that the first object will be the application.
				return "app";
			}

			throw new ArgumentException("The variable couldn't be found.");
		}

		private static string GetNewVariableName(object o)
		{
			var typename = GetVariableTypeName(o);
			// The counter advances even when the name is not stored, so every generated name is
			// unique. For example, a TextFrame gets TextFrame_5.
			var currentVariableName = typename + "_" + CurrentVariableNumber;

			// Null and disconnected results get a name in the script but are not registered, so
			// later calls on them cannot be resolved.
			if (typename != "Unknown" && o != null)
			{
				variableNames[o] = currentVariableName;
			}

			return currentVariableName;
		}

		/// <summary>
		/// Gets the type name with special case handling of a COMException being thrown when the COM object
		/// is disconnected or the RPC server is unavailable.
		/// </summary>
		/// <returns>The variable type name.</returns>
		/// <param name="o">The response object.</param>
		private static string GetVariableTypeName(object o)
		{
			try
			{
				// Array type names become, for example, "StringArray" instead of "String[]", which
				// keeps the generated variable names valid identifiers.
				return o == null ? "null" : DebugUtilities.GetTypeName(o).Replace("[]", "Array");
			}
			catch (COMException e)
			{
				if (e.ObjectDisconnectedOrNoRPCServer())
				{
					return "Unknown";
				}

				throw;
			}
		}

		private static bool IsObjectNotPrimitive(object o)
		{
			// For Arrays, recursively check each things
			if (o is Array)
			{
				// An array counts as an object if any element does, searching nested arrays
				// recursively. An empty array counts as primitive.
				foreach (var item in (Array) o)
				{
					if (IsObjectNotPrimitive(item))
					{
						return true;
					}
				}

				return false;
			}

			// Also weeds out Struts. (Can't use IsValueType because of Enums)
			return !(o is double || o is string || o is bool || o is int || 
				o is short || o is char || o is Enum) && o != null;
		}

		/// <summary>
		/// Converts C# method names to javascript method name. The C# method names all have the
		/// get_-set_ prefix and need to be removed, and the first character is made lowercase.
		/// </summary>
		/// <returns>The method name to javascript.</returns>
		/// <param name="methodName">Method name.</param>
		private static string ConvertMethodNameToJavascript(string methodName)
		{
			// This assumes a four-character prefix such as get_ or set_. For example, set_Name
			// becomes name and get_Item becomes item.
			return FirstCharacterToLower(methodName.Substring(4));
		}

		/// <summary>
		/// Converts a C# argument to a valid javascript argument by handling all special cases. For example,
		/// enums are converted to the integer. Edge case: String arguments are enclosed in quotation marks and
		/// special characters are escaped, or javascript treats the newline as an error.
		/// </summary>
		/// <returns>The javascript argument.</returns>
		/// <param name="argument">Argument.</param>
		private static Tuple<string, string> ConvertArgumentToJavascript(object argument)
		{
			string convertedArgument;
			string argumentDescriptor = null;

			if (argument is Enum)
			{
				// The unboxing cast requires the enum's underlying type to be int. The member name
				// is kept as the descriptor comment.
				convertedArgument = string.Format("{0}", (int) argument);
				argumentDescriptor = argument.ToString();
			}
			else if (argument is bool || argument is double || argument is int || argument is short)
			{
				// Lower-casing turns True and False into JavaScript's true and false. The numbers
				// are unchanged by it.
				convertedArgument = string.Format(CultureInfo.InvariantCulture, "{0}", argument).ToLowerInvariant();
			}
			else if (argument is string)
			{
				var path = argument.ToString();

				if (IsPath(path))
				{
					// Only the file name is kept, rooted at the script's outputDirectory variable.
					// For example, M:\PT\a\b.txt becomes outputDirectory + "b.txt".
					convertedArgument = string.Format("{0} + \"{1}\"", OUTPUT_PATH_VARIABLE_NAME, Path.GetFileName(path));
				}
				else
				{
					// Command specific
					convertedArgument = string.Format("\"{0}\"", JavaScriptString(path));
				}
			}
			else if (argument is Array)
			{
				var argumentItems = new List<string>();

				foreach (var item in (Array)argument)
				{
					argumentItems.Add(ConvertArgumentToJavascript(item).Item1);
				}

				convertedArgument = string.Format("[{0}]", string.Join(", ", argumentItems));
			}
			else if (argument is Missing)
			{
				// Missing is equivalent to undefined
				convertedArgument = "undefined";
			}
			else
			{
				convertedArgument = GetExistingVariableName(argument);
			}

			return new Tuple<string, string>(convertedArgument, argumentDescriptor);
		}

		/// <summary>
		/// First character to lower. This is done to translate something like Version to version.
		/// </summary>
		/// <returns>The character to lower.</returns>
		/// <param name="s">The string to make the first character lowercase.</param>
		private static string FirstCharacterToLower(string s)
		{
			// A leading CJK acronym is lowered as a whole, so CJKGridPreferences becomes
			// cjkGridPreferences. Otherwise only one character is lowered, so Version becomes
			// version. An empty string throws at Substring(0, 1).
			if (s.StartsWith("CJK", StringComparison.Ordinal))
			{
				return "cjk" + s.Substring(3);
			}

			return s.Substring(0, 1).ToLowerInvariant() + s.Substring(1);
		}

		/// <summary>
		/// Detects whether the passed string is a path or not, so it knows whether to use the
		/// outputDirectory variable.
		/// </summary>
		/// <returns><c>true</c> if is path the specified s; otherwise, <c>false</c>.</returns>
		/// <param name="s">S.</param>
		private static bool IsPath(string s)
		{
			return s.StartsWith(@"M:\PT\", StringComparison.OrdinalIgnoreCase) ||
				   s.StartsWith(@"N:\Temp\", StringComparison.OrdinalIgnoreCase) ||
			       s.StartsWith(@"C:\Users\", StringComparison.OrdinalIgnoreCase);
		}
	}
}
