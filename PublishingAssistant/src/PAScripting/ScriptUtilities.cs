using System;
using Paratext.Data;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAScripting
{
	public class ScriptUtilities
	{
		public static Dictionary<string, string> GetAbbreviations(ScrText project)
		{
			var abrvRetriever = BookNames.Get(project);
			var bookNames = abrvRetriever.GetBookNames();
			var abbrDict = new Dictionary<string, string>();
			foreach (var bookInfo in bookNames)
			{
				// A book code seen twice keeps its first abbreviation.
				abbrDict.AddIfNotExists(bookInfo.BookCode, bookInfo.Abbreviation);
			}
			return abbrDict;
		}

		public static void ThrowInvalidPADataException(string message, params string[] interpolations)
		{
			//It's important to keep the message pattern intact before localization.
			string integralMsg = string.Format(message, interpolations);
			string usrMsg = Localizer.Str(message);
			usrMsg = string.Format(usrMsg, interpolations);
			throw new InvalidPADataException(integralMsg, usrMsg);
		}
	}

	/// <summary>
	/// For some reason, Console.SetOut(RichTextBox) throws an ExternalException "Requested access codes in not available."
	/// Creating a custom class that derives from TextWriter, and manually appending lines seems to work without error.
	/// </summary>
	public class RichTextBoxWriter : TextWriter
	{
		private readonly RichTextBox textBox;
		public override System.Text.Encoding Encoding { get; }

		public RichTextBoxWriter(RichTextBox textBox, System.Text.Encoding encoding)
		{
			this.textBox = textBox;
			Encoding = encoding;
		}

		/// <summary>
		/// Each character rewrites the whole Text property, so long output grows slower with every
		/// write.
		/// </summary>
		public override void Write(char c)
		{
			textBox.Text += c;
		}

		public override void WriteLine(string s)
		{
			textBox.Text += s + Environment.NewLine;
		}
	}
}
