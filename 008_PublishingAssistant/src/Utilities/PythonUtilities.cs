using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using IronPython.Hosting;
using IronPython.Runtime.Exceptions;
using PtxUtils;
using System.IO;
using Paratext.Data;
using Paratext.Data.Encodings;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	public static class PythonUtilities
	{
		private static void ResetEnginesUserVals(PythonEngine engine, Dictionary<string, object> globals)
		{
			// Globals are cleared and filled again from the snapshot, so only names defined by the
			// file stay before the caller's variables are added.
			engine.Globals.Clear();
			foreach (var kvp in globals)
			{
				engine.Globals.Add(kvp.Key, kvp.Value);
			}
		}

		/// <returns>True if success, false if something bad happened; any problems will have been already reported.</returns>
		public static bool Run(string pythonFileSpec, string functionName, Dictionary<string, string> variables,
			ref Dictionary<string, string> returnVariables)
		{
			pythonFileSpec = FixForIronPython(Path.Combine(PathUtilities.AppPath, pythonFileSpec));

			var code = new PythonEngine();

			var origGlobs = new Dictionary<string, object>();
			try
			{
				code.ExecuteFile(pythonFileSpec);
			}
			catch (PythonSyntaxErrorException e)
			{
				ErrorUtils.LogException(e);
				string msgEn = string.Format("{0} had a problem parsing this file: {1}", "IronPython", "\r\n" + pythonFileSpec)
						+ "\r\n\r\n" + string.Format("{0} returned this error message: {1}", "IronPython", "\r\n" + e.Message);
				string msgLoc = string.Format(NetLoc.Localizer.Str("{0} had a problem parsing this file: {1}"),
							"IronPython", "\r\n" + pythonFileSpec)
						+ "\r\n\r\n" + string.Format(NetLoc.Localizer.Str("{0} returned this error message: {1}"),
							"IronPython", "\r\n" + e.Message);
				UI.TestableMessageBox(msgEn,
					msgLoc,
					NetLoc.Localizer.Str("Python Error"),
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
			catch (PythonImportErrorException e)
			{
				ErrorUtils.LogException(e);
				string msgEn = string.Format("{0} had a problem importing this file: {1}", "IronPython", "\r\n" + pythonFileSpec)
						+ "\r\n\r\n" + string.Format("{0} returned this error message: {1}", "IronPython", "\r\n" + e.Message);
				string msgLoc = string.Format(NetLoc.Localizer.Str("{0} had a problem importing this file: {1}"),
							"IronPython", "\r\n" + pythonFileSpec)
						+ "\r\n\r\n" + string.Format(NetLoc.Localizer.Str("{0} returned this error message: {1}"),
							"IronPython", "\r\n" + e.Message);
				UI.TestableMessageBox(msgEn,
					msgLoc,
					NetLoc.Localizer.Str("Python Error"),
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
			foreach (var kvp in code.Globals)
			{
				origGlobs.Add(kvp.Key, kvp.Value);
			}
			ResetEnginesUserVals(code, origGlobs);
			try
			{
				foreach (var kvp in variables)
				{
					code.Globals.Add(kvp.Key, kvp.Value);
				}

				// Each return variable is first set to "". After the call, its final value is read
				// back with Convert.ToString(). A global set to None is read back as "".
				foreach (var kvp in returnVariables)
				{
					code.Globals.Add(kvp.Key, "");
				}

				// functionName is run as Python source with no arguments, so it must be the name
				// of a function defined in the file.
				code.Evaluate(functionName + "()");
			} catch (Exception ex)
			{
				ErrorUtils.LogException(ex);
				string s = string.Format("Error encountered running {0}.ironPython.py!" + Environment.NewLine + 
					"Called Function = {1}" + Environment.NewLine +
					"Error returned = {2}", pythonFileSpec, functionName, ex.Message);
				Trace.TraceInformation("~~~ {0}", s);
				MessageBox.Show(s,
					"Python Error",
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			Dictionary<string, string> newVariables = new Dictionary<string, string>();
			foreach (var kvp in returnVariables)
			{
				object o = code.Globals[kvp.Key];
				newVariables.Add(kvp.Key, Convert.ToString(o));
			}
			returnVariables = newVariables;
			return true;
		}


		/// <summary>
		/// Returns the full path to a suitably-encoded version of the source python macros file and it's in the material expected by IronPython: ANSI
		/// encoding, and it does not directly try to activate code that is supposed to execute only when the file is run by itself from the command line.
		/// To make this adjustment, we have to read all of the text and change the encoding, comment out any statements of the form 'import strings',
		/// and change the 'if __name__ == '__main__':' statement to make the __main__ condition unreachable.
		/// The returned file may well be a temp file, in which case its purpose is to be an input file for IronPython.
		/// </summary>
		static string FixForIronPython(string pythonFile)
		{
			string id = ScanFileForEncoding(pythonFile);
			// A missing coding line, or one that names utf-8, is read as code page 65001. Any
			// other value must be a numeric code page for ParseInteger.
			if (id.Equals("utf-8", StringComparison.OrdinalIgnoreCase) || id == "")
				id = "65001"; // just treat utf-8 as Unicode. It apparently preserves things appropriately.
							  // Don't ask anyone to pass in an Encoding parameter to this method, because if AnsiPages.py is perfectly coded, this method would work all by itself.
							  // If you introduce a regression here, figure it out in code, not by passing in an Encoding parameter.
			StringEncoder encoder = StringEncoders.GetEncoder(ParseUtilities.ParseInteger(id));
			string text;
            if (FileUtilities.MyReadFile(pythonFile, out text, encoder))
            {
                var mainRegex = new Regex(@"if\s+__name__\s*==\s*'__main__'");
                // The loop starts at index 1, so the first line, which may hold the coding line,
                // is never changed.
                var lines = text.Split(new[] { Environment.NewLine, Environment.NewLine }, StringSplitOptions.None);
                for (int i = 1; i <= lines.GetUpperBound(0); i++)
                {
                    var line = lines[i];
                    // The match is a prefix match, so "import strings" and similar lines are also
                    // commented out.
                    if (line.StartsWith("import string", StringComparison.OrdinalIgnoreCase))
                        lines[i] = "#" + line;
                    else if (mainRegex.Match(line).Success)
                        lines[i] = "def DoNotExecute():";
                }

                string newText = string.Join(Environment.NewLine, lines);
                // The rewritten copy goes to the temp folder under the same file name, so runs of
                // files with the same name overwrite each other's copy.
                string fixedInputFile = Path.Combine(Path.GetTempPath(), Path.GetFileName(pythonFile));

                if (FileUtils.WriteTextToFile(newText, fixedInputFile, encoder))
                {
                    System.Windows.Forms.Application.DoEvents();
                    return fixedInputFile;
                }
                return pythonFile;
            }
            return pythonFile;
        }

		/// <summary>
		/// This method tells you what encoding was asked for by the first line if the text contains an encoding like this:
		/// # coding: utf-8
		/// </summary>
		private static string ScanFileForEncoding(string fileSpec)
		{
			string text = System.IO.File.ReadAllText(fileSpec);
			return ScanTextForEncoding(text);
		}

		private static string ScanTextForEncoding(string text)
		{
			// Only a "#! coding:" line is detected, anywhere in the text. If it is not found, ""
			// is returned.
			Match globMatch = Regex.Match(text, "#! coding:\\s+(\\S*)");
			if (globMatch.Groups.Count <= 1)
			{
				return "";
			}
			return globMatch.Groups[1].Value;
		}
	}
}
