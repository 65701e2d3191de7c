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

		/// <summary>Some of the text finds no room in the story's frames.</summary>
		public bool Overflows => Compose().Overset;

		[NonSerialized]
		private Composition composition;

		/// <summary>
		/// Simple composition: each paragraph is one line, as deep as its leading; lines fill the
		/// story's frames in thread order, each frame taking the lines that fit in its height (its
		/// width, for vertical text); the rest is overset. Worked out again after any change.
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
			ModelChanges++;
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
			ModelChanges++;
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
			ModelChanges++;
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
			ModelChanges++;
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
	/// other; a line too deep for any column is overset.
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
				double used = 0;
				int start = next < lines.Count ? lines[next].TextStart : story.TextLength;
				while (next < lines.Count)
				{
					double depth = lines[next].LineDepth();
					if (used + depth > column + 1e-6)
					{
						if (++current >= columns)
							break;
						used = 0;
						if (depth > column + 1e-6)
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

		/// <summary>A frame's insets (top, left, bottom, right): one number for all four sides, or four.</summary>
		internal static double[] Insets(object inset) =>
			inset is Array sides && sides.Length == 4 ? sides.Cast<object>().Select(System.Convert.ToDouble).ToArray()
			: Enumerable.Repeat(inset is IConvertible ? System.Convert.ToDouble(inset) : 0, 4).ToArray();

		/// <summary>The stretch (start, length) of the story that a frame shows.</summary>
		internal Tuple<int, int> Shown(TextFrame frame) => shown.TryGetValue(frame, out var span) ? span : Tuple.Create(0, 0);

		/// <summary>The frame that shows a place in the text, and how far below the frame's top its line's baseline is; no frame for overset text.</summary>
		internal Tuple<TextFrame, double> LineOf(int at) =>
			lineBottoms.Where(l => l.Item1 <= at).Select(l => Tuple.Create(l.Item2, l.Item3)).LastOrDefault();
	}
}
