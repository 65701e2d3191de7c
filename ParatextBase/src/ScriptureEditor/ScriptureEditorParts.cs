using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Adaptor;
using NetLoc;
using Paratext.Data;
using quavitra;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>A link of the page was clicked: its target (as written in the page) and the element clicked.</summary>
	public class LinkClickedEventArgs : EventArgs
	{
		public LinkClickedEventArgs(string rawArg, IHTMLElement srcElement)
		{
			RawArg = rawArg;
			SrcElement = srcElement;
		}

		public string RawArg { get; }

		public IHTMLElement SrcElement { get; }
	}

	/// <summary>A pane asks the editor to go to a selection.</summary>
	public class ScriptureSelectionGotoEventArgs : EventArgs
	{
		public ScriptureSelectionGotoEventArgs(ScriptureSelection scriptureSelection)
		{
			ScriptureSelection = scriptureSelection;
		}

		public ScriptureSelection ScriptureSelection { get; }
	}

	/// <summary>The edit operations of an editor that has none: nothing can be done.</summary>
	public class NullOpEditOps : EditOps
	{
		public bool CanUndo => false;
		public bool CanRedo => false;
		public bool CanCut => false;
		public bool CanCopy => false;
		public bool CanPaste => false;

		public void Undo()
		{
		}

		public void Redo()
		{
		}

		public void Cut()
		{
		}

		public void Copy()
		{
		}

		public void Paste()
		{
		}

		public void ToggleHexValue()
		{
		}
	}

	/// <summary>Puts back a selection of an editor that was saved before its page was rebuilt.</summary>
	public interface SelectionRestorer
	{
		void Restore(IHtmlEditorAdaptor editor);
	}

	/// <summary>
	/// Keeps where an editor's page was scrolled to. The page of the stand-in editor is not laid out, so
	/// there is no scroll position to keep: the page starts at its top.
	/// </summary>
	public class ScrollPositionRestorer
	{
		public ScrollPositionRestorer(IHtmlEditorAdaptor editor)
		{
		}

		public void Restore()
		{
		}
	}

	/// <summary>Finds the verses of the page: the span of a verse number (class "verse") starts a verse.</summary>
	public static class VerseRefHtmlUtilities
	{
		private static bool IsVerseElement(IHTMLElement element) => (element.className ?? "").Split(' ').Contains("verse");

		/// <summary>The verse-number element of the verse the pointer is in; null before the first verse.</summary>
		public static IHTMLElement FindVerseRefElement(IMarkupPointer pointer)
		{
			return pointer == null ? null : HtmlUtilities.PreviousElements(pointer).FirstOrDefault(IsVerseElement);
		}

		/// <summary>A pointer where the verse the pointer is in ends (before the next verse number); null at the last verse.</summary>
		public static IMarkupPointer FindVerseEndPointer(IMarkupPointer pointer)
		{
			if (pointer == null)
				return null;
			var walker = HtmlUtilities.DuplicatePointer(pointer);
			var context = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
			IHTMLElement element = null;
			string text = null;
			while (true)
			{
				var before = HtmlUtilities.DuplicatePointer(walker);
				int chars = -1;
				HtmlUtilities.IMarkupPointer_Right(walker, true, ref context, ref element, ref chars, ref text);
				if (context == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None)
					return null;
				if (context == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_EnterScope && IsVerseElement(element))
					return before;
			}
		}

		/// <summary>The range as a selection in the USFM of its verse (the verse of <paramref name="baseReference"/>'s chapter it is in).</summary>
		public static ScriptureSelection ConvertRangeToScriptureSelection(VerseRef baseReference, IHTMLTxtRange range)
		{
			var start = HtmlUtilities.GetStartPointer(range);
			var verseElement = FindVerseRefElement(start);
			var verseRef = baseReference.Clone();
			string before = "";
			if (verseElement != null)
			{
				verseRef.Verse = verseElement.InnerText.Trim();
				before = UsfmHtmlUtilitiesUI.GetUsfmAfter(HtmlUtilities.GetStartPointer(verseElement), start);
			}
			string selected = UsfmHtmlUtilitiesUI.GetUsfmAfter(start, HtmlUtilities.GetEndPointer(range));
			string after = UsfmHtmlUtilitiesUI.GetUsfmAfter(HtmlUtilities.GetEndPointer(range), FindVerseEndPointer(start));
			return new ScriptureSelection(verseRef, selected, before.Length,
				before.Substring(Math.Max(0, before.Length - ScriptureSelection.ContextLength)),
				after.Substring(0, Math.Min(after.Length, ScriptureSelection.ContextLength)));
		}
	}

	/// <summary>A note has a marker that the note kind it is changed to has no counterpart of.</summary>
	public class UnhandledNoteMarkerException : Exception
	{
		public UnhandledNoteMarkerException(string marker)
			: base("No corresponding marker for " + marker)
		{
			Marker = marker;
		}

		public string Marker { get; }
	}

	/// <summary>Applies styles to a USFM selection, and changes or removes the note it is in.</summary>
	public class StyleApplicator
	{
		private static readonly Regex markerRegex = new Regex(@"\\(\+?)([a-z0-9]+)(\*?)\s?", RegexOptions.Compiled);
		private static readonly Dictionary<string, string> footnoteToCrossReference = new Dictionary<string, string>
		{
			{ "f", "x" }, { "fr", "xo" }, { "fk", "xk" }, { "fq", "xq" }, { "ft", "xt" }, { "fdc", "xdc" },
		};

		private readonly ScrStylesheet stylesheet;

		public StyleApplicator(ScrStylesheet stylesheet)
		{
			this.stylesheet = stylesheet;
		}

		/// <summary>
		/// A paragraph style replaces the marker of the paragraph the selection is in; a character style wraps
		/// the selection; the empty style removes the character styles from the selection.
		/// </summary>
		public UsfmSelection ApplyStyle(UsfmSelection selection, ScrTag style)
		{
			if (string.IsNullOrEmpty(style.Marker))
			{
				string plain = markerRegex.Replace(selection.Selection, m => IsCharacter(m.Groups[2].Value) ? "" : m.Value);
				return new UsfmSelection(selection.Before, plain, selection.After);
			}
			if (style.StyleType == ScrStyleType.scParagraphStyle)
			{
				var paragraph = markerRegex.Matches(selection.Before).Cast<Match>().LastOrDefault(m => IsParagraph(m.Groups[2].Value));
				if (paragraph == null)
					return new UsfmSelection(selection.Before + "\\" + style.Marker + " ", selection.Selection, selection.After);
				return new UsfmSelection(selection.Before.Substring(0, paragraph.Index) + "\\" + style.Marker + " " +
					selection.Before.Substring(paragraph.Index + paragraph.Length), selection.Selection, selection.After);
			}
			string endMarker = style.Endmarker ?? style.Marker + "*";
			return new UsfmSelection(selection.Before, "\\" + style.Marker + " " + selection.Selection + "\\" + endMarker, selection.After);
		}

		/// <summary>Whether the selection is in a footnote or cross reference (which can be changed into the other).</summary>
		public bool IsConvertableNote(UsfmSelection selection)
		{
			var note = FindNote(selection);
			return note != null && (footnoteToCrossReference.ContainsKey(note.Item3) || footnoteToCrossReference.ContainsValue(note.Item3));
		}

		/// <summary>Changes the footnote the selection is in into a cross reference, or the reverse.</summary>
		public UsfmSelection ConvertNote(UsfmSelection selection)
		{
			var note = FindNote(selection);
			if (note == null)
				return selection;
			bool toCrossReference = footnoteToCrossReference.ContainsKey(note.Item3);
			var map = toCrossReference ? footnoteToCrossReference : footnoteToCrossReference.ToDictionary(p => p.Value, p => p.Key);
			string all = selection.Before + selection.Selection + selection.After;
			string noteText = all.Substring(note.Item1, note.Item2 - note.Item1);
			string converted = markerRegex.Replace(noteText, m =>
			{
				if (!map.TryGetValue(m.Groups[2].Value, out string other))
					throw new UnhandledNoteMarkerException(m.Groups[2].Value);
				return "\\" + m.Groups[1].Value + other + m.Groups[3].Value + m.Value.Substring(m.Value.TrimEnd().Length);
			});
			return Split(all.Substring(0, note.Item1) + converted + all.Substring(note.Item2), selection);
		}

		/// <summary>Removes the note the selection is in.</summary>
		public UsfmSelection DeleteNote(UsfmSelection selection)
		{
			var note = FindNote(selection);
			if (note == null)
				return selection;
			string all = selection.Before + selection.Selection + selection.After;
			return new UsfmSelection(all.Substring(0, note.Item1), "", all.Substring(note.Item2));
		}

		/// <summary>The start and end of the note around the selection's start, and the note's marker.</summary>
		private Tuple<int, int, string> FindNote(UsfmSelection selection)
		{
			string all = selection.Before + selection.Selection + selection.After;
			var start = markerRegex.Matches(selection.Before).Cast<Match>()
				.LastOrDefault(m => m.Groups[3].Value == "" && stylesheet.GetTag(m.Groups[2].Value)?.StyleType == ScrStyleType.scNoteStyle);
			if (start == null)
				return null;
			string marker = start.Groups[2].Value;
			int end = all.IndexOf("\\" + marker + "*", start.Index, StringComparison.Ordinal);
			if (end < selection.Before.Length)
				return null;
			return Tuple.Create(start.Index, end + marker.Length + 2, marker);
		}

		/// <summary>New text with the selection kept where it was (as far as the text allows).</summary>
		private static UsfmSelection Split(string all, UsfmSelection old)
		{
			int start = Math.Min(old.Before.Length, all.Length);
			int length = Math.Min(old.Selection.Length, all.Length - start);
			return new UsfmSelection(all.Substring(0, start), all.Substring(start, length), all.Substring(start + length));
		}

		private bool IsCharacter(string marker) => stylesheet.GetTag(marker)?.StyleType == ScrStyleType.scCharacterStyle;

		private bool IsParagraph(string marker) => stylesheet.GetTag(marker)?.StyleType == ScrStyleType.scParagraphStyle;
	}

	/// <summary>The styles a style list offers for a selection.</summary>
	public class MarkerItemSource
	{
		public enum Modes
		{
			/// <summary>Styles other than those the selection has.</summary>
			DifferenceFromUsfm,
			/// <summary>Styles that may be inserted where the caret is.</summary>
			InsertPositionAllowed,
		}

		private readonly ScrStylesheet stylesheet;
		private readonly Modes mode;

		public MarkerItemSource(ScrStylesheet stylesheet, Modes mode)
		{
			this.stylesheet = stylesheet;
			this.mode = mode;
		}

		/// <summary>Chapter, verse and other markers the text is built of.</summary>
		public bool IncludeSpecialStyles { get; set; } = true;
		public bool IncludeNotes { get; set; } = true;
		/// <summary>The end markers of character styles.</summary>
		public bool IncludeCloseTag { get; set; }
		/// <summary>The empty style, which removes the character styles.</summary>
		public bool IncludeEmptyTag { get; set; }

		public IEnumerable<ScrTag> GetTags(SelectionStyleTags current)
		{
			if (stylesheet == null)
				yield break;
			if (IncludeEmptyTag)
				yield return new ScrTag("") { Name = Localizer.Str("Clear formatting") };
			var currentTags = new HashSet<ScrTag>((current?.CharacterStyles ?? Enumerable.Empty<ScrTag>())
				.Concat(new[] { current?.ParagraphStyle, current?.NoteStyle }).Where(t => t != null));
			foreach (ScrTag tag in stylesheet.Tags.OrderBy(t => t.Marker, StringComparer.Ordinal))
			{
				bool special = tag.Marker == "c" || tag.Marker == "v" || tag.Marker == "id" || tag.StyleType == ScrStyleType.scMilestone;
				if (special && !IncludeSpecialStyles || tag.StyleType == ScrStyleType.scNoteStyle && !IncludeNotes)
					continue;
				if (tag.StyleType != ScrStyleType.scParagraphStyle && tag.StyleType != ScrStyleType.scCharacterStyle &&
					tag.StyleType != ScrStyleType.scNoteStyle && !special)
				{
					continue;
				}
				if (mode == Modes.DifferenceFromUsfm && currentTags.Contains(tag))
					continue;
				yield return tag;
				if (IncludeCloseTag && tag.StyleType == ScrStyleType.scCharacterStyle)
					yield return new ScrTag(tag.Endmarker ?? tag.Marker + "*") { Name = tag.Name };
			}
		}
	}

	/// <summary>The caller a new note gets: the project's first caller of the note's kind.</summary>
	public static class DefaultCallerMapper
	{
		public static string GetDefaultCaller(ScrText scrText, string marker)
		{
			string callers = marker.EndsWith("x", StringComparison.Ordinal) ? scrText.Language.CrossReferenceCallers : scrText.Language.FootnoteCallers;
			return callers?.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault() ?? "+";
		}
	}

	/// <summary>Shows a page of XML in an HTML editor.</summary>
	public class XmlDisplayControl : HtmlBaseControl
	{
		protected override void CreateHtmlEditorAdaptor()
		{
			if (ReallyInDesignMode)
				return;
			_htmlEditor = new HtmlEditorAdaptor { Dock = DockStyle.Fill };
			Controls.Add(_htmlEditor);
		}
	}
}
