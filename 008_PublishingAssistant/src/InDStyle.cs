using System;
using System.Diagnostics;
using System.Text.RegularExpressions;

namespace PublishingAssistant
{
	public class InDStyle
	{
		internal bool used;
		internal string marker;
		public string Definition;

		internal InDStyle(string marker, string definition)
		{
			used = false;
			this.marker = marker;
			// Every definition ends in exactly one CRLF, which MergeProperty relies on when it
			// appends properties.
			Definition = definition.TrimEnd() + "\r\n";
		}

		internal string BasedOn()
		{
			Match m = Regex.Match(Definition, "(?<=<BasedOn:)[^>]+");
			return m.Success ? m.Value : "";
		}

		internal string NextStyle()
		{
			Match m = Regex.Match(Definition, "(?<=<Nextstyle:)[^>]+");
			return m.Success ? m.Value : "";
		}

		internal void MergeProperty(string property, string value, bool newGrep)
		{
			PALog.Progress("MergeProperty", "Property", property);
			PALog.Progress("MergeProperty", "value", value);

			// A "Required" property set to true only marks the style as used and is never written
			// into the definition.
			if ((property.ToLowerInvariant() == "required") && (value.ToLowerInvariant() == "true"))
			{
				used = true;
				return;         // No need to set this up. But mark style as used for InDesign. (We use "Required" for our purposes, as well; but the Required is more than just a marker.)
			}

			string match = "<" + property + ":[^>]*>";
			// These two values remove the property, so the style inherits it instead.
			if ((value == "*none*") || (value == "*default*"))
			{
				Definition = Regex.Replace(Definition, match, "");
				return;
			}

			string newvalue = "<" + property + ":" + value + ">";
			if (Regex.IsMatch(Definition, match))
			{
				if (!newGrep)
				{
					newvalue = newvalue.Replace("\\\\", "\\");
				}
				// A matched value ending in an escaped bracket means the pattern stopped at an
				// escaped ">" rather than the real end of the property.
				if (Regex.Match(Definition, match).Value.EndsWith("\\>", StringComparison.Ordinal))
				{
					Trace.Fail("InDStylesheet4.cs line 190");
				}
				Definition = Regex.Replace(Definition, match, newvalue);
			}
			else
			{
				if (Definition.Contains("="))
					Definition = Definition.Substring(0, Definition.Length - 3) + newvalue + ">\r\n";
				else
					Definition = Definition.Substring(0, Definition.Length - 3) + "=" + newvalue + ">\r\n";
			}
		}

		/// <summary>
		/// InDStyle comparison function for quick sorting
		/// </summary>
		/// <param name="s1">Left side of comparison</param>
		/// <param name="s2">Right side of comparison</param>
		/// <returns>negative if left side &lt; right side, 0 if equal, positive if left side &gt; right side</returns>
		internal static int InDStyleComparison(InDStyle s1, InDStyle s2)
		{
			// Markers starting with "default" sort ahead of all others. Within each group the
			// order is ordinal.
			if (s1.marker.StartsWith("default", StringComparison.Ordinal))
			{
				if (s2.marker.StartsWith("default", StringComparison.Ordinal))
				{
					return string.Compare(s1.marker, s2.marker, StringComparison.Ordinal);
				}
				return -1;
			}

			if (s2.marker.StartsWith("default", StringComparison.Ordinal))
			{
				return 1;
			}

			return string.Compare(s1.marker, s2.marker, StringComparison.Ordinal);
		}

		public InDStyle ShallowCopy()
		{
			return (InDStyle)MemberwiseClone();
		}

		public override string ToString()
		{
			return marker + ((used) ? "  True " : "  False ") + Definition;
		}
	}
}
