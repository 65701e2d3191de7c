// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextColumn : TextRange
	{
		public object AppliedCharacterStyle => Get<object>();
		public object AppliedParagraphStyle => Get<object>();
		public object FindGrep() => Call<object>(nameof(FindGrep));
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public object NoBreak => Get<object>();
		public idSpanColumnTypeOptions SpanColumnType => Get<idSpanColumnTypeOptions>();
	}
}
