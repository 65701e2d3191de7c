// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextColumn : TextRange
	{
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object AppliedConditions { get => Get<object>(); set => Set(value); }
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage { get => Get<object>(); set => Set(value); }
		public object AppliedParagraphStyle { get => Get<object>(); set => Set(value); }
		public object Ascent { get => Get<object>(); set => Set(value); }
		public object BaselineShift { get => Get<object>(); set => Set(value); }
		public object CharacterDirection { get => Get<object>(); set => Set(value); }
		public object Composer { get => Get<object>(); set => Set(value); }
		public object Descent { get => Get<object>(); set => Set(value); }
		public object EndHorizontalOffset { get => Get<object>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FindGrep() => Call<object>(nameof(FindGrep));
		public GraphicLines GraphicLines { get => Get<GraphicLines>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public HiddenTexts HiddenTexts { get => Get<HiddenTexts>(); set => Set(value); }
		public object HorizontalOffset { get => Get<object>(); set => Set(value); }
		public object HorizontalScale { get => Get<object>(); set => Set(value); }
		public object NoBreak { get => Get<object>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public idSpanColumnTypeOptions SpanColumnType { get => Get<idSpanColumnTypeOptions>(); set => Set(value); }
		public Tables Tables { get => Get<Tables>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
	}
}
