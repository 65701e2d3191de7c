// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Paragraph : TextRange
	{
		public idListType BulletsAndNumberingListType { get => Get<idListType>(); set => Set(value); }
		public bool KeepAllLinesTogether { get => Get<bool>(); set => Set(value); }
		public int KeepLastLines { get => Get<int>(); set => Set(value); }
		public bool KeepLinesTogether { get => Get<bool>(); set => Set(value); }
		public idStartParagraph StartParagraph { get => Get<idStartParagraph>(); set => Set(value); }
	}
}
