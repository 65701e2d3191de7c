/*
 * An annotation covering one invisible character at a given index in a verse's USFM. Its style
 * name carries the character's label so the CSS can show the label before it. It has no icon,
 * ignores clicks and shows the tooltip text on hover.
 */
using Paratext.InternalShared.ScriptureEditor;
using Paratext.Data;
using SIL.Scripture;
using NetLoc;
using PtxUtils;

namespace Paratext.Base.UsfmDiff
{
	public class ZeroWidthCharacterMarkupAnnotation : Annotation
	{
		private readonly VerseRef _verseRef;
		private readonly int _index;
		private readonly char _zeroWidthChar;
		private readonly string _label;
		private readonly string _tooltip;

		public ZeroWidthCharacterMarkupAnnotation(VerseRef verseRef, int index, char zeroWidthChar, string label, string tooltip)
		{
			_verseRef = verseRef;
			_index = index;
			_zeroWidthChar = zeroWidthChar;
			_label = label;
			_tooltip = tooltip;
		}

		public ScriptureSelection ScriptureSelection
		{
			// The selection is one character long, at _index, with that character as its text.
			get { return new ScriptureSelection(_verseRef, _zeroWidthChar.ToString(), _index); }
		}

		public ScriptureSelection RecalculatedScriptureSelection
		{
			get;
			set;
		}

		public string Style
		{
			// E.g. label "Zwsp" gives "zwmarkup_Zwsp".
			get { return string.Format("zwmarkup_{0}", _label); }
		}

		public string Icon
		{
			get { return null; }
		}

		public bool Click(int button, bool onIcon, object control, Coordinates point)
		{
			return false;
		}

		public string HoverText
		{
			get { return _tooltip; }
		}
	}
}
