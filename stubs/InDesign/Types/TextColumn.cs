// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextColumn : TextRange
	{
		public dynamic AppliedCharacterStyle => Get<object>();
		public dynamic AppliedParagraphStyle => Get<object>();
		public object FindGrep() => Call<object>(nameof(FindGrep));
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public dynamic NoBreak => Get<object>();
		public idSpanColumnTypeOptions SpanColumnType => Get<idSpanColumnTypeOptions>();
	}
}
