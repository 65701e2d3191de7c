// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace InDesign
{
	/// <summary>
	/// Reads a tagged-text file (or a plain text file) for Place: its text, the paragraph and
	/// character styles that its ParaStyle and CharStyle tags name, and the conditions that its
	/// cConditionalText tags name, the styles that its DefineParaStyle and DefineCharStyle
	/// tags define (with the style each is based on, its size and leading; a paragraph style based on none
	/// takes the size and leading it does not set from the document's text defaults), and the conditions that
	/// its DefineCondition tags define (made as the file is placed, as the host does). Other tags are passed
	/// over. A line that yields no text and names no paragraph style (a header line) is no paragraph.
	/// </summary>
	internal class TaggedText
	{
		private readonly List<Tuple<string, string, string, string>> runs = new List<Tuple<string, string, string, string>>();
		private readonly List<Tuple<bool, string, string, string>> definitions = new List<Tuple<bool, string, string, string>>();
		private readonly List<string> conditions = new List<string>();

		/// <summary>A text file (tagged or plain, or any file that begins as tagged text) is placed as text; any other file is a graphic.</summary>
		internal static bool IsText(string fileName) =>
			new[] { ".txt", ".tag", ".xtg", "" }.Contains(Path.GetExtension(fileName).ToLowerInvariant())
			|| File.Exists(fileName) && Regex.IsMatch(File.ReadAllText(fileName), @"^<(ASCII|UNICODE|ANSI)-\w+>");

		internal static TaggedText Read(string fileName)
		{
			var result = new TaggedText();
			var content = File.ReadAllText(fileName);
			var lines = content.Replace("\r\n", "\n").Replace('\r', '\n').Split('\n').ToList();
			bool tagged = lines.Count > 0 && Regex.IsMatch(lines[0], @"^<(ASCII|UNICODE|ANSI)-\w+>");
			if (tagged)
				lines.RemoveAt(0);
			while (lines.Count > 0 && lines[lines.Count - 1] == "")
				lines.RemoveAt(lines.Count - 1);
			for (int i = 0; i < lines.Count; i++)
			{
				var end = i < lines.Count - 1 ? "\r" : "";
				if (tagged)
					result.ReadTaggedLine(lines[i], end);
				else
					result.runs.Add(Tuple.Create(lines[i] + end, (string)null, (string)null, (string)null));
			}
			return result;
		}

		private void ReadTaggedLine(string line, string end)
		{
			string paraStyle = null, charStyle = null, condition = null;
			var text = new StringBuilder();
			int runsBefore = runs.Count;
			for (int i = 0; i < line.Length; i++)
			{
				char c = line[i];
				if (c == '\\' && i + 1 < line.Length)
				{
					text.Append(line[++i]);
				}
				else if (c == '<')
				{
					int close = TagEnd(line, i);
					var tag = line.Substring(i + 1, close - i - 1);
					i = close;
					if (tag.StartsWith("ParaStyle:"))
						paraStyle = tag.Substring(10);
					else if (tag.StartsWith("CharStyle:"))
					{
						Flush(text, paraStyle, charStyle, condition);
						charStyle = tag.Substring(10) == "" ? null : tag.Substring(10);
					}
					else if (tag.StartsWith("cConditionalText:"))
					{
						Flush(text, paraStyle, charStyle, condition);
						condition = tag.Substring(17) == "" ? null : tag.Substring(17);
					}
					else if (Regex.Match(tag, @"^Define(Para|Char)Style:([^=]*)=(?:.*?<BasedOn:([^>]*)>)?") is var define && define.Success)
						definitions.Add(Tuple.Create(define.Groups[1].Value == "Para", define.Groups[2].Value, define.Groups[3].Success ? define.Groups[3].Value : null, tag));
					else if (tag.StartsWith("DefineCondition:"))
						conditions.Add(tag.Substring(16).Split('=')[0]);
					else if (Regex.IsMatch(tag, @"^0x[0-9A-Fa-f]+$"))
						text.Append(char.ConvertFromUtf32(Convert.ToInt32(tag.Substring(2), 16)));
				}
				else
				{
					text.Append(c);
				}
			}
			if (text.Length > 0 || runs.Count > runsBefore || paraStyle != null)
				text.Append(end);
			Flush(text, paraStyle, charStyle, condition);
		}

		/// <summary>The closing bracket of a tag; tags may hold tags, and escaped brackets.</summary>
		private static int TagEnd(string line, int open)
		{
			int depth = 0;
			for (int i = open; i < line.Length; i++)
			{
				if (line[i] == '\\')
					i++;
				else if (line[i] == '<')
					depth++;
				else if (line[i] == '>' && --depth == 0)
					return i;
			}
			return line.Length - 1;
		}

		private void Flush(StringBuilder text, string paraStyle, string charStyle, string condition)
		{
			if (text.Length > 0)
				runs.Add(Tuple.Create(text.ToString(), paraStyle, charStyle, condition));
			text.Clear();
		}

		internal string Text => string.Concat(runs.Select(r => r.Item1));

		/// <summary>
		/// Writes a story as a tagged-text file (UTF-16, as the host's Unicode form): first the
		/// definitions of the styles it uses, then each paragraph on a line that starts with its
		/// paragraph style, and the character styles of its runs around them.
		/// </summary>
		internal static void Write(Story story, string fileName)
		{
			var result = new StringBuilder();
			var used = new List<ModelObject>();
			foreach (Paragraph paragraph in story.Paragraphs)
			{
				result.Append("<ParaStyle:" + StyleName(paragraph, nameof(Paragraph.AppliedParagraphStyle), used) + ">");
				foreach (var run in story.Runs(paragraph.TextStart, paragraph.TextEnd))
				{
					var text = TextRange.Make<Text>(story, run.Item1, run.Item2);
					var charStyle = StyleName(text, nameof(Paragraph.AppliedCharacterStyle), used);
					var escaped = Regex.Replace(text.ContentText.TrimEnd('\r'), @"[<>\\]", @"\$0");
					if (charStyle != "")
						escaped = "<CharStyle:" + charStyle + ">" + escaped + "<CharStyle:>";
					text.OwnerStory.TryGetFormat(text.TextStart, text.TextLength, nameof(Paragraph.AppliedConditions), out var conditions);
					foreach (var condition in (conditions as object[] ?? new object[0]).OfType<Condition>())
						escaped = "<cConditionalText:" + condition.Name + ">" + escaped + "<cConditionalText:>";
					result.Append(escaped);
				}
				result.Append("\r\n");
			}
			var definitions = used.Select(style => "<" + Definition(style) + ">\r\n");
			File.WriteAllText(fileName, "<UNICODE-WIN>\r\n" + string.Concat(definitions) + result, Encoding.Unicode);
		}

		/// <summary>The name of the style applied to the text (none for no style or the default one), which joins the styles used.</summary>
		private static string StyleName(TextRange text, string property, List<ModelObject> used)
		{
			text.OwnerStory.TryGetFormat(text.TextStart, text.TextLength, property, out var style);
			var name = ModelObject.NameOf(style ?? "") ?? "";
			if (name != "[None]" && style is ModelObject model && !used.Contains(model))
				used.Add(model);
			return name == "[None]" ? "" : name;
		}

		/// <summary>A style's definition as it was placed (or its name and what it is based on), with its size and leading now.</summary>
		private static string Definition(ModelObject style)
		{
			var basedOn = style.TryGetValue(nameof(ParagraphStyle.BasedOn), out var parent) && ModelObject.NameOf(parent) is string parentName ? "<BasedOn:" + parentName + ">" : "";
			var definition = style.TryGetValue(nameof(Definition), out var placed) ? (string)placed
				: "Define" + (style is ParagraphStyle ? "Para" : "Char") + "Style:" + ModelObject.NameOf(style) + "=" + basedOn;
			definition = Regex.Replace(definition, @"<c(Size|Leading):[^>]*>", "");
			foreach (var value in new[] { nameof(ParagraphStyle.PointSize), nameof(ParagraphStyle.Leading) })
				if (style.TryGetValue(value, out var number) && number is double)
					definition += "<c" + (value == nameof(ParagraphStyle.PointSize) ? "Size" : "Leading") + ":" + ((double)number).ToString(CultureInfo.InvariantCulture) + ">";
			return definition;
		}

		/// <summary>Puts the text in the story in place of [at, at+count), with the named styles.</summary>
		internal void InsertInto(Story story, int at, int count)
		{
			story.Replace(at, count, Text);
			var document = story.OwnerDocument;
			foreach (var condition in conditions)
				document?.ConditionNamed(condition);
			if (document != null)
				foreach (var definition in definitions)
				{
					var style = definition.Item1 ? (ModelObject)document.ParagraphStyleNamed(definition.Item2) : document.CharacterStyleNamed(definition.Item2);
					style.Set(definition.Item4, nameof(Definition));
					if (definition.Item3 != null)
						style.Set(definition.Item1 ? (object)document.ParagraphStyleNamed(definition.Item3) : document.CharacterStyleNamed(definition.Item3), nameof(ParagraphStyle.BasedOn));
					foreach (Match value in Regex.Matches(definition.Item4, @"<c(Size|Leading):(\d+(?:\.\d+)?)"))
						style.Set(double.Parse(value.Groups[2].Value, CultureInfo.InvariantCulture), value.Groups[1].Value == "Size" ? nameof(ParagraphStyle.PointSize) : nameof(ParagraphStyle.Leading));
					// A paragraph style based on none is made with the document's text defaults where it sets none, as the host makes a new style.
					foreach (var value in new[] { nameof(ParagraphStyle.PointSize), nameof(ParagraphStyle.Leading) })
						if (definition.Item1 && definition.Item3 == null && !style.TryGetValue(value, out _))
							style.Set(document.TextDefaults.Get<object>(value), value);
				}
			int position = at;
			foreach (var run in runs)
			{
				if (run.Item2 != null && document != null)
					story.SetFormat(position, run.Item1.Length, nameof(Paragraph.AppliedParagraphStyle), document.ParagraphStyleNamed(run.Item2));
				if (run.Item3 != null && document != null)
					story.SetFormat(position, run.Item1.Length, nameof(Paragraph.AppliedCharacterStyle), document.CharacterStyleNamed(run.Item3));
				if (run.Item4 != null && document != null)
					story.SetFormat(position, run.Item1.Length, nameof(Paragraph.AppliedConditions), new object[] { document.ConditionNamed(run.Item4) });
				position += run.Item1.Length;
			}
			story.UpdateHiddenTexts();
		}
	}
}
