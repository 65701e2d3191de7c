using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using IronPython.Hosting;
using IronPython.Runtime.Exceptions;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Encodings;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
    /// <summary>
    /// Utility class for methods relating to running Python scripts
    /// </summary>
    public static class PythonUtilities
    {
        /// <summary>
        /// Clears every global and restores only the given snapshot, so names left by an earlier
        /// evaluation do not leak into the next call.
        /// </summary>
        private static void ResetEnginesUserVals(PythonEngine engine, Dictionary<string, object> globals)
        {
            engine.Globals.Clear();
            foreach (var global in globals)
                engine.Globals.Add(global.Key, global.Value);
        }

        /// <summary>
        /// Run an embedded IronPython script (or file name up to the '.ironPython.py' termination)
        /// </summary>
        /// <param name="pythonFileSpec">Can be an embedded IronPython script, or the name of a file of such a script</param>
        /// <param name="functionName">The function name to call</param>
        /// <param name="variables"></param>
        /// <param name="returnVariables"></param>
        /// <returns></returns>
        public static bool Run(string pythonFileSpec, string functionName, Dictionary<string, string> variables,
            ref Dictionary<string, string> returnVariables)
        {
            // dirty fix to handle faulty scripts
            pythonFileSpec = FixForIronPython(Path.Combine(PathUtilities.AppPath, pythonFileSpec));

            // A new engine per call, so no state is shared between runs of different scripts.
            var engine = new PythonEngine();

            // remember for re-use the original values
            var globals = new Dictionary<string, object>();
            try
            {
                // Runs the rewritten temporary copy when one could be written, otherwise the
                // script as given; its top-level code runs once to define the functions.
                engine.ExecuteFile(pythonFileSpec);
            }
            catch (PythonSyntaxErrorException exception)
            {
                PtxUtils.ErrorUtils.LogException(exception);
                string msg = string.Format("{0} had a problem parsing this file: {1}", @"IronPython", "\r\n" + pythonFileSpec) + "\r\n\r\n" + string.Format("{0} returned this error message: {1}", @"IronPython", "\r\n" + exception.Message);
                string msgloc = string.Format(Localizer.Str("{0} had a problem parsing this file: {1}"), @"IronPython", "\r\n" + pythonFileSpec) + "\r\n\r\n" + string.Format(Localizer.Str("{0} returned this error message: {1}"), @"IronPython", "\r\n" + exception.Message);
                UI.TestableMessageBox(msg, msgloc, Localizer.Str("Python Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);

                // On a parse or import failure the user is shown the message and nothing is
                // called; returnVariables stays unchanged.
                return false;
            }
            catch (PythonImportErrorException exception)
            {
                PtxUtils.ErrorUtils.LogException(exception);
                string msg = string.Format("{0} had a problem importing this file: {1}", @"IronPython", "\r\n" + pythonFileSpec) + "\r\n\r\n" + string.Format("{0} returned this error message: {1}", @"IronPython", "\r\n" + exception.Message);
                string msgloc = string.Format(Localizer.Str("{0} had a problem importing this file: {1}"), @"IronPython", "\r\n" + pythonFileSpec) + "\r\n\r\n" + string.Format(Localizer.Str("{0} returned this error message: {1}"), @"IronPython", "\r\n" + exception.Message);
                UI.TestableMessageBox(msg, msgloc, Localizer.Str("Python Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);

                return false;
            }

            // Snapshot of the globals the script defined, taken before any caller values are
            // added.
            foreach (var global in engine.Globals)
                globals.Add(global.Key, global.Value);

            //Engine must be reset prior to each run or will crash on second time.
            ResetEnginesUserVals(engine, globals);

            // call Python function
            try
            {
                // They need to exist in advance in order to be filled in, and the filled ones are the key.
                foreach (var variable in variables)
                    engine.Globals.Add(variable.Key, variable.Value);
                // Each return name is seeded with an empty string so the script can assign it as a
                // global; a key already defined by the script or passed in variables makes Add
                // throw, which the catch below reports.
                foreach (var variable in returnVariables)
                    engine.Globals.Add(variable.Key, "");
                // The function is called with no arguments; inputs and outputs travel only through
                // globals.
                engine.Evaluate(functionName + "()");
            }
            catch (Exception exception)
            {
                PtxUtils.ErrorUtils.LogException(exception);
                // The message appends ".ironPython.py" to a path that already holds the full file
                // name.
                string msg = string.Format("Error encountered running {0}:" + Environment.NewLine + "Called Function = {1}" + Environment.NewLine + "Error returned = {2}", (pythonFileSpec + ".ironPython.py"), functionName, exception.Message);
                string msgloc = string.Format(Localizer.Str("Error encountered running {0}:") + Environment.NewLine + Localizer.Str("Called Function = {1}") + Environment.NewLine + Localizer.Str("Error returned = {2}"), (pythonFileSpec + ".ironPython.py"), functionName, exception.Message);
                UI.TestableMessageBox(msg, msgloc, Localizer.Str("Python Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            // Reconstruct the globals var to avoid poiting into a non-existent environment.
            var retDictionary = new Dictionary<string, string>();
            // They need to exist in advance in order to be filled in, and the filled ones are the key.
            foreach (var variable in returnVariables)
            {
                // Throws if the script removed the name, which is not inside the try above; a value
                // the script set to None comes back as an empty string.
                var val = engine.Globals[variable.Key];
                retDictionary.Add(variable.Key, Convert.ToString(val));
            }
            // The caller's dictionary is replaced, not updated, so only the requested keys come
            // back, each as a string.
            returnVariables = retDictionary;
            return true;
        }

        /// <summary>
        /// Rewrites the script into the temp folder under the same file name; returns the original
        /// path if it cannot be read or written.
        /// </summary>
        private static string FixForIronPython(string pythonFile)
        {
            string encoding = ScanFileForEncoding(pythonFile);
            // No declaration or "utf-8" both map to code page 65001.
            if (encoding.Equals("utf-8", StringComparison.OrdinalIgnoreCase) || encoding == "")
                encoding = "65001"; // Ext Notes doesn't specify, and it reads fine with 65001 encoding

            // A declared name that is not a number is passed to ParseInteger as is; the result
            // depends on that parser.
            StringEncoder myEncoder = StringEncoders.GetEncoder(ParseUtilities.ParseInteger(encoding));
            string readFile;
            if (FileUtilities.MyReadFile(pythonFile, out readFile, myEncoder))
            {
                var reInitializeModule = new Regex("if\\s+__name__\\s*==\\s*'__main__'");
                // Splits on the platform line ending or on a bare LF.
                var lines = readFile.Split(new[] { Environment.NewLine, "\n" }, StringSplitOptions.None);
                // Starts at 1, so the first line is never rewritten.
                for (int i = 1; i <= lines.GetUpperBound(0); i++)
                {
                    var line = lines[i];
                    // Comments out "import string" lines.
                    if (line.StartsWith("import string", System.StringComparison.OrdinalIgnoreCase))
                        lines[i] = "#" + line;
                    else if (reInitializeModule.Match(line).Success)
                        lines[i] = "def DoNotExecute():";
                }
                // Lines are rejoined with CRLF whatever the source used.
                string newFile = string.Join(Environment.NewLine, lines);
                
                // Two scripts with the same file name share one temp path, so the later write
                // replaces the earlier.
                var newPythonFile = Path.Combine(Path.GetTempPath(), Path.GetFileName(pythonFile));

                if (FileUtils.WriteTextToFile(newFile, newPythonFile, myEncoder))
                    return newPythonFile;
                else
                    return pythonFile;
            }
            return pythonFile;
        }

        /// <summary>
        /// The declaration is looked for in text read with File.ReadAllText's own encoding
        /// detection, before the declared encoding is known.
        /// </summary>
        private static string ScanFileForEncoding(string fileSpec)
        {
            var file = File.ReadAllText(fileSpec);
            return ScanTextForEncoding(file);
        }

        private static string ScanTextForEncoding(string text)
        {
            // Matches only the exact form "#! coding:" followed by whitespace; "# -*- coding"
            // style declarations are not seen.
            Match match = Regex.Match(text, @"#! coding:\s+(\S*)");
            // A failed match still has two groups with an empty second one, so this branch is not
            // reached and a missing declaration yields an empty string through the return below.
            if (match.Groups.Count <= 1)
                return string.Empty;

            return match.Groups[1].Value;
        }
    }
}
