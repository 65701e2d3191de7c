// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextColumn : TextRange
	{
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public idSpanColumnTypeOptions SpanColumnType { get => Get<idSpanColumnTypeOptions>(); set => Set(value); }
	}
}
