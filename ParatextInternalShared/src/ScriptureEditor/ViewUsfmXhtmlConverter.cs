// Stand-in for the host program's view transforms: USFM to USX to plain XHTML and back, no rendering.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using Paratext.Data;
using SIL.Scripture;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Converts USFM to the XHTML a view shows and back. Stand-in for the host's transforms: USFM becomes USX,
	/// and USX becomes plain XHTML (a paragraph per paragraph marker, spans for verses, character styles and
	/// notes, classes "usfm_[marker]" with "usfmopen" or "usfmclosed"; what is not shown is kept in "usfm:"
	/// comments). The Unformatted view shows the USFM itself, a line per line.
	/// </summary>
	public class ViewUsfmXhtmlConverter : UsfmXhtmlConverter
	{
		/// <summary>
		/// Tags that open no element. XhtmlToUsfm skips them without pushing a closing, because
		/// they have no end tag that would pop it; a pushed entry would leave the stack out of step
		/// with the enclosing elements.
		/// </summary>
		private static readonly HashSet<string> emptyTags = new HashSet<string> { "br", "img", "hr", "input", "meta", "link", "wbr" };

		/// <summary>The parameters the transform gets (fonts, direction, note callers, messages).</summary>
		protected readonly Dictionary<string, object> xslParams = new Dictionary<string, object>();

		/// <summary>
		/// Chooses how text is shown: ShowsMarkers, whitespace handling, CSS, and whether the view
		/// can be converted back.
		/// </summary>
		private readonly ScriptureView view;
		/// <summary>
		/// Used by the tokenizer to tell paragraph, character, note and other markers apart.
		/// </summary>
		private readonly ScrStylesheet scrStylesheet;

		/// <summary>
		/// Stores the display options in xslParams, which GetCss reads later. "fontSize" must stay
		/// a float and "rightToLeft" a bool, or GetCss falls back or fails on its cast. A null
		/// annotationSources list becomes an empty one.
		/// </summary>
		public ViewUsfmXhtmlConverter(ScriptureView view, List<AnnotationSource> annotationSources, ShowNotes showNotes, ScrText scrText,
			VerseRef vRef, ScrStylesheet scrStylesheet, ScrVers versification, string defaultFont, string defaultFontFeature, string defaultHtmlLang,
			float defaultFontSize, string scrTextDirectory, string settingsDirectory, string footnoteCallers, string crossReferenceCallers,
			bool rightToLeft, bool vertical)
		{
			this.view = view;
			this.scrStylesheet = scrStylesheet;
			AnnotationSources = annotationSources ?? new List<AnnotationSource>();
			ShowNotes = showNotes;
			xslParams["font"] = defaultFont;
			xslParams["fontFeatures"] = defaultFontFeature;
			xslParams["lang"] = defaultHtmlLang;
			xslParams["fontSize"] = defaultFontSize;
			xslParams["footnoteCallers"] = footnoteCallers;
			xslParams["crossReferenceCallers"] = crossReferenceCallers;
			xslParams["rightToLeft"] = rightToLeft;
			xslParams["vertical"] = vertical;
			xslParams["book"] = vRef.Book;
		}

		public List<AnnotationSource> AnnotationSources { get; }

		public ShowNotes ShowNotes { get; }

		public virtual bool Reversible => view.XsltReverse != null;

		public event EventHandler<AnnotationsMappedEventArgs> AnnotationsMapped;

		public XmlDocument LastUsx { get; set; }

		public Dictionary<string, Annotation> LastAnnotationsMap { get; set; }

		/// <summary>
		/// The USFM is taken through ToString, so null gives "". It is parsed to USX, a copy is
		/// optionally given to the caller, and the USX and the map are recorded. The result is
		/// either the USFM lines or the rendered USX.
		/// </summary>
		public string UsfmToXhtml(object usfm, XmlDocument convertedUsx = null, Dictionary<string, Annotation> annotationsMap = null)
		{
			string usfmText = usfm?.ToString() ?? "";
			XmlDocument usx = ConvertUsfmToUsx(usfmText);
			if (convertedUsx != null)
			{
				// The caller's document is emptied first so it holds only the new root. ImportNode
				// is needed because the nodes belong to the other document.
				convertedUsx.RemoveAll();
				convertedUsx.AppendChild(convertedUsx.ImportNode(usx.DocumentElement, true));
			}
			LastUsx = usx;
			LastAnnotationsMap = annotationsMap;
			// AnnotationsMapped is raised only when a map was passed in.
			if (annotationsMap != null)
				AnnotationsMapped?.Invoke(this, new AnnotationsMappedEventArgs(annotationsMap));

			// Unformatted view: each line becomes its own encoded div, e.g. "\v 1 a<b\n\v 2" gives
			// "<div>\v 1 a&lt;b</div><div>\v 2</div>".
			if (view.ShowsMarkers)
				return string.Concat(usfmText.Split(new[] { "\r\n", "\n" }, StringSplitOptions.None)
					.Select(line => "<div>" + WebUtility.HtmlEncode(line) + "</div>"));
			var xhtml = new StringBuilder();
			foreach (XmlNode node in usx.DocumentElement.ChildNodes)
				AppendXhtml(node, xhtml, false);
			return xhtml.ToString();
		}

		public object XhtmlToUsfm(string xhtml, object existingUsfm)
		{
			int bodyStart = xhtml.IndexOf("<body", StringComparison.OrdinalIgnoreCase);
			if (bodyStart >= 0)
			{
				// Moves past the '>' of the body tag. Without a "</body>" after that point,
				// everything to the end of the string is kept.
				bodyStart = xhtml.IndexOf('>', bodyStart) + 1;
				int bodyEnd = xhtml.LastIndexOf("</body>", StringComparison.OrdinalIgnoreCase);
				xhtml = xhtml.Substring(bodyStart, (bodyEnd < bodyStart ? xhtml.Length : bodyEnd) - bodyStart);
			}

			var usfm = new StringBuilder();
			var closings = new Stack<string>();
			// Group 1 is comment text, 2 the end-tag slash, 3 the tag name, 4 the attributes and 5
			// a self-closing slash; any other match is a run of text.
			foreach (Match part in Regex.Matches(xhtml, @"<!--(.*?)-->|<(/?)(\w+)([^>]*?)(/?)>|[^<]+", RegexOptions.Singleline))
			{
				if (part.Groups[1].Success)
				{
					// Only "usfm:" comments carry USFM. A leading line break becomes a space only
					// when the USFM so far does not end in white space.
					if (part.Groups[1].Value.StartsWith("usfm:", StringComparison.Ordinal))
						usfm.Append(UsfmHtmlUtilities.ExtractEncodedUsfmComment(part.Groups[1].Value, usfm.Length > 0 && !char.IsWhiteSpace(usfm[usfm.Length - 1])));
				}
				else if (part.Groups[3].Success)
				{
					string tag = part.Groups[3].Value.ToLowerInvariant();
					// An end tag pops what its start tag pushed: "\nd*" for a closed character
					// style, "" otherwise. An end tag with nothing to pop adds nothing.
					if (part.Groups[2].Value == "/")
					{
						if (closings.Count > 0)
							usfm.Append(closings.Pop());
						continue;
					}
					if (emptyTags.Contains(tag) || part.Groups[5].Value == "/")
						continue;
					// Each p or div starts a new USFM line unless white space already ends the
					// output.
					if ((tag == "p" || tag == "div") && usfm.Length > 0 && !char.IsWhiteSpace(usfm[usfm.Length - 1]))
						usfm.Append("\r\n");
					string classes = Regex.Match(part.Groups[4].Value, @"class\s*=\s*""([^""]*)""").Groups[1].Value;
					// The marker comes from the first "usfm_" class. For class "usfm_nd usfmclosed
					// nested", marker is "nd" and prefix is "\+nd": "\+nd " is written and "\+nd*"
					// pushed. For "usfm_v usfmopen verse", "\v " is written and "" pushed.
					string marker = classes.Split(' ').FirstOrDefault(c => c.StartsWith("usfm_", StringComparison.Ordinal))?.Substring(5);
					string prefix = "\\" + (classes.Contains("nested") ? "+" : "") + marker;
					bool open = classes.Contains("usfmopen"), closed = classes.Contains("usfmclosed");
					if (marker != null && (open || closed))
						usfm.Append(prefix).Append(' ');
					closings.Push(marker != null && closed ? prefix + "*" : "");
				}
				else
					usfm.Append(UsfmHtmlUtilities.PostprocessUsfm(WebUtility.HtmlDecode(part.Value)));
			}
			return usfm.ToString();
		}

		public string GetCss(double zoom, IEnumerable<string> fontFamilies)
		{
			var families = (fontFamilies ?? Enumerable.Empty<string>()).Concat(new[] { xslParams["font"] as string })
				.Where(f => !string.IsNullOrEmpty(f)).Select(f => "'" + f + "'");
			// A missing, non-float or non-positive size falls back to 12.
			float fontSize = xslParams["fontSize"] is float size && size > 0 ? size : 12;
			// The given families come first, then the default font, then serif, with empty names
			// dropped. E.g. ["Charis"], font "Gentium", size 14, zoom 1.5 gives "font-family:
			// 'Charis', 'Gentium', serif; font-size: 21pt;", followed by the view's CSS.
			return "body { font-family: " + string.Join(", ", families.Concat(new[] { "serif" })) + "; font-size: " +
				Math.Round(fontSize * zoom, 1).ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt;" +
				((bool)xslParams["rightToLeft"] ? " direction: rtl;" : "") + " }\r\n" + view.Css;
		}

		/// <summary>
		/// The USFM as USX: book, chapter, para, verse, char, note and ms elements; a marker the stylesheet does
		/// not know stays as text.
		/// </summary>
		protected virtual XmlDocument ConvertUsfmToUsx(string usfm)
		{
			var doc = new XmlDocument();
			XmlElement root = doc.CreateElement("usx");
			root.SetAttribute("version", "3.0");
			doc.AppendChild(root);
			XmlElement para = null;
			var open = new Stack<XmlElement>();
			// para is the current paragraph-level element and open holds the char and note
			// elements still open. New content goes into the innermost open element, else the
			// paragraph, else the root.
			XmlElement Container() => open.Count > 0 ? open.Peek() : para ?? root;
			XmlElement Add(XmlElement parent, string name, string style)
			{
				XmlElement element = doc.CreateElement(name);
				element.SetAttribute("style", style);
				parent.AppendChild(element);
				return element;
			}

			foreach (UsfmToken token in UsfmToken.Tokenize(scrStylesheet, usfm, view.Settings.PreserveWhitespace))
			{
				// The "+" of a nested marker is dropped, so "+nd" and its end match the same
				// style.
				string style = token.Marker?.TrimStart('+');
				switch (token.Type)
				{
					case UsfmTokenType.Book:
						open.Clear();
						para = Add(root, "book", style);
						para.SetAttribute("code", token.Data);
						break;
					case UsfmTokenType.Chapter:
						// Book, chapter and paragraph markers clear the open styles, so character
						// styles never span them. After a chapter, para is null and text goes to
						// the root until the next paragraph.
						open.Clear();
						para = null;
						Add(root, "chapter", style).SetAttribute("number", token.Data);
						break;
					case UsfmTokenType.Paragraph:
					case UsfmTokenType.BeginSidebarMarker:
						open.Clear();
						para = Add(root, "para", style);
						break;
					case UsfmTokenType.Verse:
						Add(Container(), "verse", style).SetAttribute("number", token.Data);
						break;
					case UsfmTokenType.Character:
						open.Push(Add(Container(), "char", style));
						break;
					case UsfmTokenType.Note:
						XmlElement note = Add(Container(), "note", style);
						note.SetAttribute("caller", token.Data);
						open.Push(note);
						break;
					case UsfmTokenType.End:
						// "nd*" gives "nd". An end with no open element of that style is ignored.
						// Otherwise the elements opened inside it are closed, the end marker's
						// attributes go on the matched element, and it is closed.
						string endStyle = style.TrimEnd('*');
						if (open.Any(e => e.GetAttribute("style") == endStyle))
						{
							while (open.Peek().GetAttribute("style") != endStyle)
								open.Pop();
							foreach (NamedAttribute attribute in token.Attributes ?? new NamedAttribute[0])
								open.Peek().SetAttribute(attribute.Name.InternalValue, attribute.Value);
							open.Pop();
						}
						break;
					case UsfmTokenType.Milestone:
					case UsfmTokenType.MilestoneEnd:
						XmlElement milestone = Add(Container(), "ms", style);
						foreach (NamedAttribute attribute in token.Attributes ?? new NamedAttribute[0])
							milestone.SetAttribute(attribute.Name.InternalValue, attribute.Value);
						break;
					case UsfmTokenType.Text:
						Container().AppendChild(doc.CreateTextNode(token.Text));
						break;
					default:
						// Other tokens stay in the USX as their USFM text.
						Container().AppendChild(doc.CreateTextNode(token.ToUsfm()));
						break;
				}
			}
			return doc;
		}

		/// <summary>
		/// Attributes the rendering handles itself. Any others, such as a word's attributes, are
		/// kept in a "usfm:" comment so they survive the trip back.
		/// </summary>
		private static readonly string[] usxAttributes = { "style", "code", "number", "caller", "vid", "sid", "eid" };

		/// <summary>
		/// Text is HTML-encoded. Chapter and verse become complete elements without children, and
		/// milestones become comments. Book, para, note and char elements wrap their children.
		/// Inside a char, the nested flag marks inner character styles so XhtmlToUsfm writes "\+".
		/// E.g. chapter 1 gives "&lt;p class=\"usfm_c usfmopen\"&gt;1 &lt;/p&gt;", which converts
		/// back to "\c 1 ".
		/// </summary>
		private static void AppendXhtml(XmlNode node, StringBuilder xhtml, bool nested)
		{
			if (!(node is XmlElement element))
			{
				xhtml.Append(WebUtility.HtmlEncode(node.Value));
				return;
			}
			string style = element.GetAttribute("style");
			string ownAttributes = string.Join(" ", element.Attributes.Cast<XmlAttribute>()
				.Where(a => !usxAttributes.Contains(a.Name)).Select(a => a.Name + "=\"" + a.Value + "\""));
			switch (element.Name)
			{
				case "book":
					xhtml.Append("<p class=\"usfm_" + style + " usfmopen\">" + WebUtility.HtmlEncode(element.GetAttribute("code")) + " ");
					break;
				case "chapter":
					xhtml.Append("<p class=\"usfm_" + style + " usfmopen\">" + WebUtility.HtmlEncode(element.GetAttribute("number")) + " </p>");
					return;
				case "para":
					xhtml.Append("<p class=\"usfm_" + style + " usfmopen\">");
					break;
				case "verse":
					xhtml.Append("<span class=\"usfm_" + style + " usfmopen verse\">" + WebUtility.HtmlEncode(element.GetAttribute("number")) + " </span>");
					return;
				case "note":
					xhtml.Append("<span class=\"usfm_" + style + " usfmclosed note\">" + WebUtility.HtmlEncode(element.GetAttribute("caller")) + " ");
					break;
				case "char":
					xhtml.Append("<span class=\"usfm_" + style + " usfmclosed" + (nested ? " nested" : "") + "\">");
					break;
				case "ms":
					// The whole milestone is kept as USFM, e.g. ms "qt-s" with who="A" gives a
					// comment of "\qt-s |who=\"A\"\*".
					xhtml.Append(UsfmHtmlUtilities.EncodeUsfmComment("\\" + style + (ownAttributes.Length > 0 ? " |" + ownAttributes : "") + "\\*", false));
					return;
			}
			foreach (XmlNode child in element.ChildNodes)
				AppendXhtml(child, xhtml, nested || element.Name == "char");
			// Placed before the closing span, so on the way back the "|attributes" come before the
			// pushed end marker.
			if (element.Name == "char" && ownAttributes.Length > 0)
				xhtml.Append(UsfmHtmlUtilities.EncodeUsfmComment("|" + ownAttributes, false));
			// Note and char close their span; book and para close their paragraph.
			xhtml.Append(element.Name == "note" || element.Name == "char" ? "</span>" : "</p>");
		}
	}
}
