// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace InDesign
{
	/// <summary>
	/// A stretch of a story's text (character, word, line, paragraph, insertion point, ...).
	/// Formatting lives on the story's characters: a property set on a range is set on each of
	/// its characters, and read from its first one, then from the applied character style and
	/// the applied paragraph style.
	/// </summary>
	[Serializable]
	public abstract partial class TextRange : ModelObject
	{
		private Story story;
		private int start;
		private int length;

		internal virtual Story OwnerStory => story;
		internal virtual int TextStart => start;
		internal virtual int TextLength => length;
		internal int TextEnd => TextStart + TextLength;

		internal T Bind<T>(Story owner, int from, int count) where T : TextRange
		{
			story = owner;
			start = from;
			length = count;
			Owner = owner;
			return (T)this;
		}

		internal static T Make<T>(Story owner, int from, int count) where T : TextRange, new() =>
			new T().Bind<T>(owner, from, count);

		/// <summary>The text (the host's Variant: it takes any value, as its text).</summary>
		public dynamic Contents
		{
			get => ContentText;
			set
			{
				// The text object then stands for the new text, as the host's does; the hidden texts in it go.
				if (TextLength > 0)
					OwnerStory.Hidden.RemoveAll(h => h.Offset >= TextStart && h.Offset < TextEnd);
				int before = OwnerStory.TextLength;
				OwnerStory.Replace(TextStart, TextLength, ((object)value)?.ToString() ?? "");
				length += OwnerStory.TextLength - before;
			}
		}

		/// <summary>The text, as a string.</summary>
		internal string ContentText => OwnerStory.Text.Substring(TextStart, TextLength);

		public Story ParentStory => OwnerStory;
		public int Length => TextLength;
		public override int Index => TextStart;

		public Characters Characters => Collection<Characters>();
		public Words Words => Collection<Words>();
		public Lines Lines => Collection<Lines>();
		public Paragraphs Paragraphs => Collection<Paragraphs>();
		public InsertionPoints InsertionPoints => Collection<InsertionPoints>();
		public TextStyleRanges TextStyleRanges => Collection<TextStyleRanges>();
		public TextColumns TextColumns => Collection<TextColumns>();
		public Texts Texts => Collection<Texts>();

		private TColl Collection<TColl>() where TColl : ModelObject, ITextCollection, new()
		{
			var c = new TColl();
			c.Of(this);
			return c;
		}

		/// <summary>The frames that show this text (none for overset text); empty text where no text is shown is in the empty frames there.</summary>
		public dynamic ParentTextFrames
		{
			get
			{
				var composition = OwnerStory.Compose();
				var frames = composition.Frames.Where(f =>
				{
					var span = composition.Shown(f);
					return span.Item2 > 0 && span.Item1 < Math.Max(TextEnd, TextStart + 1) && span.Item1 + span.Item2 > TextStart;
				}).ToArray();
				if (frames.Length == 0 && TextLength == 0)
					frames = composition.Frames.Where(f => composition.Shown(f).Equals(Tuple.Create(TextStart, 0))).ToArray();
				return Objects.Of(frames);
			}
		}

		/// <summary>
		/// The baseline of the text's line: as far below its frame's top as that line and the
		/// lines above it in the frame are deep (see Story.Compose).
		/// </summary>
		public double Baseline
		{
			get
			{
				var line = OwnerStory.Compose().LineOf(TextStart);
				var frame = line?.Item1 ?? OwnerStory.FirstFrame;
				return (frame == null ? 0 : frame.Bounds[0]) + (line?.Item2 ?? 0);
			}
		}

		/// <summary>Where the text starts across its frame: the frame's left inside its inset, and the widths of its line's characters before it (see Story.LineBreaks).</summary>
		public double HorizontalOffset => OwnerStory.Offset(TextStart);

		/// <summary>Where the text ends across its frame (its paragraph's return left out).</summary>
		public double EndHorizontalOffset => OwnerStory.Offset(TextLength > 0 && OwnerStory.Text[TextEnd - 1] == '\r' ? TextEnd - 1 : TextEnd);

		/// <summary>How deep the lines of this text are, one under the other.</summary>
		internal double Depth() => Lines.Items.Sum(line => line.LineDepth());

		/// <summary>A line's depth: its leading, or its automatic leading (a share of its point size).</summary>
		internal double LineDepth()
		{
			var leading = Get<object>(nameof(Paragraph.Leading));
			if (leading is IConvertible && !(leading is Enum) && !(leading is string) && System.Convert.ToDouble(leading) > 0)
				return System.Convert.ToDouble(leading);
			return System.Convert.ToDouble(Get<object>(nameof(Paragraph.PointSize)) ?? 12.0) * System.Convert.ToDouble(Get<object>(nameof(Paragraph.AutoLeading)) ?? 120.0) / 100;
		}

		public void ApplyParagraphStyle(ParagraphStyle Using, bool ClearingOverrides = true)
		{
			foreach (Paragraph p in Paragraphs)
			{
				if (ClearingOverrides)
					OwnerStory.ClearFormatting(p.TextStart, p.TextLength);
				OwnerStory.SetFormat(p.TextStart, Math.Max(p.TextLength, 1), nameof(Paragraph.AppliedParagraphStyle), Using);
			}
		}

		public void ApplyCharacterStyle(CharacterStyle Using) => Set(Using, nameof(Paragraph.AppliedCharacterStyle));

		public void ApplyStyle(object Using, bool ClearingOverrides = true)
		{
			if (Using is ParagraphStyle ps)
				ApplyParagraphStyle(ps, ClearingOverrides);
			else
				ApplyCharacterStyle(Using as CharacterStyle);
		}

		/// <summary>
		/// Marks the text with a condition; AppliedConditions reads the conditions back. Text that a
		/// hidden condition hides leaves the story: this text object is then the place where it is hidden.
		/// </summary>
		public void ApplyCondition(Condition Using, bool RemovingOthers = true)
		{
			var others = RemovingOthers ? new object[0] : Get<object[]>("AppliedConditions") ?? new object[0];
			Set(others.Concat(new object[] { Using }).ToArray(), "AppliedConditions");
			int before = OwnerStory.TextLength;
			OwnerStory.UpdateHiddenTexts();
			length = Math.Max(0, length - (before - OwnerStory.TextLength));
		}

		public void ClearOverrides(object OverridesToClear = null) => OwnerStory.ClearFormatting(TextStart, TextLength, keepStyles: true);

		/// <summary>
		/// Copies the text, with its formatting, to a place: at the beginning of (or before) the
		/// reference text, frame or story, or at its end (or after it).
		/// </summary>
		public Text Duplicate(idLocationOptions To = idLocationOptions.idAtEnd, object Reference = null)
		{
			var target = Reference is TextFrame frame ? frame.ParentStory : Reference as TextRange ?? OwnerStory;
			int at = To == idLocationOptions.idAtBeginning || To == idLocationOptions.idBefore ? target.TextStart : target.TextEnd;
			target.OwnerStory.InsertCopy(at, OwnerStory, TextStart, TextLength);
			return Make<Text>(target.OwnerStory, at, TextLength);
		}

		/// <summary>Two text objects are the same when they are the same stretch of the same story, as the host's references are.</summary>
		public override bool Equals(object obj) =>
			obj is TextRange r && r.GetType() == GetType() && r.OwnerStory == OwnerStory && r.TextStart == TextStart && r.TextLength == TextLength;

		public override int GetHashCode() => RuntimeHelpers.GetHashCode(OwnerStory) ^ TextStart;

		public override void Delete() => Contents = "";
		public void Remove() => Contents = "";
		public void Select(object ExistingSelection = null) => Selections.Select(OwnerDocument?.Selected, this, ExistingSelection);

		/// <summary>
		/// Places a file at this text: a tagged-text file's text (or a plain text file's) replaces
		/// it; a graphic goes in a rectangle anchored here, in place of the text.
		/// </summary>
		public object Place(string FileName, bool ShowingOptions = false, object WithProperties = null)
		{
			if (TaggedText.IsText(FileName))
			{
				TaggedText.Read(FileName).InsertInto(OwnerStory, TextStart, TextLength);
				return Objects.Of(OwnerStory);
			}
			var story = OwnerStory;
			int at = TextStart;
			story.Replace(at, TextLength, "\uFFFC");
			return Make<Character>(story, at, 1).Rectangles.Add().Place(FileName, ShowingOptions, WithProperties);
		}

		/// <summary>The rectangles anchored in this text.</summary>
		public Rectangles Rectangles => Get<Rectangles>();

		/// <summary>The text variables shown in this text.</summary>
		public TextVariableInstances TextVariableInstances => Get<TextVariableInstances>();

		/// <summary>Composes the text again: there is no composition here, so the call is recorded.</summary>
		public void Recompose() => Record(nameof(Recompose));

		protected internal override T Get<T>([CallerMemberName] string name = null)
		{
			var story = OwnerStory;
			if (story == null)
				return base.Get<T>(name);
			if (story.TryGetFormat(TextStart, TextLength, name, out var value) || HostDefaults.TryGetForText(story.OwnerDocument, name, out value))
				return Convert<T>(value);
			return base.Get<T>(name);
		}

		protected internal override void Set(object value, [CallerMemberName] string name = null)
		{
			if (OwnerStory == null)
				base.Set(value, name);
			else
				OwnerStory.SetFormat(TextStart, TextLength, name, value);
		}
	}

	/// <summary>The text collections of a text range.</summary>
	internal interface ITextCollection
	{
		void Of(TextRange range);
	}

	/// <summary>A collection of the pieces of a text range, worked out from its text each time.</summary>
	[Serializable]
	public abstract class TextCollection<T> : ObjectCollection<T>, ITextCollection where T : TextRange, new()
	{
		private TextRange range;

		void ITextCollection.Of(TextRange of)
		{
			range = of;
			Owner = of;
		}

		internal Story Story => range.OwnerStory;

		/// <summary>The pieces from where one end starts to where the other ends (the ends are text or numbers).</summary>
		internal override IEnumerable<object> Range(object from, object to)
		{
			var span = Span(from, to);
			return Items.Where(i => i.TextLength == 0 ? i.TextStart >= span.Item1 && i.TextStart <= span.Item2 : i.TextStart < span.Item2 && i.TextEnd > span.Item1);
		}

		/// <summary>Where one end (text or a number) starts and where the other ends.</summary>
		internal Tuple<int, int> Span(object from, object to)
		{
			var first = from as TextRange ?? (TextRange)this[from];
			var last = to as TextRange ?? (TextRange)this[to];
			return Tuple.Create(first.TextStart, last.TextEnd);
		}

		/// <summary>The pieces of the text; a collection that belongs to no text (a table cell's, ...) has none.</summary>
		internal override IList<T> Items => range == null ? new List<T>() : Pieces(range.OwnerStory.Text, range.TextStart, range.TextEnd)
			.Select(p => TextRange.Make<T>(range.OwnerStory, p.Item1, p.Item2)).ToList();

		/// <summary>The (start, length) of each piece that lies in [from, to) of the text.</summary>
		internal abstract IEnumerable<Tuple<int, int>> Pieces(string text, int from, int to);

		/// <summary>Pieces that end at a separator (kept with the piece before it).</summary>
		internal static IEnumerable<Tuple<int, int>> SplitAfter(string text, int from, int to, Func<int, bool> endsAt)
		{
			int pieceStart = from;
			while (pieceStart > 0 && !endsAt(pieceStart - 1))
				pieceStart--;
			for (int i = pieceStart; i < text.Length && pieceStart < Math.Max(to, from + 1); i++)
			{
				if (endsAt(i) || i == text.Length - 1)
				{
					yield return Tuple.Create(pieceStart, i + 1 - pieceStart);
					pieceStart = i + 1;
				}
			}
		}
	}
}
