using System;
using System.Linq;
using System.Text;
using NetLoc;

namespace PublishingAssistant
{
	public static class PALog
	{
		/// <summary>
		/// These counts and the two builders collect messages only until the next Init. Error and
		/// Warning need Init to have run first, or the builders are null.
		/// </summary>
		public static int Errors;
		public static int Warnings;
		private static StringBuilder englishResult;
		private static StringBuilder localizedResult;

		/// <summary>
		/// Initialize.
		/// </summary>
		public static void Init()
		{
			Errors = 0;
			Warnings = 0;
			englishResult = new StringBuilder();
			localizedResult = new StringBuilder();
		}

		/// <summary>
		/// Store an error.
		/// </summary>
		public static void Error(string englishMessage, string localizedMessage = null)
		{
			Errors++;
			englishResult.Append("ERROR: " + englishMessage + "\r\n\r\n");
			// English and localized messages are collected side by side, in the same order.
			localizedResult.Append(Localizer.Str("ERROR: ") + (localizedMessage ?? englishMessage) + "\r\n\r\n");
		}

		/// <summary>
		/// Store a warning.
		/// </summary>
		public static void Warning(string englishMessage, string localizedMessage = null)
		{
			Warnings++;
			englishResult.Append("Warning: " + englishMessage + "\r\n\r\n");
			localizedResult.Append(Localizer.Str("Warning: ") + (localizedMessage ?? englishMessage) + "\r\n\r\n");
		}

		/// <summary>
		/// Get the results
		/// </summary>
		public static Tuple<bool, string, string> Result()
		{
			// Item1 is true only when nothing was logged. Item2 is the English text, and Item3 is
			// the localized text.
			return new Tuple<bool, string, string>(Errors == 0 && Warnings == 0, englishResult.ToString(), localizedResult.ToString());
		}

		/// <summary>
		/// Log the value of a variable at a certain point in the program.
		/// </summary>
		/// <param name="method">Method name</param>
		/// <param name="variable">Variable name</param>
		/// <param name="value">Value of the variable</param>
		public static void Progress(string method, string variable, string value)
		{
			// This does nothing unless logging is enabled in the testing options.
			if (TestingOptions.DoLogging)
			{
				var sb = new StringBuilder();
				foreach (var c in value)
				{
					switch (c)
					{
						// Maintain Unicode already used in the old logging mechanism in PA.
						case '\r':
							sb.Append(@"\R");
							break;
						case '\n':
							sb.Append(@"\N");
							break;
						default:
							// Any character above 127, including the no-break space (160), is
							// written as a decimal character reference such as "&#233;". This
							// keeps the log plain ASCII.
							if (c > 8000)
								sb.Append("&#" + (int)c + ";");
							else if (c == 160)	// Non-breaking space
								sb.Append("&#160;");
							else if (c > 127)
								sb.Append("&#" + (int)c + ";");
							else
								sb.Append(c);
							break;
					}
				}
				System.IO.File.AppendAllText(@"M:\Temp\LogC.txt", method + "." + variable + " = " + sb + "\r\n");
			}
		}
	}
}
