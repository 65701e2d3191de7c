/*
 * Records a sequence of intercepted InDesign object-model calls as a JavaScript file that replays
 * them. Each InterceptCall stores the instance, arguments and method name in static fields. The
 * matching InterceptResponse then receives the call's result, picks a branch by method name,
 * builds zero or more JavaScript lines and appends them to one timestamped output file. Objects
 * returned by calls are given generated variable names in a shared map, so later calls can refer
 * to them as instances or arguments. The first instance ever seen is named app.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using InDesign;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    /// <summary>
    /// This class goes through the steps of the designated command in InDesign
    /// and streams each step to a javascript file for troubleshooting. The javascript
    /// file created can be sent to the UI people. After making an intercept call, the
    /// proper values are stored and sent to <see cref="InterceptResponse"/> where it
    /// is checked to see if it should write to the file, or if it's being ignored.
    /// </summary>
    public static class JavaScriptTranslator
    {
        /// <summary>
        /// Combined with DEFAULT_FILE_NAME and fileTimestamp in OutputFileName to give the full
        /// path of the generated script.
        /// </summary>
        private const string OUTPUT_FILE_LOCATION = @"M:\temp\";
        private const string DEFAULT_FILE_NAME = "pa{0}.js";
        private const bool SUPER_VERBOSE_JAVASCRIPT = false;
        /// <summary>
        /// Verbatim string, so the doubled backslashes reach the script as written and become
        /// single backslashes once the JavaScript string literal is parsed.
        /// </summary>
        private const string TEMP_STORAGE_LOCATION = @"C:\\temp\\";
        /// <summary>
        /// Name of the script variable that every translated path argument is prefixed with, so a
        /// reader can redirect all files by editing one line.
        /// </summary>
        private const string OUTPUT_PATH_VARIABLE_NAME = "outputDirectory";

        /// <summary>
        /// Any method that can be tracked by JavaScriptTranslator that will not be written
        /// to the javascript file.
        /// </summary>
        private static readonly string[] CALLS_TO_IGNORE =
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
            "Activate",
        };

        /// <summary>
        /// Any methods that can be tracked by JavaScriptTranslator
        /// that should <i><b>never</b></i> be added to the javascript file.
        /// </summary>
        private static readonly string[] CALLS_TO_ALWAYS_IGNORE =
        {
            "PublishTerminology",
        };

        /// <summary>
        /// Any method that can be tracked by JavaScriptTranslator that is in the correct
        /// format for javascript, without converting it. E.g., app.Add.
        /// InvokeMember will be converted for technical reasons, but otherwise it will add
        /// everything in this as a function call.
        /// </summary>
        private static readonly string[] FUNCTION_NAMES =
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
            "Override",
            "Duplicate",
            "Store",
            "InsertLabel",
            "ExtractLabel",
            "UpdateAllNumbers",
            "LoadSwatches",
            "ImportStyles",
            "LoadMasters",
        };

        // Currently all property names actually are sometimes methods.
        private static readonly string[] PROPERTY_NAMES = new string[0];

        /// <summary>
        /// Any methods that could sometimes be a property, but not a method, in some cases.
        /// Currently only done for FirstItem, LastItem, and Count.
        /// </summary>
        private static readonly string[] SOMETIMES_NOT_A_FUNCTION =
        {
            "FirstItem",
            "LastItem",
            "Count",
        };

        /// <summary>
        /// Types of instances on which calls of FirstItem(), LastItem(), and Count() are
        /// written as indexing. These are related to <see cref="SOMETIMES_NOT_A_FUNCTION"/>.
        /// </summary>
        private static readonly string[] FIRST_ITEM_PROPERTY_TYPES =
        {
            "Objects",
        };

        /// <summary>
        /// Computed once when the type is initialized, so every line written during one process run
        /// goes to the same file.
        /// </summary>
        private static readonly string fileTimestamp
            = $"{DateTime.Now.Year:d4}-{DateTime.Now.Month:d2}-{DateTime.Now.Day:d2}-{DateTime.Now.Hour:d2}{DateTime.Now.Minute:d2}{DateTime.Now.Second:d2}";

        /// <summary>
        /// These three fields carry one call from InterceptCall to the following InterceptResponse.
        /// A second InterceptCall before the response overwrites them.
        /// </summary>
        private static object currentInstance;
        private static object[] currentArgs;
        private static string currentMethodName;
        /// <summary>
        /// Set after the first version or feature-set check is written, so each check is emitted at
        /// most once per run.
        /// </summary>
        private static bool versionDeclared;
        private static bool featureSetDeclared;

        // This maps objects returned from a method to a variable name that was used to store it,
        // so that it can be used as instance and passed as arguments.
        private static readonly Dictionary<object, string> variableNames = new Dictionary<object, string>();

        /// <summary>
        /// Shared counter behind every generated variable suffix, so names stay unique across all
        /// types.
        /// </summary>
        private static int variableNameCounter = 1;
        /// <summary>
        /// Post-increment: the first read returns 1 and the next returns 2. For example, two
        /// successive new variables are suffixed _1 and _2.
        /// </summary>
        private static int CurrentVariableNumber => variableNameCounter++;

        private static string OutputFileName
        {
            // String.Format puts the timestamp into the {0} slot of the file-name pattern.
            get { return $"{OUTPUT_FILE_LOCATION}{string.Format(DEFAULT_FILE_NAME, fileTimestamp)}"; }
        }

        /// <summary>
        /// Runs once before the first use of the class, so the output-directory declaration is the
        /// first line of the script. Appending means a file that already exists is extended rather
        /// than replaced.
        /// </summary>
        static JavaScriptTranslator()
        {
            var lines = new List<string>();
            lines.Add($@"var {OUTPUT_PATH_VARIABLE_NAME} = ""{TEMP_STORAGE_LOCATION}"" // Change this to a temp directory of your choosing.");
            File.AppendAllLines(OutputFileName, lines);
        }

        /// <summary>
        /// Intercepts a call made on an InDesign object.
        /// </summary>
        /// <param name="instance">The instance that is calling the method <paramref name="methodName"/>.</param>
        /// <param name="args">The arguments for the method.</param>
        /// <param name="methodName">The name of the method being called.</param>
        public static void InterceptCall(object instance, object[] args, string methodName)
        {
            // Only the very first intercepted instance is registered as app. The rest get names
            // only when they are returned from a call.
            if (variableNames.Count == 0)
            {
                variableNames[instance] = "app";
            }

            currentInstance = instance;
            currentArgs = args;
            currentMethodName = methodName;
        }

        /// <summary>
        /// Intercepts the response to the given method call.
        /// </summary>
        /// <param name="res">The response.</param>
        /// <exception cref="ArgumentException">If the variable is an unknown object.</exception>
        public static void InterceptResponse(object res)
        {
            // Collects this call's output. It is written in one append at the end, unless a branch
            // returns early.
            var lines = new List<string>();

            // Renamed before dispatch so that the FUNCTION_NAMES branch emits the script method
            // names remove and exportFile.
            if (currentMethodName == "Delete")
            {
                currentMethodName = "Remove";
            }
            else if (currentMethodName == "Export")
            {
                currentMethodName = "ExportFile";
            }

            // Detect InDesign version. (It will only be tagged once. The JavaScript will break if it is tagged multiple times.)
            if (currentMethodName == "get_Version")
            {
                if (!versionDeclared)
                {
                    string versionStr = res.ToString();
                    // The script compares everything up to and including the first dot. For
                    // example, "16.0.1" gives indexStart 3 and majorVersion "16.". With no dot,
                    // IndexOf returns -1, so indexStart is 0 and the prefix is empty.
                    int indexStart = versionStr.IndexOf(".", StringComparison.Ordinal) + 1;
                    string majorVersion = versionStr.Substring(0, indexStart);
                    lines.Add(
                        $"if (app.version.substring (0, {indexStart}) != \"{majorVersion}\")");
                    lines.Add($"  alert(\"Needs to be InDesign version {majorVersion}\")");
                    versionDeclared = true;
                }
            }
            else if (currentMethodName == "get_FeatureSet")
            {
                if (!featureSetDeclared)
                {
                    var feature = (idFeatureSetOptions)res;
                    // Drops the first two characters of the enum member name and upper-cases the
                    // rest. For example, a name like idAbc becomes ABC, for comparison with
                    // app.featureSet.
                    string featureString = feature.ToString().Substring(2).ToUpperInvariant();
                    lines.Add($"if (\"{featureString}\" != app.featureSet.toString())");
                    lines.Add($"  alert(\"Needs to be InDesign feature set {featureString}\")");
                    // Both loops keep closing element 0 until the count reaches zero, so the
                    // replay starts with no books or documents open.
                    lines.Add("var startingBooks = app.books");
                    lines.Add("while (startingBooks.count() > 0) {");
                    lines.Add("  startingBooks[0].close()");
                    lines.Add("}");
                    lines.Add("var startingDocuments = app.documents");
                    lines.Add("while (startingDocuments.count() > 0) {");
                    lines.Add("  startingDocuments[0].close(1852776480, undefined, undefined, false) // idNo");
                    lines.Add("}");
                    featureSetDeclared = true;
                }
            }
            else if (currentMethodName == "set_UserName")
            {
                string instanceName = GetExistingVariableName(currentInstance);
                // The real user name is not written; the script always assigns the fixed text "JS
                // Author".
                lines.Add($"{instanceName}.{ConvertMethodNameToJavascript(currentMethodName)} = \"JS Author\"");
            }
            else if (CALLS_TO_IGNORE.Contains(currentMethodName) || CALLS_TO_ALWAYS_IGNORE.Contains(currentMethodName))
            {
                // Do nothing
            }
            else if (SOMETIMES_NOT_A_FUNCTION.Contains(currentMethodName) &&
                     FIRST_ITEM_PROPERTY_TYPES.Contains(DebugUtilities.GetTypeName(currentInstance)))
            {
                // Count emits nothing here. FirstItem and LastItem become indexing on instances
                // whose type name is Objects.
                if (currentMethodName != "Count")
                {
                    string instanceName = GetExistingVariableName(currentInstance);
                    string resName = GetNewVariableName(res);
                    // For example, with Count 5, LastItem is written as [4] and FirstItem as [0].
                    int index = currentMethodName == "FirstItem" ? 0 : ((Objects)currentInstance).Count - 1;
                    lines.Add($"var {resName} = {instanceName}[{index}]");
                }
            }
            else if (currentMethodName.StartsWith("set_", StringComparison.Ordinal) && currentArgs.Length == 1)
            {
                string instanceName = GetExistingVariableName(currentInstance);
                if (instanceName == "EventListener")
                {
                    // Returning here skips the file append; nothing has been collected yet.
                    return;
                }

                var (theOnlyArgument, comment) = ConvertArgumentToJavascript(currentArgs[0]);
                string comment2 = comment != null ? " // " + comment : "";
                lines.Add($"{instanceName}.{ConvertMethodNameToJavascript(currentMethodName)} = {theOnlyArgument}{comment2}");
            }
            else if (FUNCTION_NAMES.Contains(currentMethodName))
            {
                string instanceName = GetExistingVariableName(currentInstance);
                if (instanceName == "EventListener") // Don't repeat setting the EventListener
                {
                    return;
                }

                // Arguments are converted twice, once for their script text and once for their
                // comments. Each conversion repeats the variable lookup for object arguments.
                string methodName = FirstCharacterToLower(StringUtilities.EnsureNotStartsWith(currentMethodName, "get_", StringComparison.Ordinal));
                List<string> argumentsString =
                    currentArgs.Select(currentArg => ConvertArgumentToJavascript(currentArg).Item1).ToList();
                List<string> argumentComments =
                    currentArgs.Select(currentArg => ConvertArgumentToJavascript(currentArg).Item2).ToList();
                string str = $"{instanceName}.{methodName}({string.Join(", ", argumentsString)})";
                string resResult = "";
                // Only object results are stored in a new variable. Primitive results leave the
                // call as a bare statement.
                if (IsObjectNotPrimitive(res))
                {
                    string resName = GetNewVariableName(res);
                    if (currentMethodName == "NextItem" && currentInstance is Pages)
                    {
                        // Pages navigation is written as indexing from the argument page. For
                        // example, NextItem(Page_3) becomes var Page_4 = Pages_2[Page_3.index +
                        // 1], with the names depending on the counter.
                        str = $"var {resName} = {instanceName}[{argumentsString[0]}.index + 1]";
                    }
                    else if (currentMethodName == "PreviousItem" && currentInstance is Pages)
                    {
                        str = $"var {resName} = {instanceName}[{argumentsString[0]}.index - 1]";
                    }
                    else
                    {
                        str = $"var {resName} = {str}";
                    }

                    if (res is TextFrame)
                    {
                        // Reads the id of every returned text frame into temp_invoke straight
                        // after the assignment.
                        resResult = $"var temp_invoke = {resName}.id";
                    }
                }

                if (currentMethodName == "Place")
                {
                    // Requires the first argument to be a readable file on this machine. The whole
                    // text is embedded in the script, with a byte-order-mark character in front,
                    // so the replay can recreate the file before placing it.
                    string taggedText = File.ReadAllText(currentArgs[0].ToString());
                    string escapedTaggedText = JavaScriptString("\uFEFF" + taggedText);
                    lines.Add($"var taggedText = \"{escapedTaggedText}\"");
                    // Uses the already translated path expression, so the recreated file lands
                    // under the output directory.
                    lines.Add($"var taggedTextFile = new File({argumentsString[0]})");
                    lines.Add($"taggedTextFile.encoding = \"utf-16\"");
                    lines.Add($"taggedTextFile.open(\"w\")");
                    lines.Add($"taggedTextFile.write(taggedText)");
                    lines.Add($"taggedTextFile.close()");
                }

                if (currentMethodName == "LoadSwatches" ||
                    currentMethodName == "ImportStyles" ||
                    currentMethodName == "LoadMasters")
                {
                    // Marks the next call as one whose input file must be supplied alongside the
                    // script. Unlike Place, its content is not embedded.
                    lines.Add("// File needed:");
                }

                // Null comments are dropped, so a call with no enum arguments gets no trailing
                // comment.
                string commentsString = string.Join(", ", argumentComments.Where(x => x != null));
                str += commentsString == "" ? "" : $" // {commentsString}";
                lines.Add(str);
                if (resResult != "")
                {
                    lines.Add(resResult);
                }
            }
            else if (currentMethodName == "get_Item")
            {
                // Primitive results of get_Item write nothing.
                if (IsObjectNotPrimitive(res))
                {
                    string instanceName = GetExistingVariableName(currentInstance);
                    if (instanceName != "EventListener") // Probably won't happen for get_Item
                    {
                        string arg0;
                        string resName = GetNewVariableName(res);
                        if (currentArgs[0] is int)
                        {
                            // Integer indexes from the caller are one-based and script indexes are
                            // zero-based. For example, get_Item(1) is written as [0].
                            arg0 = ((int)currentArgs[0] - 1).ToString();
                            lines.Add($"var {resName} = {instanceName}[{arg0}]");
                        }
                        else
                        {
                            var (arg0TheArgument, arg0Comment) = ConvertArgumentToJavascript(currentArgs[0]);
                            arg0 = arg0TheArgument;
                            string comment = arg0Comment != null ? " // " + arg0Comment : "";
                            // Non-integer keys, such as a name string, become a call of item(...)
                            // on the instance.
                            lines.Add($"var {resName} = {instanceName}.{ConvertMethodNameToJavascript(currentMethodName)}({arg0})" + comment);
                        }
                    }
                }
            }
            else if (PROPERTY_NAMES.Contains(currentMethodName) ||
                     SOMETIMES_NOT_A_FUNCTION.Contains(currentMethodName))
            {
                if (IsObjectNotPrimitive(res))
                {
                    string instanceName = GetExistingVariableName(currentInstance);
                    string resName = GetNewVariableName(res);
                    lines.Add($"var {resName} = {instanceName}.{FirstCharacterToLower(currentMethodName)}");
                }
            }
            else if (currentMethodName.StartsWith("get_", StringComparison.Ordinal))
            {
                if (IsObjectNotPrimitive(res))
                {
                    string instanceName = GetExistingVariableName(currentInstance);
                    string resName = GetNewVariableName(res);
                    lines.Add($"var {resName} = {instanceName}.{ConvertMethodNameToJavascript(currentMethodName)}");
                }
            }
            else if (currentMethodName == "InvokeMember")
            {
                // The first argument holds the member name. The rest are the member's own
                // arguments, and the call is dispatched again as if it had been made directly.
                if (FUNCTION_NAMES.Contains(currentArgs[0]))
                {
                    currentMethodName = currentArgs[0].ToString();
                    currentArgs = currentArgs.Skip(1).ToArray();
                    // The recursive call writes its own lines. This outer call then appends its
                    // empty list.
                    InterceptResponse(res);
                }
                else
                {
                    // Any member not listed as a function is replayed as a property read through
                    // the get_ branch.
                    currentMethodName = "get_" + currentArgs[0]?.ToString();
                    currentArgs = currentArgs.Skip(1).ToArray();
                    InterceptResponse(res);
                }
            }
            else
            {
                // Unhandled calls become a diagnostic comment. The try guards against ToString or
                // type-name lookups throwing on the arguments or instance.
                try
                {
                    string arg0Debug;
                    if (currentArgs.Length != 0)
                    {
                        arg0Debug = currentArgs[0].ToString();
                    }
                    else
                    {
                        arg0Debug = "(none)";
                    }
                    lines.Add($"// Instance: {DebugUtilities.GetTypeName(currentInstance)}, Args: {currentArgs.Length}, memberName: {arg0Debug}, methodName: {currentMethodName}, res: {GetVariableTypeName(res)}");
                }
                catch (Exception exception)
                {
                    lines.Add($"// Exception thrown. Method Name: {currentMethodName}, {exception.HResult}");
                }
            }

            File.AppendAllLines(OutputFileName, lines);
        }

        /// <summary>
        /// Converts the entered value into a JavaScript-safe string.
        /// </summary>
        /// <param name="taggedText">The string going to be converted into JavaScript code.</param>
        private static string JavaScriptString(string taggedText)
        {
            var stringBuilder = new StringBuilder();
            foreach (char currentCharacter in taggedText)
            {
                if (currentCharacter == '\\')
                {
                    stringBuilder.Append("\\\\");
                }
                else if (currentCharacter == '\r')
                {
                    stringBuilder.Append("\\r");
                }
                else if (currentCharacter == '\n')
                {
                    stringBuilder.Append("\\n");
                }
                else if (currentCharacter == '\t')
                {
                    stringBuilder.Append("\\t");
                }
                else if (currentCharacter == '"')
                {
                    stringBuilder.Append("\\\"");
                }
                else if (currentCharacter < 32 || currentCharacter > 127)
                {
                    stringBuilder.Append("\\u" + ((int)currentCharacter).ToString("X4"));
                }
                else
                {
                    stringBuilder.Append(currentCharacter);
                }
            }

            return stringBuilder.ToString();
        }

        /// <summary>
        /// Matches by reference in a linear scan, so only the exact returned object resolves to its
        /// name. Application and event-listener objects fall back to fixed names. Anything else
        /// throws ArgumentException, which ends the current InterceptResponse before anything is
        /// written.
        /// </summary>
        private static string GetExistingVariableName(object o)
        {
            foreach (KeyValuePair<object, string> pair in variableNames)
            {
                if (pair.Key == o)
                {
                    return pair.Value;
                }
            }
            if (DebugUtilities.GetTypeName(o) == nameof(Application))
            {
                return "app";
            }
            if (DebugUtilities.GetTypeName(o) == "EventListeners" ||
                DebugUtilities.GetTypeName(o) == "EventListener")
            {
                return "EventListener";
            }
            throw new ArgumentException("The variable couldn't be found.");
        }

        /// <summary>
        /// Names are the type name plus the shared counter, for example Document_1. Unknown
        /// (disconnected) or null results still get a name for the script, but are not stored, so
        /// they cannot be referred to later.
        /// </summary>
        private static string GetNewVariableName(object o)
        {
            string proposedVariableName = GetVariableTypeName(o);
            string fullVariableName = proposedVariableName + "_" + CurrentVariableNumber;
            if (proposedVariableName != "Unknown" && o != null)
            {
                variableNames[o] = fullVariableName;
            }

            return fullVariableName;
        }

        private static string GetVariableTypeName(object o)
        {
            try
            {
                // Array type names lose their brackets, so Object[] becomes ObjectArray and forms
                // a valid identifier.
                return o == null ? "null" : DebugUtilities.GetTypeName(o).Replace("[]", "Array");
            }
            catch (COMException exception)
            {
                // A disconnected COM object or missing RPC server yields "Unknown" instead of
                // failing. Any other COM error is rethrown.
                if (PAUtilities.ObjectDisconnectedOrNoRPCServer(exception))
                {
                    return "Unknown";
                }
                throw;
            }
        }

        private static bool IsObjectNotPrimitive(object o)
        {
            // An array counts as an object if any element, at any depth, is one. For example, {1,
            // "a"} is primitive and {1, frame} is not. An empty array is primitive.
            if (o is Array oArray)
            {
                foreach (object objectInsideArray in oArray)
                {
                    // If any of the arrays have non-primitives, then the variable is not primitive.
                    // Treat it like an object.
                    if (IsObjectNotPrimitive(objectInsideArray))
                    {
                        return true;
                    }
                }

                return false;
            }

            if (!(o is double || o is string || o is bool || o is int || o is short || o is char || o is Enum))
            {
                // Null counts as primitive, so null results never get a variable.
                return o != null;
            }

            return false;
        }

        private static string ConvertMethodNameToJavascript(string methodName)
        {
            // Expects a get_ or set_ prefix of exactly four characters. For example, set_FillColor
            // becomes fillColor.
            return FirstCharacterToLower(methodName.Substring(4));
        }

        private static Tuple<string, string> ConvertArgumentToJavascript(object argument)
        {
            string arg;
            string comment = null;
            if (argument is Enum enumArg)
            {
                // Unboxing to int requires an enum whose underlying type is int; any other
                // underlying type throws InvalidCastException. The member name goes to the comment
                // so the numeric value stays readable.
                arg = $"{(int)(object)enumArg}";
                comment = argument.ToString();
            }
            else if (argument is bool || argument is double || argument is int || argument is short)
            {
                // Lower-cased so a bool becomes true or false. Numbers use invariant-culture
                // formatting.
                arg = Convert.ToString(argument, CultureInfo.InvariantCulture).ToLowerInvariant();
            }
            else if (argument is string argumentString)
            {
                if (IsPath(argumentString))
                {
                    // Only the file name is kept, joined to the output-directory variable, so the
                    // script does not depend on the recording machine's folders.
                    arg = $"{OUTPUT_PATH_VARIABLE_NAME} + \"{Path.GetFileName(argumentString)}\"";
                }
                else
                {
                    arg = "\"" + JavaScriptString(argumentString) + "\"";
                }
            }
            else if (argument is Array argumentArray)
            {
                var things = new List<string>();
                foreach (var currentArgument in argumentArray)
                {
                    // Element comments are dropped, so enum names inside arrays do not appear in
                    // the output.
                    things.Add(ConvertArgumentToJavascript(currentArgument).Item1);
                }

                arg = "[" + string.Join(", ", things) + "]";
            }
            else if (argument is Missing)
            {
                // Reflection's Missing marks an omitted optional argument, which the script passes
                // as undefined.
                arg = "undefined";
            }
            else
            {
                // Any other object must already have a generated name, or the lookup throws.
                arg = GetExistingVariableName(argument);
            }
            return new Tuple<string, string>(arg, comment);
        }

        private static string FirstCharacterToLower(string s)
        {
            // Special case for CJKLine -> cjkLine. Handle uppercase CJK specially.
            if (s.StartsWith("CJK", StringComparison.Ordinal))
            {
                // Without this case, CJKLine would become cJKLine instead of cjkLine.
                return "cjk" + s.Substring(3);
            }

            // Expects a non-empty string, since Substring(0, 1) throws on an empty one.
            return s.Substring(0, 1).ToLowerInvariant() + s.Substring(1);
        }

        private static bool IsPath(string s)
        {
            // Case-insensitive prefix checks decide which strings are rewritten relative to the
            // output directory. Other strings stay quoted literals.
            return s.StartsWith(@"M:\PT\", StringComparison.OrdinalIgnoreCase) ||
                   s.StartsWith(@"N:\Temp\", StringComparison.OrdinalIgnoreCase) ||
                   s.StartsWith(@"C:\Users\", StringComparison.OrdinalIgnoreCase);
        }
    }
}
