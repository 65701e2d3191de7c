// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Character : TextRange
	{
		public bool RubyFlag { get => Get<bool>(); set => Set(value); }
		public string RubyString { get => Get<string>(); set => Set(value); }
	}
}
