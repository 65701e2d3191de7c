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

		/// <summary>No layout engine: the text never runs out of its frames.</summary>
		public bool Overflows => false;

		internal void Replace(int at, int count, string value)
		{
			var format = FormatAt(at, count);
			text.Remove(at, count);
			formats.RemoveRange(at, count);
			text.Insert(at, value.Replace("\r\n", "\r").Replace('\n', '\r'));
			int added = text.Length - (formats.Count);
			formats.InsertRange(at, Enumerable.Repeat(format, added));
		}

		/// <summary>Inserts a copy of another story's text, with its formats.</summary>
		internal void InsertCopy(int at, Story source, int start, int count)
		{
			var part = source.text.ToString(start, count);
			var partFormats = source.formats.GetRange(start, count);
			text.Insert(at, part);
			formats.InsertRange(at, partFormats);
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
}
