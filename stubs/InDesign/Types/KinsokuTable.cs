// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class KinsokuTable : ModelObject
	{
		public dynamic CantBeSeparatedChars { get => Get<object>(); set => Set((object)value); }
		public dynamic CantBeginLineChars { get => Get<object>(); set => Set((object)value); }
		public dynamic CantEndLineChars { get => Get<object>(); set => Set((object)value); }
		public dynamic HangingPunctuationChars { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
	}
}
