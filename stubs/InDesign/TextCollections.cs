// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	public partial class Characters
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to) =>
			Enumerable.Range(from, to - from).Select(i => Tuple.Create(i, 1));
	}

	public partial class InsertionPoints
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to) =>
			Enumerable.Range(from, to - from + 1).Select(i => Tuple.Create(i, 0));
	}

	public partial class Paragraphs
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to) =>
			SplitAfter(text, from, to, i => text[i] == '\r');
	}

	/// <summary>The lines the story's text breaks into (see Story.LineBreaks).</summary>
	public partial class Lines
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to) =>
			Story.LineBreaks().Where(l => l.Item1 < Math.Max(to, from + 1) && l.Item1 + l.Item2 > from);
	}

	/// <summary>A word is a stretch of text up to and with the white space after it.</summary>
	public partial class Words
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to) =>
			SplitAfter(text, from, to, i => char.IsWhiteSpace(text[i]) && (i + 1 >= text.Length || !char.IsWhiteSpace(text[i + 1])));
	}

	public partial class TextStyleRanges
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to) => Story.Runs(from, to);
	}

	/// <summary>One column holds all the text.</summary>
	public partial class TextColumns
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to)
		{
			yield return Tuple.Create(from, to - from);
		}
	}

	public partial class Texts
	{
		internal override IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to)
		{
			yield return Tuple.Create(from, to - from);
		}

		/// <summary>One text, from where one end starts to where the other ends.</summary>
		internal override IEnumerable<object> Range(object from, object to)
		{
			var span = Span(from, to);
			yield return TextRange.Make<Text>(Story, span.Item1, span.Item2 - span.Item1);
		}
	}
}
