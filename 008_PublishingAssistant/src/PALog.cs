/*
 * Static collector of error and warning messages. Init resets both counts and creates the buffer,
 * so it must run before Error or Warning. Result reports success only when both counts are zero,
 * together with every message in arrival order. Progress is separate: while
 * TestingOptions.DoLogging is set, it appends one escaped line per call to a fixed trace file.
 */
using System;
using System.IO;
using System.Text;

namespace PublishingAssistant
{
	public static class PALog
	{

		public static int Errors;
		public static int Warnings;
		private static StringBuilder result;

		public static void Init()
		{
			Errors = 0;
			Warnings = 0;
			result = new StringBuilder();
		}

		public static void Error(string message)
		{
			Errors++;
			result.Append("ERROR!!: " + message + "\r\n\r\n");
		}

		public static void Warning(string message)
		{
			Warnings++;
			result.Append("Warning!: " + message + "\r\n\r\n");
		}
		public static Tuple<bool,string> Result()
		{ 
			return new Tuple<bool, string>(Errors == 0 && Warnings == 0, result.ToString());
		}

		public static void Progress(string method, string variable, string value)
		{
			if (TestingOptions.DoLogging)
			{

				StringBuilder builder = new StringBuilder();

				// Escaped so each value stays on one line. Non-ASCII characters become decimal
				// references, e.g. U+00E9 is written as "&#233;".
				foreach (var c in value)
				{
					if (c == '\r')
					{
						builder.Append(@"\R");
					}
					else if (c == '\n')
					{
						builder.Append(@"\N");
					}
					else if (c > 8000)
					{
						builder.Append("&#" + (int)c + ";");
					}
					else if (c == 160)
					{
						builder.Append("&#160;");
					}
					else if (c > 127)
					{
						builder.Append("&#" + (int)c + ";");
					}
					else
					{
						builder.Append(c);
					}

				}

				// Each call writes one "method.variable = value" line.
				File.AppendAllText(@"M:\Temp\LogC.txt", method + "." + variable + " = " + builder + "\r\n");
			}
		}
	}
}
