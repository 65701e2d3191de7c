// Stand-in for the Geckofx embedded browser engine (not served here): a small tolerant HTML parser that
// builds the in-memory node tree of a loaded page, and the escaping used to write it back.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace Gecko
{
	internal static class HtmlParser
	{
		private static readonly HashSet<string> voidElements = new HashSet<string>
			{ "area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "wbr" };

		private static readonly HashSet<string> rawTextElements = new HashSet<string> { "script", "style", "textarea", "title" };

		private static readonly HashSet<string> headElements = new HashSet<string> { "title", "style", "meta", "link", "script", "base" };

		/// <summary>An open element of this kind is closed when the same kind starts again.</summary>
		private static readonly Dictionary<string, string[]> closedBy = new Dictionary<string, string[]>
			{
				{ "li", new[] { "li" } },
				{ "option", new[] { "option" } },
				{ "p", new[] { "p", "div", "ul", "ol", "table", "h1", "h2", "h3", "h4", "h5", "h6" } },
				{ "td", new[] { "td", "th", "tr" } },
				{ "th", new[] { "td", "th", "tr" } },
				{ "tr", new[] { "tr" } },
			};

		internal static bool IsVoid(string localName) => voidElements.Contains(localName);

		/// <summary>Parses a whole page into the document, giving it html, head and body elements.</summary>
		internal static void ParseDocument(GeckoDocument doc, string html)
		{
			var fragment = ParseFragment(doc, html ?? "", null);
			var root = fragment.children.OfType<GeckoElement>().FirstOrDefault(e => e.LocalName == "html");
			if (root == null)
			{
				root = doc.CreateElement("html");
				foreach (var n in fragment.children.ToArray())
					root.AppendChild(n);
			}
			doc.AppendChild(root);
			var head = root.children.OfType<GeckoElement>().FirstOrDefault(e => e.LocalName == "head");
			var body = root.children.OfType<GeckoElement>().FirstOrDefault(e => e.LocalName == "body");
			if (head == null)
				root.InsertBefore(head = doc.CreateElement("head"), root.FirstChild);
			if (body == null)
			{
				body = doc.CreateElement("body");
				bool inHead = true;
				foreach (var n in root.children.ToArray())
				{
					if (n == head)
						continue;
					var e = n as GeckoElement;
					bool isBlank = n is GeckoTextNode t && t.Data.Trim().Length == 0;
					if (inHead && (isBlank || n is GeckoComment || (e != null && headElements.Contains(e.LocalName))))
					{
						if (!isBlank)
							head.AppendChild(n);
						else
							root.RemoveChild(n);
						continue;
					}
					inHead = false;
					body.AppendChild(n);
				}
				root.AppendChild(body);
			}
		}

		/// <summary>Parses markup into a fragment of nodes owned by the document.</summary>
		internal static GeckoDocumentFragment ParseFragment(GeckoDocument doc, string html, string contextElement)
		{
			var fragment = doc.CreateDocumentFragment();
			var open = new List<GeckoNode> { fragment };
			var text = new StringBuilder();
			int i = 0;

			void FlushText()
			{
				if (text.Length > 0)
				{
					open.Last().AppendChild(doc.CreateTextNode(Decode(text.ToString())));
					text.Clear();
				}
			}

			while (i < html.Length)
			{
				char c = html[i];
				if (c != '<' || i + 1 >= html.Length)
				{
					text.Append(c);
					i++;
					continue;
				}
				if (string.CompareOrdinal(html, i, "<!--", 0, 4) == 0)
				{
					FlushText();
					int end = html.IndexOf("-->", i + 4, StringComparison.Ordinal);
					if (end < 0)
						end = html.Length;
					open.Last().AppendChild(doc.CreateComment(html.Substring(i + 4, end - i - 4)));
					i = Math.Min(html.Length, end + 3);
					continue;
				}
				char next = html[i + 1];
				// A doctype is dropped here, so the document gets no doctype child. The engine
				// keeps one as a node of the document.
				if (next == '!' || next == '?')
				{
					FlushText();
					int end = html.IndexOf('>', i);
					i = end < 0 ? html.Length : end + 1;
					continue;
				}
				if (next == '/')
				{
					int end = html.IndexOf('>', i);
					if (end < 0)
					{
						text.Append(html.Substring(i));
						break;
					}
					FlushText();
					string name = html.Substring(i + 2, end - i - 2).Trim().ToLowerInvariant();
					int match = open.FindLastIndex(n => (n as GeckoElement)?.LocalName == name);
					if (match > 0)
						open.RemoveRange(match, open.Count - match);
					i = end + 1;
					continue;
				}
				if (!char.IsLetter(next))
				{
					text.Append(c);
					i++;
					continue;
				}
				FlushText();
				i = ParseStartTag(doc, html, i + 1, out var element, out bool selfClosing);
				string tag = element.LocalName;
				if (closedBy.Count > 0)
				{
					int closing = open.FindLastIndex(n => n is GeckoElement e && closedBy.TryGetValue(e.LocalName, out var by) && by.Contains(tag));
					if (closing > 0 && !open.Skip(closing + 1).OfType<GeckoElement>().Any(e => e.LocalName == "table" || e.LocalName == "ul" || e.LocalName == "ol" || e.LocalName == "select"))
						open.RemoveRange(closing, open.Count - closing);
				}
				// Elements go under the innermost open element as written. A tr placed straight
				// inside a table stays there, whereas the HTML standard's parser wraps it in an
				// implied tbody, so tree paths can differ from the engine's.
				open.Last().AppendChild(element);
				if (rawTextElements.Contains(tag))
				{
					int end = html.IndexOf("</" + tag, i, StringComparison.OrdinalIgnoreCase);
					if (end < 0)
						end = html.Length;
					string raw = html.Substring(i, end - i);
					if (raw.Length > 0)
						element.AppendChild(doc.CreateTextNode(tag == "script" || tag == "style" ? raw : Decode(raw)));
					int close = html.IndexOf('>', end);
					i = close < 0 ? html.Length : close + 1;
				}
				else if (!selfClosing || !IsVoid(tag))
				{
					if (!IsVoid(tag))
						open.Add(element);
				}
			}
			FlushText();
			return fragment;
		}

		private static int ParseStartTag(GeckoDocument doc, string html, int i, out GeckoHtmlElement element, out bool selfClosing)
		{
			int start = i;
			while (i < html.Length && !char.IsWhiteSpace(html[i]) && html[i] != '>' && html[i] != '/')
				i++;
			element = doc.CreateElement(html.Substring(start, i - start));
			selfClosing = false;
			while (i < html.Length)
			{
				while (i < html.Length && (char.IsWhiteSpace(html[i]) || html[i] == '/'))
				{
					selfClosing = html[i] == '/';
					i++;
				}
				if (i >= html.Length)
					break;
				if (html[i] == '>')
					return i + 1;
				selfClosing = false;
				int nameStart = i;
				while (i < html.Length && !char.IsWhiteSpace(html[i]) && html[i] != '=' && html[i] != '>' && html[i] != '/')
					i++;
				string name = html.Substring(nameStart, i - nameStart);
				while (i < html.Length && char.IsWhiteSpace(html[i]))
					i++;
				string value = "";
				if (i < html.Length && html[i] == '=')
				{
					i++;
					while (i < html.Length && char.IsWhiteSpace(html[i]))
						i++;
					if (i < html.Length && (html[i] == '"' || html[i] == '\''))
					{
						char quote = html[i];
						int end = html.IndexOf(quote, i + 1);
						if (end < 0)
							end = html.Length;
						value = html.Substring(i + 1, end - i - 1);
						i = Math.Min(html.Length, end + 1);
					}
					else
					{
						int valueStart = i;
						while (i < html.Length && !char.IsWhiteSpace(html[i]) && html[i] != '>')
							i++;
						value = html.Substring(valueStart, i - valueStart);
					}
				}
				if (name.Length > 0 && !element.HasAttribute(name))
					element.SetAttribute(name, Decode(value));
			}
			return i;
		}

		/// <summary>
		/// Only these six names are known, and a semicolon is always required. The HTML standard
		/// defines over two thousand named references and accepts some without a semicolon.
		/// </summary>
		private static readonly Dictionary<string, string> entities = new Dictionary<string, string>
			{ { "amp", "&" }, { "lt", "<" }, { "gt", ">" }, { "quot", "\"" }, { "apos", "'" }, { "nbsp", "\u00a0" } };

		internal static string Decode(string s)
		{
			if (s.IndexOf('&') < 0)
				return s;
			var sb = new StringBuilder();
			for (int i = 0; i < s.Length; i++)
			{
				int semi = s[i] == '&' ? s.IndexOf(';', i) : -1;
				if (semi > i + 1 && semi - i < 12)
				{
					string name = s.Substring(i + 1, semi - i - 1);
					string decoded = null;
					if (name[0] == '#')
					{
						bool hex = name.Length > 1 && (name[1] == 'x' || name[1] == 'X');
						if (int.TryParse(name.Substring(hex ? 2 : 1), hex ? NumberStyles.HexNumber : NumberStyles.Integer, CultureInfo.InvariantCulture, out int code) && code >= 0 && code <= 0x10FFFF)
							decoded = char.ConvertFromUtf32(code);
					}
					else
						entities.TryGetValue(name, out decoded);
					if (decoded != null)
					{
						sb.Append(decoded);
						i = semi;
						continue;
					}
				}
				sb.Append(s[i]);
			}
			return sb.ToString();
		}

		internal static string Escape(string s, bool attribute)
		{
			var sb = new StringBuilder(s.Length);
			foreach (char c in s)
			{
				switch (c)
				{
					case '&': sb.Append("&amp;"); break;
					case '<': sb.Append(attribute ? "<" : "&lt;"); break;
					case '>': sb.Append(attribute ? ">" : "&gt;"); break;
					case '"': sb.Append(attribute ? "&quot;" : "\""); break;
					case '\u00a0': sb.Append("&nbsp;"); break;
					default: sb.Append(c); break;
				}
			}
			return sb.ToString();
		}
	}
}
