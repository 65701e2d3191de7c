// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	/// <summary>
	/// A condition marks text. While a condition is hidden, the text it marks leaves the story's
	/// text and waits, as a hidden text, at its place in the story; shown again, it goes back.
	/// </summary>
	public partial class Condition
	{
		/// <summary>A condition is shown until it is hidden.</summary>
		public bool Visible
		{
			get => !TryGetValue(nameof(Visible), out var visible) || (bool)visible;
			set
			{
				Set(value);
				OwnerDocument?.UpdateHiddenTexts();
			}
		}
	}

	public partial class Document
	{
		/// <summary>Hides the text of hidden conditions, and shows again what the shown ones hid, in every story.</summary>
		internal void UpdateHiddenTexts()
		{
			foreach (var story in Stories.Items.ToList())
				story.UpdateHiddenTexts();
		}

		/// <summary>The condition of that name, made (shown) when there is none, as a tagged-text import does.</summary>
		internal Condition ConditionNamed(string name) =>
			Conditions.Items.FirstOrDefault(c => c.Name == name) ?? Conditions.AddNew(new Condition { Name = name });
	}

	public partial class Story
	{
		/// <summary>The story's hidden texts, in the order of their places.</summary>
		internal readonly List<HiddenText> Hidden = new List<HiddenText>();

		private static bool IsHidden(object conditions) =>
			conditions is object[] list && list.OfType<Condition>().Any(c => !c.Visible);

		internal void UpdateHiddenTexts()
		{
			// Last first, so that texts hidden at one place come back in their order.
			foreach (var hidden in Hidden.Where(h => !IsHidden(h.Conditions)).Reverse().ToList())
			{
				Hidden.Remove(hidden);
				InsertCopy(hidden.Offset, hidden.Text, 0, hidden.Text.TextLength);
			}
			for (int i = 0; i < formats.Count; i++)
			{
				if (!formats[i].TryGetValue(nameof(TextRange.AppliedConditions), out var conditions) || !IsHidden(conditions))
					continue;
				int end = i;
				while (end < formats.Count && formats[end].TryGetValue(nameof(TextRange.AppliedConditions), out var c) && c == conditions)
					end++;
				var hidden = new HiddenText(this, i);
				hidden.Text.InsertCopy(0, this, i, end - i);
				// After the texts hidden before it, also those now at its place (the list keeps story order).
				int before = Hidden.Count(h => h.Offset <= i);
				Replace(i, end - i, "");
				Hidden.Insert(before, hidden);
				i--;
			}
		}

		/// <summary>Hidden texts keep their places when text before them comes or goes.</summary>
		private void MoveHidden(int at, int removed, int added)
		{
			foreach (var hidden in Hidden)
			{
				if (hidden.Offset > at + removed)
					hidden.Offset += added - removed;
				else if (hidden.Offset > at)
					hidden.Offset = at;
			}
		}
	}

	/// <summary>Text of a hidden condition, kept at its place in its story.</summary>
	public partial class HiddenText
	{
		/// <summary>The hidden text itself, in a story of its own (with its formats and conditions).</summary>
		internal Story Text => Get<Story>(nameof(Text));
		internal int Offset { get; set; }
		internal object Conditions => Text.TextLength > 0 && Text.TryGetFormat(0, 1, nameof(TextRange.AppliedConditions), out var conditions) ? conditions : null;

		public HiddenText()
		{
		}

		internal HiddenText(Story story, int offset)
		{
			Owner = story;
			Offset = offset;
			Set(new Story { Owner = this }, nameof(Text));
		}

		/// <summary>The place in the story where the text is hidden.</summary>
		public InsertionPoint StoryOffset => TextRange.Make<InsertionPoint>((Story)Owner, Offset, 0);

		public Texts Texts => Text.Texts;
		public Characters Characters => Text.Characters;
		public Words Words => Text.Words;
		public Lines Lines => Text.Lines;
		public Paragraphs Paragraphs => Text.Paragraphs;
		public InsertionPoints InsertionPoints => Text.InsertionPoints;
		public TextStyleRanges TextStyleRanges => Text.TextStyleRanges;
		public TextColumns TextColumns => Text.TextColumns;
	}

	/// <summary>The hidden texts of a story, of a piece of text (those at places within it) or of a frame (those in the text it shows).</summary>
	public partial class HiddenTexts
	{
		internal override IList<HiddenText> Items
		{
			get
			{
				var text = Owner as TextRange ?? (Owner as TextFrame)?.Shown;
				if (text == null)
					return base.Items;
				// A place between two pieces of text belongs to the one after it (the story's end to the last)
				return text.OwnerStory.Hidden.Where(h => text is Story || h.Offset >= text.TextStart &&
					(h.Offset < text.TextEnd || text.TextLength == 0 || text.TextEnd == text.OwnerStory.TextLength)).ToList();
			}
		}
	}
}
