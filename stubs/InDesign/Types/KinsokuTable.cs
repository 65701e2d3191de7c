// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class KinsokuTable : ModelObject
	{
		public object CantBeSeparatedChars { get => Get<object>(); set => Set(value); }
		public object CantBeginLineChars { get => Get<object>(); set => Set(value); }
		public object CantEndLineChars { get => Get<object>(); set => Set(value); }
		public object HangingPunctuationChars { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
	}
}
