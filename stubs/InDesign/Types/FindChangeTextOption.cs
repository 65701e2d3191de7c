// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class FindChangeTextOption : ModelObject
	{
		public bool CaseSensitive { get => Get<bool>(); set => Set(value); }
		public dynamic IgnoreDiacritics { get => Get<object>(); set => Set((object)value); }
		public bool SearchBackwards { get => Get<bool>(); set => Set(value); }
		public bool WholeWord { get => Get<bool>(); set => Set(value); }
	}
}
