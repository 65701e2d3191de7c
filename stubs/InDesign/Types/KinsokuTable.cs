// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class KinsokuTable : ModelObject
	{
		public object CantBeSeparatedChars => Get<object>();
		public object CantBeginLineChars => Get<object>();
		public object CantEndLineChars => Get<object>();
		public object HangingPunctuationChars => Get<object>();
		public string Name => Get<string>();
	}
}
