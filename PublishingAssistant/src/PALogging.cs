using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// A suspected bug that has to do with concurrent USFM editing in Paratext
	/// </summary>
	public class PASuspectedUserInterference : PAException
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public PASuspectedUserInterference() : base(null, null)
		{
		}

		/// <summary>
		/// This must run on the main UI thread. The exception is written to the log before it goes
		/// to the Paratext error reporter.
		/// </summary>
		public override void ReportToUser()
		{
			Trace.Assert(PtxUtils.Progress.ProgressUtils.OnMainUiThread);
			PtxUtils.ErrorUtils.LogException(this);
			Paratext.Data.ProblemReporter.ErrorReporter.Default.ReportException(this);
		}
	}

	/// <summary>
	/// Logging functions
	/// </summary>
	public static class PALogging
	{
    #region Debugging support

		static bool initialized;
		static bool comparing;
		static bool writing;

		/// <summary>
		/// Write a log entry to a specified file.
		/// </summary>
		public static void LogLine()
		{
			// Frame 1 is the caller of LogLine, so each entry records where it was called from
			// rather than this method.
			StackFrame CallStack = new StackTrace(true).GetFrame(1);
			File.AppendAllText(@"m:\temp\PALog.txt", DateTime.Now + " " + CallStack.GetMethod().DeclaringType.FullName + "." + CallStack.GetMethod().Name + " " + CallStack.GetFileLineNumber() + "\r\n");
		}

		/// <summary>
		/// Handle comparing log files. If the first unmatching log entry has a value of type
		/// double, accept it if abs(logValue - callValue) &lt;= 0.01.
		/// </summary>
		/// <param name="lineName">A string</param>
		/// <param name="variableName">A string</param>
		/// <param name="lineValue">An object which will be converted to a string. Special
		/// processing is done if it is of type double.</param>
		/// <exception cref="ArgumentException">The entry doesn't match the compare file.</exception>
		public static void LogLine(string lineName, string variableName, object lineValue)
		{
			// The first call shows the options dialog, which decides whether to write, to compare,
			// or to do both.
			if (!initialized)
				Init();

			string outLine = lineName + " " + variableName + " ";
			if (lineValue is string)
				outLine += lineValue;
			else
				outLine += PADebug.PrintLine(lineValue);
			// Line breaks are escaped so that each entry stays on one line. The compare file is
			// read back one entry per line.
			outLine = outLine.Replace("\r", "\\R").Replace("\n", "\\N");

			if (writing)
				File.AppendAllText(writeName, outLine + "\r\n");

			if (comparing)
			{
				// An empty queue means this run logged more entries than the compare file holds.
				if (compareData.Count == 0)
					// Ran off the end of the compare file.
					throw new ArgumentException();

				string inLine = compareData[0];
				if (inLine != outLine)
				{
					// Doubles may differ by up to 0.01. The value is taken from between the first
					// "(" and the last character of the stored line. For example, "Double(3.141)"
					// against 3.145 passes.
					if (inLine.Contains("Double") && outLine.Contains("Double"))
					{
						int indx = inLine.IndexOf("(", StringComparison.Ordinal);
						if (Math.Abs(double.Parse(inLine.Substring(indx + 1, inLine.Length - indx - 2)) - (double)lineValue) > .01)
							throw new ArgumentException();
					}
					else
						throw new ArgumentException();
				}

				// Entries are matched strictly in order. Each matched entry is consumed, so the
				// next call compares with the following line.
				compareData.RemoveAt(0);
			}
		}

		static string writeName;
		static List<string> compareData;

		private static void CheckValue()
		{
		}

		private static void Init()
		{
			// The dialog starts with writing on and comparing off. Its final checkbox and path
			// values set the mode for the rest of the session.
			using (PALoggingForm form = new PALoggingForm())
			{
				form.cbCompare.Checked = false;
				form.cbWrite.Checked = true;
				form.tbCompareName.Text = @"m:\temp\PALog.0.txt";
				form.tbWriteName.Text = @"m:\temp\PALog.txt";
				form.WindowState = FormWindowState.Maximized;
				form.PAShowDialog();
				comparing = form.cbCompare.Checked;
				writing = form.cbWrite.Checked;
				string compareName = form.tbCompareName.Text;
				writeName = form.tbWriteName.Text;
				if (comparing)
					compareData = File.ReadAllLines(compareName).ToList();
				// The write file is cleared once per session, so later appends start from an empty
				// log.
				if (writing)
					File.Delete(writeName);
				initialized = true;
			}
    }

    #endregion
  }
}
