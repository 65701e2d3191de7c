// Replacement of outside code: a project's typing corrections, written from the caller in this repo
// (005 HtmlScrDataGridView: scrText.AutoCorrect.AutoCorrect(text, selStart, out newText, out newSelStart)).
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Paratext.Data
{
	/// <summary>
	/// Corrections made as the user types, from AutoCorrect.txt in the project folder: one "typed-->correction"
	/// rule a line.
	/// </summary>
	public class AutoCorrectRules
	{
		public const string FileName = "AutoCorrect.txt";
		private readonly List<KeyValuePair<string, string>> rules = new List<KeyValuePair<string, string>>();

		public AutoCorrectRules(string path)
		{
			if (!File.Exists(path))
				return;
			foreach (string line in File.ReadAllLines(path))
			{
				int arrow = line.IndexOf("-->", System.StringComparison.Ordinal);
				if (arrow > 0)
					rules.Add(new KeyValuePair<string, string>(line.Substring(0, arrow), line.Substring(arrow + 3)));
			}
		}

		/// <summary>
		/// When the text just before the insertion point ends with a rule's typed text (the longest that fits), puts
		/// the correction in its place and moves the insertion point after it; false when no rule applies.
		/// </summary>
		public bool AutoCorrect(string text, int selStart, out string newText, out int newSelStart)
		{
			newText = text;
			newSelStart = selStart;
			if (text == null || selStart <= 0 || selStart > text.Length)
				return false;
			string before = text.Substring(0, selStart);
			var rule = rules.Where(r => before.EndsWith(r.Key, System.StringComparison.Ordinal)).OrderByDescending(r => r.Key.Length).FirstOrDefault();
			if (rule.Key == null)
				return false;
			newText = before.Substring(0, before.Length - rule.Key.Length) + rule.Value + text.Substring(selStart);
			newSelStart = selStart - rule.Key.Length + rule.Value.Length;
			return true;
		}
	}
}
