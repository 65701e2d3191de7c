// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace InDesign
{
	/// <summary>
	/// A story: its text, one format (property name to value) per character, and the frames it
	/// runs through. Paragraphs end with a carriage return, as in the host.
	/// </summary>
	public partial class Story
	{
		private readonly StringBuilder text = new StringBuilder();
		private readonly List<Dictionary<string, object>> formats = new List<Dictionary<string, object>>();
		/// <summary>The format of text typed at the end of the story.</summary>
		private Dictionary<string, object> trailing = new Dictionary<string, object>();
		internal readonly List<TextFrame> Frames = new List<TextFrame>();

		internal override Story OwnerStory => this;
		internal override int TextStart => 0;
		internal override int TextLength => text.Length;
		internal string Text => text.ToString();
		internal TextFrame FirstFrame => Frames.FirstOrDefault(f => !f.Deleted);


		/// <summary>Exports the story as tagged text; other forms need the host's renderer, so the call is recorded.</summary>
		public void Export(idExportFormat Format, string To, bool ShowingOptions = false, object Using = null, object VersionComments = null, bool ForceSave = false)
		{
			if (Format == idExportFormat.idTaggedText)
				TaggedText.Write(this, To);
			else
				Record(nameof(Export) + " " + Format);
		}

		[NonSerialized]
		private Tuple<int, List<Tuple<int, int>>> lineBreaks;

		/// <summary>
		/// The story's lines (start, length): each paragraph's words fill lines as wide as a column
		/// of the story's first frame, less the paragraph's indents. A character is half its point
		/// size wide (a space a quarter, a tab a whole), times its horizontal and glyph scaling (a
		/// space's times the word spacing), plus its tracking. Without a frame a paragraph is one line.
		/// </summary>
		internal List<Tuple<int, int>> LineBreaks()
		{
			if (lineBreaks != null && lineBreaks.Item1 == ModelChanges)
				return lineBreaks.Item2;
			var lines = new List<Tuple<int, int>>();
			var frame = FirstFrame;
			double column = frame == null ? double.MaxValue : frame.TextFramePreferences.ColumnWidth(frame);
			var widths = new Dictionary<Dictionary<string, object>, double[]>();
			foreach (var paragraph in TextCollection<Paragraph>.SplitAfter(Text, 0, TextLength, i => text[i] == '\r'))
			{
				int start = paragraph.Item1, end = paragraph.Item1 + paragraph.Item2, lineStart = start;
				double width = Number(start, nameof(Paragraph.FirstLineIndent)), room = column - Number(start, nameof(Paragraph.LeftIndent)) - Number(start, nameof(Paragraph.RightIndent));
				for (int i = start; i < end; i++)
				{
					int wordEnd = i;
					double word = 0;
					while (wordEnd < end && !char.IsWhiteSpace(text[wordEnd]))
						word += CharacterWidth(wordEnd++, widths, 0);
					if (wordEnd > i && width + word > room && i > lineStart)
					{
						lines.Add(Tuple.Create(lineStart, i - lineStart));
						lineStart = i;
						width = 0;
					}
					width += word;
					for (i = wordEnd; i < end && char.IsWhiteSpace(text[i]); i++)
						width += CharacterWidth(i, widths, text[i] == '\t' ? 2 : 1);
					i--;
				}
				lines.Add(Tuple.Create(lineStart, end - lineStart));
			}
			lineBreaks = Tuple.Create(ModelChanges, lines);
			return lines;
		}

		/// <summary>How wide a stretch of the text is, the white space at its end left out (see LineBreaks).</summary>
		internal double Width(int start, int length)
		{
			var widths = new Dictionary<Dictionary<string, object>, double[]>();
			int end = start + length;
			while (end > start && char.IsWhiteSpace(text[end - 1]))
				end--;
			return Enumerable.Range(start, end - start).Sum(i => CharacterWidth(i, widths, text[i] == '\t' ? 2 : char.IsWhiteSpace(text[i]) ? 1 : 0));
		}

		/// <summary>How far across its frame a place in the text is (see LineBreaks).</summary>
		internal double Offset(int at)
		{
			var frame = Compose().LineOf(at)?.Item1 ?? FirstFrame;
			var widths = new Dictionary<Dictionary<string, object>, double[]>();
			int lineStart = LineBreaks().LastOrDefault(l => l.Item1 <= at)?.Item1 ?? 0;
			double x = frame == null ? 0 : frame.Bounds[1] + Composition.Insets(frame.TextFramePreferences.Get<object>(nameof(TextFramePreference.InsetSpacing)))[1];
			for (int i = lineStart; i < at && i < TextLength; i++)
				x += CharacterWidth(i, widths, text[i] == '\t' ? 2 : char.IsWhiteSpace(text[i]) ? 1 : 0);
			return x;
		}

		/// <summary>A character's width (kind 0: a letter, 1: a space, 2: a tab), worked out once for each format.</summary>
		private double CharacterWidth(int at, Dictionary<Dictionary<string, object>, double[]> widths, int kind)
		{
			if (!widths.TryGetValue(formats[at], out var width))
			{
				double size = Number(at, nameof(Paragraph.PointSize)), scale = Number(at, nameof(Paragraph.HorizontalScale)) / 100 * Number(at, nameof(Paragraph.DesiredGlyphScaling)) / 100;
				double tracking = Number(at, nameof(Paragraph.Tracking)) * size / 1000;
				widths[formats[at]] = width = new[] { size * scale / 2 + tracking, size * scale / 4 * Number(at, nameof(Paragraph.DesiredWordSpacing)) / 100 + tracking, size + tracking };
			}
			return width[kind];
		}

		/// <summary>A number the text has at a place (its own, its styles', else the host's).</summary>
		private double Number(int at, string name) =>
			TryGetFormat(at, 1, name, out var value) || HostDefaults.TryGetForText(OwnerDocument, name, out value) ? System.Convert.ToDouble(value) : 0;

		/// <summary>Some of the text finds no room in the story's frames.</summary>
		public bool Overflows => Compose().Overset;

		[NonSerialized]
		private Composition composition;

		/// <summary>
		/// Simple composition: each line is as deep as its leading (a column's first line, down to
		/// its frame's first baseline); lines fill the story's frames in thread order, each frame
		/// taking the lines that fit in its height (its width, for vertical text); the rest is
		/// overset. Worked out again after any change.
		/// </summary>
		internal Composition Compose()
		{
			var frames = Frames.Where(f => !f.Deleted).ToList();
			if (composition == null || composition.Change != ModelObject.ModelChanges || !composition.Frames.SequenceEqual(frames))
				composition = new Composition(this, frames);
			return composition;
		}

		internal void Replace(int at, int count, string value)
		{
			Changed();
			var format = FormatAt(at, count);
			int before = text.Length;
			text.Remove(at, count);
			formats.RemoveRange(at, count);
			text.Insert(at, value.Replace("\r\n", "\r").Replace('\n', '\r'));
			int added = text.Length - (formats.Count);
			formats.InsertRange(at, Enumerable.Repeat(format, added));
			MoveHidden(at, count, text.Length - before + count);
		}

		/// <summary>Inserts a copy of another story's text, with its formats.</summary>
		internal void InsertCopy(int at, Story source, int start, int count)
		{
			Changed();
			var part = source.text.ToString(start, count);
			var partFormats = source.formats.GetRange(start, count);
			text.Insert(at, part);
			formats.InsertRange(at, partFormats);
			MoveHidden(at, 0, count);
		}

		/// <summary>The format that new text at this place takes: the replaced text's, else the text before.</summary>
		private Dictionary<string, object> FormatAt(int at, int count)
		{
			if (count > 0)
				return formats[at];
			if (at > 0)
				return formats[at - 1];
			return formats.Count > 0 ? formats[0] : trailing;
		}

		internal bool TryGetFormat(int at, int count, string name, out object value)
		{
			var format = at < formats.Count ? formats[at] : FormatAt(at, 0);
			if (format.TryGetValue(name, out value))
				return true;
			foreach (var styleName in new[] { nameof(Paragraph.AppliedCharacterStyle), nameof(Paragraph.AppliedParagraphStyle) })
			{
				if (name != styleName && format.TryGetValue(styleName, out var style) && style is ModelObject s && StyleValue(s, name, out value))
					return true;
			}
			return false;
		}

		/// <summary>A style's own value, else the value of the style it is based on.</summary>
		internal static bool StyleValue(ModelObject style, string name, out object value)
		{
			for (int depth = 0; style != null && depth < 32; depth++)
			{
				if (style.TryGetValue(name, out value))
					return true;
				style.TryGetValue("BasedOn", out var basedOn);
				style = basedOn as ModelObject;
			}
			value = null;
			return false;
		}

		internal void SetFormat(int at, int count, string name, object value)
		{
			Changed();
			value = ByValue(value);
			if (count == 0 && at >= formats.Count)
			{
				trailing = new Dictionary<string, object>(trailing) { [name] = value };
				if (formats.Count > 0)
					count = 0;
			}
			for (int i = at; i < at + count && i < formats.Count; i++)
				formats[i] = new Dictionary<string, object>(formats[i]) { [name] = value };
		}

		internal void ClearFormatting(int at, int count, bool keepStyles = false)
		{
			Changed();
			for (int i = at; i < at + count && i < formats.Count; i++)
			{
				formats[i] = keepStyles
					? formats[i].Where(kv => kv.Key.StartsWith("Applied")).ToDictionary(kv => kv.Key, kv => kv.Value)
					: new Dictionary<string, object>();
			}
		}

		/// <summary>Runs of characters with the same format, as (start, length).</summary>
		internal IEnumerable<Tuple<int, int>> Runs(int from, int to)
		{
			int runStart = from;
			for (int i = from + 1; i <= to; i++)
			{
				if (i == to || !Same(formats[i], formats[i - 1]))
				{
					yield return Tuple.Create(runStart, i - runStart);
					runStart = i;
				}
			}
		}

		private static bool Same(Dictionary<string, object> a, Dictionary<string, object> b) =>
			ReferenceEquals(a, b) || a.Count == b.Count && a.All(kv => b.TryGetValue(kv.Key, out var v) && Equals(v, kv.Value));
	}

	/// <summary>
	/// Where a story's lines stand: the stretch of text each frame shows, and each line's depth in
	/// its frame. A frame's columns (inside its insets) each take the lines that fit one under the
	/// other (with their descent below the last baseline), below the wraps of the items on its page
	/// (unless the frame ignores text wrap); a line too deep for any column is overset.
	/// </summary>
	internal class Composition
	{
		internal readonly int Change = ModelObject.ModelChanges;
		internal readonly List<TextFrame> Frames;
		private readonly Dictionary<TextFrame, Tuple<int, int>> shown = new Dictionary<TextFrame, Tuple<int, int>>();
		private readonly List<Tuple<int, TextFrame, double>> lineBottoms = new List<Tuple<int, TextFrame, double>>();
		internal bool Overset { get; }

		internal Composition(Story story, List<TextFrame> frames)
		{
			Frames = frames;
			var lines = story.Lines.Items;
			int next = 0;
			foreach (var frame in frames)
			{
				var b = frame.Bounds;
				var preferences = frame.TextFramePreferences;
				var inset = Insets(preferences.Get<object>(nameof(TextFramePreference.InsetSpacing)));
				bool vertical = Equals(frame.ParentStory.StoryPreferences.Get<object>(nameof(StoryPreference.StoryOrientation)), idHorizontalOrVertical.idVertical);
				double column = vertical ? b[3] - b[1] - inset[1] - inset[3] : b[2] - b[0] - inset[0] - inset[2];
				int columns = Math.Max(1, preferences.TextColumnCount), current = 0;
				double used = 0, width = preferences.ColumnWidth(frame), top = b[0] + inset[0];
				var wraps = vertical || preferences.IgnoreWrap ? new List<double[]>() : Wraps(frame);
				int start = next < lines.Count ? lines[next].TextStart : story.TextLength;
				while (next < lines.Count)
				{
					double depth = used == 0 ? preferences.FirstBaseline(lines[next]) : lines[next].LineDepth(), left = b[1] + inset[1] + current * (width + preferences.TextColumnGutter);
					// A line that would run into an item's wrap goes below it, where the wrap takes half the column's width or more
					// and its text has no room beside it (else it passes beside it, as the host sets text on the sides of a wrap).
					double[] Blocking() => wraps.FirstOrDefault(w => Math.Min(w[3], left + width) - Math.Max(w[1], left) >= width / 2
						&& Math.Max(w[1] - left, left + width - w[3]) < story.Width(lines[next].TextStart, lines[next].TextLength)
						&& w[0] < top + used + depth - 1e-6 && w[2] > top + used + 1e-6);
					for (var wrap = Blocking(); wrap != null; wrap = Blocking())
						used = wrap[2] - top;
					if (used + depth + System.Convert.ToDouble((object)lines[next].Descent) > column + 1e-6)
					{
						if (++current >= columns)
							break;
						used = 0;
						continue;
					}
					used += depth;
					lineBottoms.Add(Tuple.Create(lines[next].TextStart, frame, inset[0] + used));
					next++;
				}
				int end = next < lines.Count ? lines[next].TextStart : story.TextLength;
				shown[frame] = Tuple.Create(start, end - start);
			}
			Overset = next < lines.Count;
		}

		/// <summary>
		/// Where the items on a frame's page keep text off (top, left, bottom, right, with their wrap
		/// offsets): those (and those in its groups) that wrap text (a bounding box), other than the frame,
		/// the frames of its story and what holds the frame.
		/// </summary>
		private static List<double[]> Wraps(TextFrame frame)
		{
			var holders = new List<object>();
			for (object o = frame.Owner; o is ModelObject m && !(o is Page); o = m.Owner)
				holders.Add(o);
			IEnumerable<PageItem> items(ModelObject holder) =>
				PageItemTree.Direct(holder).OfType<PageItem>().SelectMany(i => new[] { i }.Concat(i is Group ? items(i) : new PageItem[0]));
			var page = frame.ParentPage;
			return (page == null ? new PageItem[0] : items(page))
				.Where(i => i != frame && !holders.Contains(i) && !(i is TextFrame f && f.ParentStory == frame.ParentStory)
					&& i.TextWrapPreferences.TextWrapMode != idTextWrapModes.idNone)
				.Select(i =>
				{
					var b = i.ItemBounds;
					var offset = Insets(i.TextWrapPreferences.TextWrapOffset);
					return new[] { b[0] - offset[0], b[1] - offset[1], b[2] + offset[2], b[3] + offset[3] };
				}).ToList();
		}

		/// <summary>A frame's insets (top, left, bottom, right): one measurement for all four sides, or four.</summary>
		internal static double[] Insets(object inset) =>
			inset is Array sides && sides.Length == 4 ? sides.Cast<object>().Select(Points).ToArray()
			: Enumerable.Repeat(inset is IConvertible ? Points(inset) : 0, 4).ToArray();

		/// <summary>A measurement in points: a number, or a text with its unit (pt, p, mm, cm, in; 1p6 is a pica and 6 points).</summary>
		internal static double Points(object value)
		{
			var m = value is string text ? System.Text.RegularExpressions.Regex.Match(text.Trim(), @"^(-?[\d.]*)\s*(pt|p|mm|cm|in|"")?\s*([\d.]*)$") : null;
			if (m == null || !m.Success)
				return System.Convert.ToDouble(value, System.Globalization.CultureInfo.InvariantCulture);
			double number(string n) => n == "" ? 0 : double.Parse(n, System.Globalization.CultureInfo.InvariantCulture);
			var unit = m.Groups[2].Value;
			return number(m.Groups[1].Value) * (unit == "p" ? 12 : unit == "mm" ? 72 / 25.4 : unit == "cm" ? 72 / 2.54 : unit == "in" || unit == "\"" ? 72 : 1) + number(m.Groups[3].Value);
		}

		/// <summary>The stretch (start, length) of the story that a frame shows.</summary>
		internal Tuple<int, int> Shown(TextFrame frame) => shown.TryGetValue(frame, out var span) ? span : Tuple.Create(0, 0);

		/// <summary>The frame that shows a place in the text, and how far below the frame's top its line's baseline is; no frame for overset text.</summary>
		internal Tuple<TextFrame, double> LineOf(int at) =>
			lineBottoms.Where(l => l.Item1 <= at).Select(l => Tuple.Create(l.Item2, l.Item3)).LastOrDefault();
	}
}
