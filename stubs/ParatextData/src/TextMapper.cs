// Replacement of outside code: changes tables (find/replace rules kept in a text file) and the mapper that
// applies them, written from the callers in this repo (TextMapper.ReadMap/MapText/errorsEncountered, RegexReplacement).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace Paratext.Data
{
	/// <summary>One rule: a regular expression and what its matches become.</summary>
	public class RegexReplacement
	{
		public RegexReplacement(string pattern, string replacement)
		{
			Regex = new Regex(pattern, RegexOptions.CultureInvariant);
			Replacement = replacement;
		}

		public Regex Regex { get; }

		/// <summary>The replacement in .NET form ("\1" in the file becomes "${1}").</summary>
		public string Replacement { get; }

		public string Apply(string text) => Regex.Replace(text, Replacement);

		public override string ToString() => Regex + " > " + Replacement;
	}

	/// <summary>
	/// Reads changes files and applies them. A changes file has one rule a line: "find" &gt; "replace", each
	/// quoted with " or '; find is a regular expression, and \1..\9 in replace stand for its groups. Blank
	/// lines and lines starting with # are skipped, and so is anything after the rule.
	/// </summary>
	public class TextMapper
	{
		private static readonly Regex rule = new Regex(
			@"^\s*(?<q1>[""'])(?<find>(?:\\.|(?!\k<q1>).)*)\k<q1>\s*>\s*(?<q2>[""'])(?<replace>(?:\\.|(?!\k<q2>).)*)\k<q2>",
			RegexOptions.CultureInvariant);

		public TextMapper()
		{
		}

		/// <param name="python2Point4">the file's rules are of the older (Python 2.4 script) form: read the same way here</param>
		public TextMapper(bool python2Point4)
		{
		}

		/// <summary>Set when a line of the last file read was not a rule or not a valid regular expression.</summary>
		public bool errorsEncountered;

		/// <summary>The rules of a changes file, in order; bad lines are left out and set errorsEncountered.</summary>
		public List<RegexReplacement> ReadMap(string path, Encoding encoding)
		{
			var rules = new List<RegexReplacement>();
			foreach (string line in File.ReadAllLines(path, encoding))
			{
				if (string.IsNullOrWhiteSpace(line) || line.TrimStart().StartsWith("#", StringComparison.Ordinal))
					continue;
				var match = rule.Match(line);
				if (!match.Success)
				{
					errorsEncountered = true;
					continue;
				}
				try
				{
					string replacement = Regex.Replace(match.Groups["replace"].Value.Replace("$", "$$"), @"\\(\d)", "${$1}");
					rules.Add(new RegexReplacement(match.Groups["find"].Value, Unescape(replacement)));
				}
				catch (ArgumentException)
				{
					errorsEncountered = true;
				}
			}
			return rules;
		}

		/// <summary>\n, \t and escaped quotes and backslashes in a replacement.</summary>
		private static string Unescape(string replacement)
		{
			return Regex.Replace(replacement, @"\\([ntr\\""'])", m =>
			{
				switch (m.Groups[1].Value)
				{
					case "n": return "\n";
					case "t": return "\t";
					case "r": return "\r";
					default: return m.Groups[1].Value;
				}
			});
		}

		/// <summary>Applies the rules one after the other.</summary>
		public string MapText(List<RegexReplacement> rules, string text)
		{
			foreach (var replacement in rules)
				text = replacement.Apply(text);
			return text;
		}
	}
}
