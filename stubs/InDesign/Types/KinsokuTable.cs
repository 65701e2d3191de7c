// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class KinsokuTable : ModelObject
	{
		public dynamic CantBeSeparatedChars => Get<object>();
		public dynamic CantBeginLineChars => Get<object>();
		public dynamic CantEndLineChars => Get<object>();
		public dynamic HangingPunctuationChars => Get<object>();
		public string Name => Get<string>();
	}
}
