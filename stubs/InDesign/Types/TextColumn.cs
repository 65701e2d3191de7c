// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextColumn : TextRange
	{
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedCharacterStyle => Get<object>();
		public object AppliedConditions => Get<object>();
		public object AppliedFont => Get<object>();
		public object AppliedLanguage => Get<object>();
		public object AppliedParagraphStyle => Get<object>();
		public object Ascent => Get<object>();
		public object BaselineShift => Get<object>();
		public object CharacterDirection => Get<object>();
		public object Composer => Get<object>();
		public object Descent => Get<object>();
		public object EndHorizontalOffset => Get<object>();
		public object FillColor => Get<object>();
		public object FindGrep() => Call<object>(nameof(FindGrep));
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public object HorizontalOffset => Get<object>();
		public object HorizontalScale => Get<object>();
		public object NoBreak => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public idSpanColumnTypeOptions SpanColumnType => Get<idSpanColumnTypeOptions>();
		public Tables Tables => Get<Tables>();
		public TextFrames TextFrames => Get<TextFrames>();
	}
}
