// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	public abstract partial class TextRange
	{
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedConditions => Get<object>();
		public object AppliedFont => Get<object>();
		public object AppliedLanguage => Get<object>();
		public object Ascent => Get<object>();
		public object BaselineShift => Get<object>();
		public object CharacterDirection => Get<object>();
		public object Composer => Get<object>();
		public object Descent => Get<object>();
		public object DesiredLetterSpacing => Get<object>();
		public object DropCapCharacters => Get<object>();
		public object DropCapLines => Get<object>();
		public object DropCapStyle => Get<object>();
		public object EndHorizontalOffset => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object FillColor => Get<object>();
		public object FirstLineIndent => Get<object>();
		public object FontStyle => Get<object>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public object HorizontalOffset => Get<object>();
		public object HorizontalScale => Get<object>();
		public object Hyphenation => Get<object>();
		public object IgnoreEdgeAlignment => Get<object>();
		public object Justification => Get<object>();
		public int KeepWithNext => Get<int>();
		public object KeepWithPrevious => Get<object>();
		public object LeftIndent => Get<object>();
		public object MaximumLetterSpacing => Get<object>();
		public object MinimumLetterSpacing => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public object RightIndent => Get<object>();
		public object SpaceAfter => Get<object>();
		public object SpaceBefore => Get<object>();
		public Tables Tables => Get<Tables>();
		public TextFrames TextFrames => Get<TextFrames>();
		public object VerticalScale => Get<object>();
	}
}
