using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using Adaptor;

namespace Paratext.InternalShared.ProjectComments
{
	/// <summary>
	/// Copy and paste in the note editor: pasted HTML keeps only what a note can hold (paragraphs, bold,
	/// italic, spans of a language, links).
	/// </summary>
	public class CommentCopyPasteImplementation : DefaultCopyPasteImplementation
	{
		/// <summary>An HTML or XML tag.</summary>
		public static readonly Regex elementRegex = new Regex("<[^>]*>", RegexOptions.Compiled);

		private static readonly Regex tagRegex = new Regex(@"^<(/?)(\w+)([^>]*?)/?>$", RegexOptions.Compiled);
		private static readonly Regex langRegex = new Regex(@"\blang\s*=\s*[""']([^""']*)[""']", RegexOptions.Compiled | RegexOptions.IgnoreCase);
		private static readonly Regex hrefRegex = new Regex(@"\bhref\s*=\s*[""']([^""']*)[""']", RegexOptions.Compiled | RegexOptions.IgnoreCase);

		/// <summary>Raised after something was pasted.</summary>
		public event EventHandler Pasted;

		public override bool Paste()
		{
			bool pasted = base.Paste();
			if (pasted)
				Pasted?.Invoke(this, EventArgs.Empty);
			return pasted;
		}

		protected override string GetHtml(string insertingText) => ProcessHtml(base.GetHtml(insertingText));

		/// <summary>
		/// The HTML with only the elements a note holds: p, b (for b/strong), i (for i/em), span with a lang, a with
		/// an href; a line break starts a paragraph; other elements are dropped (their text stays). No-break
		/// spaces are written as character references, so the result is XML.
		/// </summary>
		public static string ProcessHtml(string html)
		{
			var result = new StringBuilder();
			var open = new Stack<string>();
			foreach (Match part in Regex.Matches(html ?? "", "<!--.*?-->|<[^>]*>|[^<]+", RegexOptions.Singleline))
			{
				if (!part.Value.StartsWith("<", StringComparison.Ordinal))
				{
					result.Append(part.Value.Replace("&nbsp;", "&#160;"));
					continue;
				}
				var tag = tagRegex.Match(part.Value);
				if (!tag.Success)
					continue;
				string name = tag.Groups[2].Value.ToLowerInvariant();
				if (tag.Groups[1].Value == "/")
				{
					if (open.Count > 0 && (name == "p" || name == "div" || name == "b" || name == "strong" || name == "i" || name == "em" || name == "span" || name == "a"))
						result.Append(open.Pop());
					continue;
				}
				string attributes = tag.Groups[3].Value;
				switch (name)
				{
					case "br":
						result.Append("</p><p>");
						break;
					case "p":
					case "div":
						result.Append("<p>");
						open.Push("</p>");
						break;
					case "b":
					case "strong":
						result.Append("<b>");
						open.Push("</b>");
						break;
					case "i":
					case "em":
						result.Append("<i>");
						open.Push("</i>");
						break;
					case "span":
						var lang = langRegex.Match(attributes);
						result.Append(lang.Success ? "<span lang=\"" + lang.Groups[1].Value + "\">" : "");
						open.Push(lang.Success ? "</span>" : "");
						break;
					case "a":
						var href = hrefRegex.Match(attributes);
						result.Append(href.Success ? "<a href=\"" + href.Groups[1].Value + "\">" : "");
						open.Push(href.Success ? "</a>" : "");
						break;
				}
			}
			while (open.Count > 0)
				result.Append(open.Pop());
			return result.ToString();
		}
	}
}
