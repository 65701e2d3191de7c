using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace PublishingAssistant
{
	using InDesign;
	using JetBrains.Annotations;
	using PublishingAssistant.Utilities;
	using System.Windows.Forms;


	[UsedImplicitly]
	public static class PALogging
	{
		private static bool initialized = false;
		private static bool comparing = false;
		private static bool writing = false;
		private static string writeName;
		private static List<string> compareData;
		private static double lastValue;

		/// <summary>
		/// Frame 1 is the caller, because frame 0 is this method. Source line numbers come out as 0
		/// when no debug symbols are available.
		/// </summary>
		[UsedImplicitly]
		public static void LogLine()
		{
			StackTrace CallStack = new StackTrace(true);
			var sf = CallStack.GetFrame(1);

			File.AppendAllText(@"m:\temp\PALog.txt", DateTime.Now + " " + sf.GetMethod().DeclaringType.FullName + "." + sf.GetMethod().Name + " " + sf.GetFileLineNumber() + "\r\n");
		}

		/// <summary>
		/// PALogging.LogLine("nameofMethod","variable",value)
		///   The intention is that you can copy the method name or variable name right from the method.
		/// You can name all of your logs "typeHere" and dump the entire method onto it.
		/// You can do a LogLine at the end of the typedhere to log their order in
		/// </summary>
		/// <param name="lineName"></param>
		/// <param name="variableName"></param>
		/// <param name="lineValue"></param>
		[UsedImplicitly]
		public static void LogLine(string lineName, string variableName, object lineValue)
		{
			// The first call opens the settings dialog, so the first logged line blocks until the
			// user closes it.
			if (!initialized) { Init(); }

			string result = lineName + " " + variableName + " ";

			if (lineValue is string) result += lineValue; else result += PADebug.PrintLine(lineValue);

			// escape new lines so it doesn't throw off my comparisons
			result = result.Replace("\r", "\\R").Replace("\n", "\\N");
			// Type names are unified so that traces from runs using either name still compare
			// equal.
			result = result.Replace("ClsColumn", "PAColumn");

			if (writing)
				File.AppendAllText(writeName, result + "\r\n");

			if (comparing)
			{
				// A trace longer than the compare file, or any differing line, throws at the call
				// where the two runs diverge. Each matched line is consumed.
				if (compareData.Count == 0)
					throw new ArgumentException();

				var compare = compareData[0];
				if (compare != result)
					throw new ArgumentException();
				compareData.RemoveAt(0);
			}
			
		}

		[UsedImplicitly]
		static void CheckValue()
		{
			// an example of checking values in the ID app.
			var tf = 3;
			IDTextFrame inDesignTextFrame = new IDTextFrame(((InDesign.Page)((InDesign.Document)PAGlobal.IDApp.Documents.FirstItem()).Pages.FirstItem()).TextFrames[tf], false);
			
			var wordSpacing =
			 (inDesignTextFrame.Paragraphs[10] as Paragraph).DesiredWordSpacing;
			if (wordSpacing != lastValue)
			{
				lastValue = wordSpacing;
			}
		}

		/// <summary>
		/// Defaults are write on and compare off. The compare file is read in full before logging
		/// starts. The write file is deleted so each session starts a fresh trace.
		/// </summary>
		static void Init()
		{
			using (var f = new PALoggingForm())
			{
				f.cbCompare.Checked = false;
				f.cbWrite.Checked = true;
				f.tbCompareName.Text = @"m:\temp\PALog.0.txt";
				f.tbWriteName.Text = @"m:\temp\PALog.txt";
				f.WindowState = FormWindowState.Maximized;
				f.ShowDialog();
				comparing = f.cbCompare.Checked;
				writing = f.cbWrite.Checked;
				var compareName = f.tbCompareName.Text;
				writeName = f.tbWriteName.Text;

				if (comparing)
				{
					compareData = File.ReadAllLines(compareName).ToList();
				}
				if (writing)
				{
					File.Delete(writeName);
				}

				initialized = true;
			}
		}
	}
}
