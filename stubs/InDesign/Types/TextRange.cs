// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	public abstract partial class TextRange
	{
		public Objects AllGraphics => Get<Objects>();
		public Objects AllPageItems => Get<Objects>();
		public dynamic AppliedConditions => Get<object>();
		public dynamic AppliedFont => Get<object>();
		public dynamic AppliedLanguage => Get<object>();
		public dynamic Ascent => Get<object>();
		public dynamic BaselineShift => Get<object>();
		public dynamic CharacterDirection => Get<object>();
		public dynamic Composer => Get<object>();
		public dynamic Descent => Get<object>();
		public dynamic DesiredLetterSpacing => Get<object>();
		public dynamic DropCapCharacters => Get<object>();
		public dynamic DropCapLines => Get<object>();
		public dynamic DropCapStyle => Get<object>();
		public dynamic EndHorizontalOffset => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FillColor => Get<object>();
		public dynamic FirstLineIndent => Get<object>();
		public dynamic FontStyle => Get<object>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public dynamic HorizontalOffset => Get<object>();
		public dynamic HorizontalScale => Get<object>();
		public dynamic Hyphenation => Get<object>();
		public dynamic IgnoreEdgeAlignment => Get<object>();
		public dynamic Justification => Get<object>();
		public int KeepWithNext => Get<int>();
		public dynamic KeepWithPrevious => Get<object>();
		public dynamic LeftIndent => Get<object>();
		public dynamic MaximumLetterSpacing => Get<object>();
		public dynamic MinimumLetterSpacing => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public dynamic RightIndent => Get<object>();
		public dynamic SpaceAfter => Get<object>();
		public dynamic SpaceBefore => Get<object>();
		public Tables Tables => Get<Tables>();
		public TextFrames TextFrames => Get<TextFrames>();
		public dynamic VerticalScale => Get<object>();
	}
}
